' A dialog for editing a list of suggested values as (name, value) pairs, in one of two tab pages
' chosen by ValuesCanBeMultiline. The caller sets SuggestedValueList and ValuesCanBeMultiline
' before the form loads. Load then fills either a stack of SuggestedValueTuple rows or a plain
' text box with one value per line. OK writes the edited entries back into SuggestedValueList and
' closes with DialogResult.OK, while Cancel leaves the list untouched. The Enter handler records
' the last focused row so Delete knows which row to remove.
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.Controls

Namespace Gui_FP.Gui.FPWindows
Public Class SuggestedValues
    ''' <summary>
    ''' After OK in single-line mode, both items of each tuple hold the same line of text.
    ''' </summary>
    Public Property SuggestedValueList As IReadOnlyList(Of (String, String))
    Public Property ValuesCanBeMultiline As Boolean = False

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie die Initialisierung nach dem Aufruf von InitializeComponent() hinzu.
        HTC_Basis.HideTabs = Not DesignMode
    End Sub

    Private Sub SuggestedValues_Load(sender As Object, e As EventArgs) Handles Me.Load
        HTC_Basis.SelectedTab = If(ValuesCanBeMultiline, TP_Multiline, TP_SingleLine)
        If ValuesCanBeMultiline Then
            For Each Value In SuggestedValueList
                AddSuggestedValueControl(Value.Item1, Value.Item2)
            Next
            ' An empty list still gets one blank row to type into, and Delete stays disabled
            ' because that row is the only one.
            If SuggestedValueList.Count = 0 Then AddSuggestedValueControl("", "")
        Else
            Size = New Size(520, 350)
            ' Single-line mode drops the names and keeps only the first line of each value, so
            ' ("Greeting", "Hello" & vbCrLf & "World") shows as "Hello".
            Dim Tmp = From x In SuggestedValueList Select (GetFirstLine(x.Item2))
            TB_SingleLineSuggestedValues.Text = String.Join(vbCrLf, Tmp)
        End If
        UpdateDeleteButtonEnabled()
    End Sub

    Private Sub SuggestedValues_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Puts the caret at the end of the text instead of leaving it all selected.
        If Not ValuesCanBeMultiline Then TB_SingleLineSuggestedValues.Select(TB_SingleLineSuggestedValues.Text.Length, 0)
    End Sub

    Private Sub B_Add_Click(sender As Object, e As EventArgs) Handles B_Add.Click
        AddSuggestedValueControl("", "")
    End Sub

    Private Sub AddSuggestedValueControl(valueName As String, value As String)
        Dim svt = New SuggestedValueTuple With {
                .Dock = DockStyle.Top,
                .SuggestedValueName = valueName,
                .SuggestedValue = value
            }
        P_Container.Controls.Add(svt)
        ' Moving the new row to index 0 makes it the last top-docked control laid out, so it
        ' appears at the bottom of the panel.
        P_Container.Controls.SetChildIndex(svt, 0)
        ' Each row reports its focus through this handler so Delete can find it.
        AddHandler svt.Enter, AddressOf SuggestedValueTuple_Enter
        svt.Focus()
        UpdateDeleteButtonEnabled()
    End Sub

    Private Sub B_Delete_Click(sender As Object, e As EventArgs) Handles B_Delete.Click
        If lastEnteredSuggestedValueControl Is Nothing Then
            Context.Interactions.InformUser("Bitte klicken Sie in ein Textfeld, um die Zeile zu löschen.", NotificationLevel.Warning)
        ElseIf P_Container.Controls.Count > 1 Then
            Dim i = P_Container.Controls.IndexOf(lastEnteredSuggestedValueControl)
            Dim removedControl = lastEnteredSuggestedValueControl
            P_Container.Controls.Remove(removedControl)
            RemoveHandler removedControl.Enter, AddressOf SuggestedValueTuple_Enter
            ' Cleared so that a second Delete click without entering a row warns instead of
            ' touching a disposed control.
            lastEnteredSuggestedValueControl = Nothing
            removedControl.Dispose()
            ' Focus moves to index i - 1, or to index 0 when i was 0, so removing the row at index
            ' 2 focuses index 1.
            Dim index = Math.Max(0, i - 1)
            P_Container.Controls(index).Focus()
            UpdateDeleteButtonEnabled()
        End If
    End Sub

    Private Sub UpdateDeleteButtonEnabled()
        B_Delete.Enabled = P_Container.Controls.Count > 1
    End Sub

    Private lastEnteredSuggestedValueControl As Control = Nothing

    Private Sub SuggestedValueTuple_Enter(sender As Object, e As EventArgs)
        lastEnteredSuggestedValueControl = DirectCast(sender, Control)
    End Sub

    Private Sub B_OK_Click(sender As Object, e As EventArgs) Handles B_OK.Click
        If ValuesCanBeMultiline Then
            'The panel appends the latest control at position 0,
            'so by iterating over the controls and reversing the order,
            'I obtain the correct order as input in the TextBox (the top-most
            'at index 0 and so on).
            Dim controls = (From control In P_Container.Controls.OfType(Of SuggestedValueTuple)().Reverse() Where Not control.IsEmpty).ToArray()
            ' Rows that are fully empty are already filtered out, so this only catches a row with
            ' a value but a blank or whitespace-only name.
            Dim errorElement = controls.FirstOrDefault(Function(x) x.SuggestedValueName.Trim() = String.Empty)
            'The namme is optional, but if a value is entered, the name has to be set.
            If errorElement IsNot Nothing Then
                Context.Interactions.InformUser("Der Text benötigt einen Namen, über welchen er in der Auswahlliste ausgewählt werden kann.", NotificationLevel.Normal)
                errorElement.Focus()
                Return
            Else
                SuggestedValueList = (From x In controls Select (x.SuggestedValueName, x.SuggestedValue)).ToReadOnlyList()
            End If
        Else
            Dim tokens = TB_SingleLineSuggestedValues.Text.Split({vbCrLf, vbCr, vbLf}, StringSplitOptions.None)
            ' Blank and whitespace-only lines are dropped, and each remaining line becomes both
            ' name and value, untrimmed.
            SuggestedValueList = (From x In tokens Where Not x.Trim() = String.Empty Select (x, x)).ToReadOnlyList()
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub B_Abbrechen_Click(sender As Object, e As EventArgs) Handles B_Abbrechen.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Shared Function GetFirstLine(str As String) As String
        ' This finds CRLF, a lone CR or a lone LF, whichever comes first.
        Dim firstNewline = str.IndexOfAny({ControlChars.Cr, ControlChars.Lf})
        ' For example, "a" & vbCr & "b" returns "a", and a string without line breaks is returned
        ' unchanged.
        Return If(firstNewline = -1, str, str.Substring(0, firstNewline))
    End Function


End Class
End Namespace
