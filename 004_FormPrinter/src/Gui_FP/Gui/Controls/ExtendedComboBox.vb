' A combo box that shows its own suggestion ListBox below itself on the containing Form while the
' user types, instead of the native drop-down. Each text change refills that list from the items
' and writes the top suggestion into the text with the added part selected. Up/Down keys and the
' mouse wheel move the highlight, and Enter or a click maps the highlighted entry back to a combo
' index and finishes the selection. Flags set in OnKeyDown and in the SelectedIndex setter tell
' OnTextChanged and OnSelectedIndexChanged whether a change came from the user or from the control
' itself. SelectionDone is raised only when the finished index differs from the previously
' finished one.
Imports System.ComponentModel
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.Controls
Public class ExtendedComboBox : inherits ComboBox
    ''' <summary>
    ''' Index reported by the last SelectionDone; starts at -1, so the first finish on a real index
    ''' raises the event.
    ''' </summary>
    private _LastSelectedIndex as Integer = -1
    
    'puts the autocomplete ListBox in the Form's ControlCollection
    private readonly _LbAutoComplete as new ListBox
    
    ''' <summary>
    ''' Set by Delete/Backspace so OnTextChanged refilters without autofilling, which would
    ''' otherwise re-add the text just deleted.
    ''' </summary>
    private flagDelKey                 as Boolean = False
    ''' <summary>
    ''' True while Up/Down writes the highlighted entry into Text, so OnTextChanged does not
    ''' refilter the list under the cursor.
    ''' </summary>
    private flagLbAutoCompleteManagement as Boolean = False
    ''' <summary>
    ''' True only inside the SelectedIndex setter; OnSelectedIndexChanged and OnTextChanged skip
    ''' their work while it is set.
    ''' </summary>
    private flagSetSelectedIndexDirect as Boolean = False
    ''' <summary>
    ''' Set when the user commits a pick from the native drop-down, so the following text change
    ''' does not open the suggestion list; OnTextChanged clears it.
    ''' </summary>
    private flagSelectFromDropDownList as Boolean = False
    ''' <summary>
    ''' Top suggestion written into the text; SelectionFinish restores it as the final text unless
    ''' an arrow, wheel or click pick has cleared it.
    ''' </summary>
    private suggestedItem as String
    ''' <summary>
    ''' Restarted on each wheel step; MouseMove ignores the pointer for 300 ms afterwards so a list
    ''' scrolled under a resting pointer keeps the wheel's highlight.
    ''' </summary>
    private ReadOnly timeStampLastScoll As New Stopwatch()
    private readonly autoCompleteProvider as new WordByWordAutoCompleteService
    
    Public Shadows Event SelectionDone(sender As Object, e As EventArgs)
    
    ''' <summary>
    ''' Walks up the parent chain and returns the first Form ancestor, or Nothing when the control
    ''' is not hosted in a Form.
    ''' </summary>
    private ReadOnly Property BaseForm As Form
        Get
            Dim top as Control = Me
            While top.Parent isnot nothing
                top = top.Parent
                if TypeOf top is Form Then Return CType(top, Form)
            End While
            Return Nothing ' no most top Form 
        End Get
    End Property
    
    Public Overrides Property SelectedIndex() As Integer
        Get
            Return MyBase.SelectedIndex()
        End Get
        Set(value As Integer)
            ' Raising the flag around the base assignment marks the change as programmatic, so
            ' callers must call SelectionFinish themselves, as Enter and Click do.
            flagSetSelectedIndexDirect = True
            MyBase.SelectedIndex() = value
            flagSetSelectedIndexDirect = False
        End Set
    
    End Property
    
    private ReadOnly Property LastSelectedIndex As Integer
        Get
            Return _LastSelectedIndex
        End Get
    End Property
    
    private ReadOnly Property LbAutoComplete As ListBox
        Get
            Return _LbAutoComplete
        End Get
    End Property
    
    private Property LbAutoCompleteShown As Boolean
        Get
            Return LbAutoComplete.Visible
        End Get
        Set(value As Boolean)
            ' Placement runs only on a real show/hide change; the position is the combo's
            ' bottom-left corner plus each container's location up to the Form, giving Form client
            ' coordinates.
            If value <> LbAutoCompleteShown _
            Then
                If baseform isnot Nothing
                    Dim spotScreen = new Point(Me.Left , Me.Bottom)
                    Dim endSpot as Control = Me.Parent
                    ' Ends because BaseForm being non-Nothing guarantees a Form ancestor exists.
                    While Not TypeOf(endSpot) is Form 
                        spotScreen = spotScreen.Add ( endSpot.Location ) 
                        endSpot = endSpot.Parent
                    End While
                    LbAutoComplete.Location= spotScreen
                    ' The list is attached to the Form once and reused on later shows.
                    If LbAutoComplete.Parent is Nothing then BaseForm.Controls.Add( LbAutoComplete )
                    LbAutoComplete.BringToFront()
                End If
                ' Stays hidden when no Form was found, since an unattached list cannot be seen.
                LbAutoComplete.Visible = if(LbAutoComplete.Parent is Nothing , False , value)
            End If
            ' Resized on every set, even without a change, so it fits the current entries within
            ' the width and height limits set in New.
            LbAutoComplete.Size = LbAutoComplete.PreferredSize
        End Set
    End Property
    
    public Sub New()
        ' Minimum width follows the combo (updated again in OnSizeChanged); maximum height 100
        ' caps the list.
        LbAutoComplete.MinimumSize = new size(Me.Width,0)
        LbAutoComplete.MaximumSize = new size(10000,100)
        LbAutoComplete.Visible = False
        timeStampLastScoll.Start()
        
        AddHandler LbAutoComplete.MouseMove , sub() 
                                                    If timeStampLastScoll.ElapsedMilliseconds > 300
                                                        lbAutoComplete.SelectedIndex = LbAutoComplete.IndexFromPoint ( LbAutoComplete.PointToClient(MousePosition))
                                                    End If 
                                                End sub
        
        ' Clearing the suggestion first makes SelectionFinish keep the clicked entry's text rather
        ' than the autofilled one.
        AddHandler LbAutoComplete.Click , sub()
                                            suggestedItem = ""
                                            Me.SetIndexFromLbAutoCompleteSelIndex()
                                            SelectionFinish(true)
                                        end sub
    End Sub
    
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        flagDelKey = False
        flagLbAutoCompleteManagement = False
        If LbAutoCompleteShown Then
            Select Case e.KeyCode
                Case Keys.Down
                    flagLbAutoCompleteManagement = True
                    ' With nothing highlighted the index is -1, so the first Down highlights entry
                    ' 0.
                    If LbAutoComplete.SelectedIndex < LbAutoComplete.Items.Count - 1 then LbAutoComplete.SelectedIndex += 1
                    Me.Text = CStr(LbAutoComplete.SelectedItem)
                    Me.SelectionStart = Me.Text.Length
                    suggestedItem = ""
                    e.Handled = True
                Case Keys.Up
                    flagLbAutoCompleteManagement = True
                    ' At -1 Up leaves nothing highlighted, and the text stays untouched because
                    ' SelectedItem is Nothing.
                    If LbAutoComplete.SelectedIndex > 0 then LbAutoComplete.SelectedIndex -= 1
                    If LbAutoComplete.SelectedItem IsNot Nothing Then
                        Me.Text = CStr(LbAutoComplete.SelectedItem)
                        Me.SelectionStart = Me.Text.Length
                        suggestedItem = ""
                    End If
                    e.Handled = True
            End Select
        End If
        Select Case e.KeyCode
            Case Keys.Delete, Keys.Back
                flagDelKey = True
                Exit Select
            Case Keys.Enter
                ' With no highlighted entry the mapping leaves the index unchanged, and the finish
                ' only applies the pending suggestion.
                Me.SetIndexFromLbAutoCompleteSelIndex()
                SelectionFinish()
                e.Handled = True
        End Select
        MyBase.OnKeyDown(e)
    End Sub
    
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' Enter is already handled in OnKeyDown; marking its character handled stops further
        ' processing of it as input.
        If e.KeyChar = Convert.ToChar(13) Then e.Handled = True
    End Sub
    
    Protected Overrides Sub OnLostFocus(e as EventArgs)
        MyBase.OnLostFocus(e)
    End Sub
    
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        If Not LbAutoCompleteShown Then
            MyBase.OnMouseWheel(e)
        Else
            timeStampLastScoll.Stop()
            timeStampLastScoll.Reset()
            timeStampLastScoll.Start()
            suggestedItem = ""
            ' A delta of zero or more counts as scrolling up; Handled stops the base combo from
            ' changing its own item on the wheel.
            If Not e.Delta < 0 Then
                If LbAutoComplete.SelectedIndex > 0 then LbAutoComplete.SelectedIndex -= 1
            Else
                If LbAutoComplete.SelectedIndex < LbAutoComplete.Items.Count - 1 then LbAutoComplete.SelectedIndex += 1
            End If
            DirectCast(e, HandledMouseEventArgs).Handled = True
        End If
    End Sub
    
    Protected Overrides Sub OnSelectionChangeCommitted(e As EventArgs)
        flagSelectFromDropDownList = True
        MyBase.OnSelectionChangeCommitted(e)
    End Sub
    
    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        LbAutoComplete.MinimumSize = new size(Me.Width,0)
        MyBase.OnSizeChanged(e)
    End Sub
    
    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        ' Finishes on user-driven changes only: not from the setter, and not while the suggestion
        ' list owns the selection.
        If Not LbAutoCompleteShown _
            AndAlso Not flagSetSelectedIndexDirect _
        Then
            SelectionFinish()
        End If
        MyBase.OnSelectedIndexChanged(e)
    End Sub
    
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        ' Re-entry guard: assigning Me.Text below raises TextChanged again, and that nested call
        ' must pass straight to the base.
        Static md As Boolean = False
        If Not md _
        AndAlso Not flagLbAutoCompleteManagement _
        AndAlso Not flagSetSelectedIndexDirect _
        Then
            md = True
            Dim itemsVals = (From v In Me.Items Select s = v.ToString)
            LbAutoComplete.Items.Clear()
            LbAutoComplete.Items.AddRange(WordByWordAutoCompleteService.GetSortedFilter(itemsVals,Me.Text).ToArray)
            
            ' Counts entries equal to the text ignoring case; the list shows only if some entry
            ' differs, so text equal to the sole entry hides it.
            Dim fullTextExists as Integer = (From v As String In LbAutoComplete.Items Where Me.Text.Equals(v , StringComparison.CurrentCultureIgnoreCase )).Count
            LbAutoCompleteShown = (LbAutoComplete.Items.Count > 0) AndAlso (Not Me.Text.Trim = "")  AndAlso (fullTextExists < LbAutoComplete.Items.Count) AndAlso (Not flagSelectFromDropDownList)
            flagSelectFromDropDownList = false
            If LbAutoCompleteShown AndAlso Not flagDelKey Then
                Dim suggestedText As String = CStr(LbAutoComplete.Items(0))
                Dim typedText As String = Me.Text
                suggestedItem = suggestedText
                ' E.g. typed "app" with top suggestion "Apple pie": text becomes "Apple pie" with
                ' "le pie" selected (start 3, length 6), so the next keystroke replaces it.
                If suggestedText.IndexOf(typedText , StringComparison.CurrentCultureIgnoreCase) = 0 Then  ' typed at beginning of suggested text
                    Me.Text = suggestedText
                    Me.Select(typedText.Length , Me.Text.Length - typedText.Length)
                Else
                    ' E.g. typed "pie" with suggestion "Apple pie": text becomes "pie >> Apple
                    ' pie" with everything from position 3 selected.
                    Me.Text = typedText & " >> " & suggestedText
                    Me.Select(typedText.Length , Me.Text.Length - typedText.Length)
                End If
            End If
            ' Keeps the native drop-down closed so only the suggestion list is visible.
            Me.DroppedDown = False
            md = False
        End if
        MyBase.OnTextChanged(e)
    End Sub
    
    
    Protected Sub OnSelectionDone()
        RaiseEvent SelectionDone(Me,new EventArgs)
    End Sub
    
    ''' <summary>
    ''' Hides the list, applies any pending suggestion as the text, optionally focuses and selects
    ''' all, then raises SelectionDone only if the index moved since the last finish.
    ''' </summary>
    Public Sub SelectionFinish(optional selectText As Boolean = true) 'selects all content of the TextBox
        LbAutoCompleteShown = False
        flagLbAutoCompleteManagement = false
        If suggestedItem <> ""  Then 
            Me.text = suggestedItem
        End If
        If selectText 
            Me.Focus()
            Me.SelectAll()
        End If
        
        if Me.SelectedIndex <> LastSelectedIndex then
            _LastSelectedIndex = Me.SelectedIndex
            OnSelectionDone
        end if
        suggestedItem = ""
    End Sub
    
    ''' <summary>
    ''' Entries can repeat, so the row is matched by occurrence: the first loop finds which 1-based
    ''' occurrence of its text the highlighted row is, the second picks the same occurrence among
    ''' combo items. E.g. list "A","B","A" with row 2 highlighted gives occurrence 2; items
    ''' "A","X","A" select index 2. With nothing highlighted the occurrence stays -1 and no index is
    ''' set.
    ''' </summary>
    Private Sub SetIndexFromLbAutoCompleteSelIndex()
        Dim lbASelIndex As Integer = -1
        Dim count As Integer = 0
        For i As Integer = 0 To LbAutoComplete.Items.Count - 1
            If LbAutoComplete.Items(i) = LbAutoComplete.SelectedItem Then
                count += 1
                If i = LbAutoComplete.SelectedIndex Then lbASelIndex = count
            End If
        Next
        
        Dim cbIterationsCounter = 0
        For i As Integer = 0 To Me.Items.Count - 1
            If Me.Items(i).ToString() = LbAutoComplete.SelectedItem Then cbIterationsCounter +=1
            If cbIterationsCounter = lbASelIndex Then
                Me.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub
    
End Class
End Namespace
