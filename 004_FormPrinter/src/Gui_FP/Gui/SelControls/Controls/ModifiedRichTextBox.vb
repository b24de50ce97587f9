' Extends the RichTextBox with a suggestion drop-down, inline autocompletion while typing, its own
' clipboard context menu, and repairs for RTF paragraph alignment and mouse-wheel forwarding. When
' SuggestedValues is not empty, a small painted arrow panel appears at the right edge. Clicking it
' sets DroppedDown, which builds a borderless owned Form holding a ListBox and starts a
' MouseListener; that listener's MouseDown either closes the list or copies the clicked item into
' Text. OnTextChanged runs a fixed sequence: it tracks whether the text grew or shrank, restores
' the stored alignment in the RTF, syncs the snapshot used for SelectionChangedManuelly, then
' tries prefix completion. The shared flag _flagInCopyPasteAction is set around Text writes from
' the list and from completion, and around clipboard actions, so that direction tracking and
' completion ignore those changes.
Imports System.ComponentModel
Imports Log4NetExtensions
Imports FormPrinter.App.Common.Utils
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.IOTools

Namespace Gui_FP.Gui.SelControls.Controls

Public Class ModifiedRichTextBox
    Inherits RichTextBox
    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "ModifiedRichTextBox")
    ''' <summary>
    ''' Shared across all instances and computed lazily on the first mouse-down from the listener; 0
    ''' means not yet computed.
    ''' </summary>
    Private Shared DpiScaleFactor As Single = 0
    ''' <summary>
    ''' Created only when first needed: dropDownArea when suggestions first appear, dropDownWindow
    ''' and dropDownList together on the first drop-down.
    ''' </summary>
    Private dropDownArea As Panel
    Private dropDownWindow As Form
    Private dropDownList As ListBox
    ''' <summary>
    ''' Caps the visible rows; with 20 suggestions the window is sized for 8 rows and the list
    ''' scrolls.
    ''' </summary>
    Private Const MaxDropDownItems As Integer = 8
    ''' <summary>
    ''' Lives only while the list is open: it is created in ShowDropDown and disposed whenever
    ''' DroppedDown changes value or the control is disposed.
    ''' </summary>
    Private globalMouseListener As MouseListener

    ''' <summary>
    ''' The handler is detached before the listener is disposed, so no further mouse-down reaches
    ''' this control. The pens are disposed unconditionally because each instance creates them. The
    ''' list goes away with dropDownWindow, whose child it is.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If globalMouseListener IsNot Nothing Then
            RemoveHandler globalMouseListener.MouseDown, AddressOf HandleGlobalHook_MouseDown
            globalMouseListener.Dispose()
            globalMouseListener = Nothing
        End If
        If dropDownArea IsNot Nothing Then dropDownArea.Dispose()
        If dropDownWindow IsNot Nothing Then dropDownWindow.Dispose()
        dropDownArrowPen.Dispose()
        borderPen.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#Region " DropDown-Logik "
    ' Inhalt des Dropdowns - ggfs. abhängig vom Text der in der Textbox steht...
    Private _suggestedValues As IReadOnlyList(Of NameValueTuple) = New NameValueTuple(-1) {}

    ''' <summary>
    ''' Null is rejected, so the Any and FirstOrDefault calls elsewhere need no null check. An empty
    ''' list hides the arrow panel and closes an open list through UpdateDropDownAreaVisibility.
    ''' </summary>
    Public Property SuggestedValues As IReadOnlyList(Of NameValueTuple)
        Get
            Return _suggestedValues
        End Get
        Set
            If Value Is Nothing Then Throw New ArgumentNullException()
            _suggestedValues = Value
            UpdateDropDownAreaVisibility()
        End Set
    End Property

    Private _droppedDown As Boolean = False
    Public Property DroppedDown As Boolean
        Get
            Return _droppedDown
        End Get
        Set
            ' Opening is refused when there are no suggestions, so assigning True with an empty
            ' list leaves DroppedDown False.
            Value = Value And SuggestedValues.Any()
            If Value <> DroppedDown Then
                ' Any change of state tears down the current listener first; ShowDropDown then
                ' creates a fresh one, so at most one is attached.
                If globalMouseListener IsNot Nothing Then
                    RemoveHandler globalMouseListener.MouseDown, AddressOf HandleGlobalHook_MouseDown
                    globalMouseListener.Dispose()
                    globalMouseListener = Nothing
                End If
                ' The field is set before ShowDropDown runs, so a failure there, which assigns
                ' False, sees a real change and closes the list.
                _droppedDown = Value
                If Value Then
                    ShowDropDown()
                Else
                    ' dropDownList is Nothing only if the list was never built, in which case
                    ' there is nothing to hide. Closing selects all text, so the next keystroke
                    ' replaces it.
                    If dropDownList IsNot Nothing Then
                        dropDownWindow.Hide()
                        SelectAll()
                    End If

                End If
            End If
        End Set
    End Property
    Private ReadOnly dropDownArrowPen As Pen = New Pen(SystemColors.GrayText, 1.5F)

    ' Eigenes Panel zur Anzeige des DropDown-Bereichs (linker Border, Abtrenner und DropDown-Pfeil)
    Private Class BufferedPanel
        Inherits Panel

        Public Sub New()
            MyBase.New()
            DoubleBuffered = True
        End Sub
    End Class

    ''' <summary>
    ''' The panel is a child control of the text box and covers its right edge. Entering and leaving
    ''' repaint it, so the hover highlight in DrawDropDownArea follows the mouse.
    ''' </summary>
    Private Sub InitializeDropDownArea()
        dropDownArea = New BufferedPanel()
        dropDownArea.Cursor = Cursors.Default ' Kein Textcursor über DropDownbereich
        Controls.Add(dropDownArea)
        AddHandler dropDownArea.Click, AddressOf HandleDropDownArea_Click
        AddHandler dropDownArea.Paint, AddressOf DropDownArea_Paint
        AddHandler dropDownArea.MouseEnter, Sub() dropDownArea.Invalidate()
        AddHandler dropDownArea.MouseLeave, Sub() dropDownArea.Invalidate()
    End Sub

    Private ReadOnly borderPen As Pen = New Pen(ControlPaint.Dark(SystemColors.ButtonFace, 0.05F), 1.0F)

    ''' <summary>
    ''' Called when suggestions change, on resize and on font change. Example: Width 200 and a
    ''' single-line Height of 24 place the panel at (180,0) with size 20x24. In multiline mode
    ''' FontHeight is used instead, so only the first line is covered. The method also forces
    ''' DroppedDown off when the suggestions become empty.
    ''' </summary>
    Private Sub UpdateDropDownAreaVisibility()
        Dim hasSuggestions = SuggestedValues.Any()
        If hasSuggestions Then
            If dropDownArea Is Nothing Then InitializeDropDownArea()
            Dim rect = GetDropDownAreaRect(1)
            dropDownArea.Location = rect.Location
            dropDownArea.Size = rect.Size
        End If

        If dropDownArea IsNot Nothing Then dropDownArea.Visible = hasSuggestions
        DroppedDown = DroppedDown And hasSuggestions
        Invalidate()
    End Sub

    ''' <summary>
    ''' The control size is divided by scaleFactor. The child panel uses a factor of 1; the public
    ''' DrawDropDownArea overload passes its own factor. The width stays a fixed 20 at any factor.
    ''' </summary>
    Private Function GetDropDownAreaRect(scaleFactor As Single) As Rectangle
        Return New Rectangle(CInt(Width / scaleFactor - 20), 0, 20, CInt(IIf(Multiline, FontHeight, Height) / scaleFactor))
    End Function

    Private Sub DropDownArea_Paint(sender As Object, e As PaintEventArgs)
        DrawDropDownArea(e.ClipRectangle, e.Graphics)
    End Sub

    ''' <summary>
    ''' Paints the arrow area into a caller-supplied Graphics. It clips and translates to the scaled
    ''' area so the private painter can draw from the origin, then undoes both so the caller's
    ''' Graphics is left as it was.
    ''' </summary>
    Public Sub DrawDropDownArea(g As Graphics, scaleFactor As Single)
        Dim rect As Rectangle = GetDropDownAreaRect(scaleFactor)
        g.SetClip(rect)
        g.TranslateTransform(rect.Left, rect.Top)
        g.SmoothingMode = SmoothingMode.AntiAlias
        DrawDropDownArea(New Rectangle(Point.Empty, rect.Size), g)
        g.TranslateTransform(-rect.Left, -rect.Top)
        g.ResetClip()
    End Sub

    Private Sub DrawDropDownArea(clipRectangle As Rectangle, g As Graphics)
        ' Hover is read from the live mouse position rather than from event arguments, so it is
        ' also correct when drawing through the public overload; dropDownArea must already exist.
        Dim locationOnClient As Point = dropDownArea.PointToClient(MousePosition)
        Dim mouseOver As Boolean = dropDownArea.ClientRectangle.Contains(locationOnClient)
        Dim arrowSize = New SizeF(9, 3.5F)
        Dim areaSize = clipRectangle.Size
        With g
            .Clear(IIf(mouseOver, SystemColors.ButtonHighlight, SystemColors.ButtonFace))
        End With
        ' The left line separates the arrow from the text. In multiline mode a bottom line closes
        ' the box, because the panel covers only the first line.
        g.DrawLine(borderPen, 0, 0, 0, areaSize.Height)
        If Multiline Then g.DrawLine(borderPen, 0, areaSize.Height - 1, areaSize.Width, areaSize.Height - 1)
        g.SmoothingMode = SmoothingMode.HighQuality
        ' The three points form a V (left top, bottom middle, right top), joined by the path types
        ' start, line, line. For a 20x24 area the points are (5.5,10.25), (10,13.75) and
        ' (14.5,10.25).
        Using path = New GraphicsPath(New PointF() {
                New PointF With {.X = (areaSize.Width - arrowSize.Width) / 2, .Y = (areaSize.Height - arrowSize.Height) / 2},
                New PointF With {.X = areaSize.Width / 2, .Y = (areaSize.Height + arrowSize.Height) / 2},
                New PointF With {.X = (areaSize.Width + arrowSize.Width) / 2, .Y = (areaSize.Height - arrowSize.Height) / 2}},
            New Byte() {0, 1, 1})
            g.DrawPath(dropDownArrowPen, path)
        End Using
    End Sub

    ''' <summary>
    ''' A size change moves the panel, so its bounds are recomputed before the base handling runs;
    ''' OnFontChanged does the same for the multiline height.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        UpdateDropDownAreaVisibility()
        MyBase.OnResize(e)
    End Sub

    Protected Overrides Sub OnFontChanged(e As EventArgs)
        UpdateDropDownAreaVisibility()
        MyBase.OnFontChanged(e)
    End Sub

    ''' <summary>
    ''' Builds the popup only once: a borderless form, hidden from the taskbar and filled by the
    ''' ListBox. ItemHeight is multiplied by the vertical Windows scale factor. Mouse movement
    ''' drives the hover selection, and key-down is routed to HandleKeysDroppedDown.
    ''' </summary>
    Private Sub InitializeDropDown()
        dropDownWindow = New Form()
        dropDownWindow.StartPosition = FormStartPosition.Manual
        dropDownWindow.FormBorderStyle = FormBorderStyle.None
        dropDownWindow.ShowInTaskbar = False
        dropDownWindow.MinimumSize = New Size() With {.Width = 10, .Height = 5}
        dropDownList = New ListBox()
        dropDownList.ItemHeight *= SystemUtils.WindowsScaleFactor.Y
        dropDownWindow.Controls.Add(dropDownList)
        dropDownList.Dock = DockStyle.Fill
        AddHandler dropDownList.MouseMove, AddressOf HandleDropDownList_MouseMove
        AddHandler dropDownList.KeyDown, AddressOf HandleDropDownList_KeyDown
    End Sub

    Private Sub ShowDropDown()
        Try
            If dropDownList Is Nothing Then InitializeDropDown()
            ' The list is refilled from the current SuggestedValues on every opening, so changes
            ' made since the last opening appear. The entry whose Value equals the current Text is
            ' preselected, or none if there is no match.
            dropDownList.Items.Clear()
            dropDownList.Items.AddRange(SuggestedValues.ToArray())
            dropDownList.SelectedItem = SuggestedValues.FirstOrDefault(Function(x) x.Value = Text)
            ' Padding plus four border widths, scaled vertically, is added to the height of the
            ' rows.
            Dim extraVerticalSpace As Integer = CInt(
                (dropDownList.Padding.Vertical + SystemInformation.BorderSize.Height * 4) * SystemUtils.WindowsScaleFactor.Y)
            ' Opens directly below the arrow panel, aligned with the control's left edge.
            dropDownWindow.Location = PointToScreen(New Point(0, dropDownArea.Bottom))
            ' The window is as wide as the control, but no narrower than the list's preferred
            ' width clamped to 70..400. Example: a control 50 wide with a preferred width of 300
            ' gives a window 300 wide.
            dropDownWindow.Width = Math.Max(DetermineMinDropDownSize(), Width)
            ' Example: 3 items of height 16 give 48 plus the extra space; 12 items are capped at 8
            ' rows, giving 128.
            dropDownWindow.Height = Math.Min(MaxDropDownItems, dropDownList.Items.Count) * dropDownList.ItemHeight +
                                    extraVerticalSpace
            ' The popup is owned by the containing form. Focus then returns to the text box, so
            ' typing continues there while the list stays visible.
            dropDownWindow.Show(FindForm())
            Focus()
            SelectAll()

            ' The listener is created last, so it exists only once the popup is actually shown.
            globalMouseListener = New MouseListener
            AddHandler globalMouseListener.MouseDown, AddressOf HandleGlobalHook_MouseDown
        Catch exception As Exception
            logger.Warn("RichTextBox DropDown fehlgeschlagen", exception)
            DroppedDown = False
        End Try
    End Sub

    Private Function DetermineMinDropDownSize() As Integer
        Return dropDownList.PreferredSize.Width.EnsureBetweenBounds(70, 400)
    End Function

    Private Sub HandleDropDownArea_Click(sender As Object, e As EventArgs)
        DroppedDown = True
    End Sub

    ''' <summary>
    ''' Decides what a mouse-down does while the list is open. Outside the list's bounds it closes
    ''' the list. Inside the client area it commits the hovered item. On the list's own frame, such
    ''' as the scrollbar, the list stays open. Handled is set in the first two cases.
    ''' </summary>
    Private Sub HandleGlobalHook_MouseDown(sender As Object, e As HandledMouseEventArgs)
        If DpiScaleFactor = 0 Then
            DpiScaleFactor = SystemUtils.GetWindowsLogicPhysicScreenFactor()
        End If

        ' e.Location is divided by the cached factor before it is converted to list coordinates.
        Dim locationOnClient As Point = dropDownList.PointToClient(e.Location.Multiply(1 / DpiScaleFactor))
        If Not dropDownList.Bounds.Contains(locationOnClient) Then
            DroppedDown = False
            e.Handled = True
        ElseIf dropDownList.ClientRectangle.Contains(locationOnClient) Then
            SetSelectedItem()
            DroppedDown = False
            e.Handled = True
        Else
            ' nur klicken bzw. Maus bewegen -> ComboBox bleibt offen
        End If
    End Sub

    ''' <summary>
    ''' The flag keeps direction tracking and completion away from this Text write, so the chosen
    ''' value is not completed any further.
    ''' </summary>
    Private Sub SetSelectedItem()
        ' Wert der Combobox in den Wert der TextBox kopieren
        If dropDownList.SelectedItem IsNot Nothing Then
            _flagInCopyPasteAction = True
            Text = CType(dropDownList.SelectedItem, NameValueTuple).Value
            _flagInCopyPasteAction = False
            Focus()
            SelectAll()
        End If
    End Sub

    Private lastMouseMoveLocation As Point
    ''' <summary>
    ''' Hovering selects the item under the pointer, as in a combo box; the list's SelectedItem is
    ''' what a click commits.
    ''' </summary>
    Private Sub HandleDropDownList_MouseMove(sender As Object, e As MouseEventArgs)
        ' Nur Bewegungen testen! Innerhalb des Items bleibt bei IndexFromPoint immer der Index des Items
        Dim index As Integer
        If e.Location <> lastMouseMoveLocation Then
            index = dropDownList.IndexFromPoint(e.Location)
            ' IndexFromPoint gives -1 where no item is hit, and such positions leave the selection
            ' unchanged.
            If index >= 0 Then dropDownList.SelectedIndex = index ' Kein Screen-Refresh, daher nicht zwingend nötig
            lastMouseMoveLocation = e.Location
        End If
    End Sub

    Private Sub HandleDropDownList_KeyDown(sender As Object, e As KeyEventArgs)
        HandleKeysDroppedDown(e)
    End Sub

    ''' <summary>
    ''' Public, so the owner can forward keys typed in the text box while the list is open. Return,
    ''' Escape, Alt+Up and Alt+Down close the list. Plain Up and Down step the selection and copy it
    ''' into Text immediately. Example: Down from index -1 gives 0; Up at index 0 stays at 0.
    ''' </summary>
    Public Sub HandleKeysDroppedDown(e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Return, Keys.Escape
                DroppedDown = False
                e.Handled = True
            Case Keys.Up
                If e.Alt Then
                    DroppedDown = False
                Else
                    dropDownList.SelectedIndex = Math.Max(0, dropDownList.SelectedIndex - 1)
                    SetSelectedItem()
                End If
                e.Handled = True
            Case Keys.Down
                If e.Alt Then
                    DroppedDown = False
                Else
                    dropDownList.SelectedIndex = Math.Min(dropDownList.Items.Count - 1, dropDownList.SelectedIndex + 1)
                    SetSelectedItem()
                End If
                e.Handled = True
        End Select
    End Sub


    ''' <summary>
    ''' Text as it was before the last completion; a TextChanged whose Text equals this value does
    ''' not complete again.
    ''' </summary>
    Private textBeforeLastSuggestion As String
    Private keyPressed As Boolean = False
    ''' <summary>
    ''' Inline autocompletion. The text before the caret is matched case-insensitively as a prefix
    ''' of the suggestion values, and the first match replaces Text. Its added tail is then
    ''' selected, so further typing overwrites it. Example: typing "Be" with the suggestion "Berlin"
    ''' sets Text to "Berlin" and selects "rlin" (start 2, length 4).
    ''' </summary>
    Private Sub TrySuggestValue()
        ' Completion happens only when the last edit added text, so Backspace or Delete never
        ' re-completes what the user just removed.
        Dim textChangedLeft As Boolean = _currentTextDirection = TextEditDirection.AddText _
                                         AndAlso textBeforeLastSuggestion <> Text _
                                         AndAlso Text.Length > 0
        ' keyPressed is true only between KeyDown and KeyUp, so programmatic Text assignments do
        ' not trigger completion. The completion's own Text assignment raises TextChanged with the
        ' caret at 0 under Mono; the flag keeps that nested call from completing again from "".
        If SelectionLength = 0 And Focused And keyPressed And textChangedLeft And
           Not DroppedDown And Not Multiline And Not _flagInCopyPasteAction Then
            ' Only the text before the caret is matched, so with the caret in the middle only the
            ' leading part counts.
            Dim s As String = Text.Substring(0, SelectionStart)

            'Try to find the String
            Dim suggestion As NameValueTuple = SuggestedValues.FirstOrDefault(Function(x) x.Value.StartsWith(s,
                                                             StringComparison.CurrentCultureIgnoreCase))

            If suggestion IsNot Nothing Then
                Dim selectionPos As Integer = SelectionStart
                textBeforeLastSuggestion = Text
                _flagInCopyPasteAction = True
                Text = suggestion.Value
                _flagInCopyPasteAction = False
                [Select](selectionPos, Text.Length - selectionPos)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Return, Tab and Shift+Tab are replayed as KeyDown, KeyPress and KeyUp so the key handlers
    ''' see them, and True ends further processing. In multiline mode Return yields False without
    ''' base processing, so the key proceeds to normal input handling. All other keys take the base
    ''' path.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' An exception raised in any replayed handler skips to the next statement instead of
        ' leaving the method.
        On Error Resume Next

        Dim callProcessKeyDown As Boolean = False
        Select Case keyData
            Case Keys.Return
                callProcessKeyDown = Not Multiline
            Case Keys.Tab
                callProcessKeyDown = True
            Case Keys.Shift Or Keys.Tab
                callProcessKeyDown = True
            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)
        End Select

        If callProcessKeyDown Then
            OnKeyDown(New KeyEventArgs(keyData))
            Dim e As New KeyEventArgs(keyData)
            ' The KeyPress character is the raw key code: Return gives ChrW(13), and Tab or
            ' Shift+Tab gives ChrW(9).
            OnKeyPress(New Windows.Forms.KeyPressEventArgs(ChrW(CInt(e.KeyCode))))
            OnKeyUp(e)
        End If
        Return callProcessKeyDown
    End Function


    ''' <summary>
    ''' Clipboard shortcuts are handled first by the menu actions. Ctrl+E, Ctrl+J and Ctrl+L are
    ''' swallowed, so the rich edit's own paragraph alignment shortcuts cannot change alignment
    ''' outside HorizontalAlign.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        CheckContextMenuShortcut(e)
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.E, Keys.J, Keys.L
                    e.Handled = True
            End Select
        End If
        ' Opens the span up to KeyUp in which TrySuggestValue may complete.
        keyPressed = True
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        keyPressed = False
        MyBase.OnKeyUp(e)
    End Sub

    ''' <summary>
    ''' Raises SelectionChangedManuelly when Text differs from the last recorded snapshot, which
    ''' only moves while the control is unfocused or after such a raise.
    ''' </summary>
    Protected Overrides Sub OnSelectionChanged(e As EventArgs)
        HandleOnSelectionChanged_SelChangedManuelly()
        MyBase.OnSelectionChanged(e)
    End Sub

    ''' <summary>
    ''' The order matters: the direction must be updated before TrySuggestValue reads it, and the
    ''' alignment repair runs before completion rewrites Text.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        CheckTextDirection()
        EnsureTextAlignIsNotBroken()
        HandleOnTextChanged_SelChangedManually()
        TrySuggestValue()
        MyBase.OnTextChanged(e)
    End Sub
#End Region

#Region " Scrollbar Fix "
    ''' <summary>
    ''' WM_SETFONT is intercepted so the margins are reset before the base applies the font. After
    ''' base handling, mouse-wheel messages go on to the parent when the box has nothing to scroll
    ''' (it is single-line, or its preferred height fits), so the surrounding container scrolls
    ''' instead.
    ''' </summary>
    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = &H30 Then ' WM_SETFONT
            WmSetFont(m)
        Else
            MyBase.WndProc(m)

            If m.Msg = &H20A AndAlso ((PreferredSize.Height <= Height) OrElse (Multiline = False)) Then ' WM_MOUSEWHEEL
                If Parent IsNot Nothing Then NativeMethods.SendMessage(Parent.Handle, CUInt(m.Msg), m.WParam, m.LParam)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recreating the handle rebuilds the native edit window; texts of length 0 or 1 skip this.
    ''' </summary>
    Public Sub ReleaseDragDrop()
        If TextLength > 1 Then 'kurze Leerzeichen kann man überleben
            RecreateHandle()
        End If
    End Sub

    Private Const MarginLeft As Integer = 0
    Private Const MaringRight As Integer = 0
    Private Const EcLeftmargin As Integer = &H1
    Private Const EcRightmargin As Integer = &H2
    Private Const EmGetmargins As Integer = &HD4
    Private Const EmSetmargins As Integer = &HD3

    'WmSetFont like in: http://www.mentalis.org/apps/FontTest/WMTest/WmSetFont.cs
    Private Sub WmSetFont(ByRef m As Message)
        Const LeftAndRight As Integer = EcLeftmargin Or EcRightmargin
        ' Sets both the left and the right margin to MarginLeft and MaringRight (both 0) through
        ' EM_SETMARGINS, then passes the font message on to the base.
        SendMessage(EmSetmargins, LeftAndRight, MakeDWord(MarginLeft, MaringRight))
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Packs two 16-bit values into an Integer with wHi in the upper word. Example: wHi 1 and wLo 2
    ''' give &amp;H10002; 0 and 0, as used here, give 0. The first branch rebuilds a set top bit of
    ''' wHi as the Integer's sign bit.
    ''' </summary>
    Public Function MakeDWord(ByRef wHi As Short, ByRef wLo As Short) As Integer 'from:http://www.mentalis.org/apps/FontTest/WMTest/WmSetFont.cs
        If (wHi And &H8000) <> 0 Then
            Return (CShort(wHi And &H7FFF) * &H10000) Or (wLo And &HFFFF) Or &H80000000
        Else
            Return wHi * &H10000 + wLo
        End If
    End Function

    ''' <summary>SendMessage an das eigene Handle</summary>
    ''' <remarks>Used for custom margins for the control.</remarks>
    Friend Function SendMessage(msg As Integer, wparam As Integer, lparam As Integer) As IntPtr
        Return NativeMethods.SendMessage(Handle, CType(msg, UInteger), New IntPtr(wparam), New IntPtr(lparam))
    End Function

#End Region

#Region "Kontextmenu"
    ''' <summary>
    ''' Menu clicks, keyboard shortcuts and outside callers all go through the Handle_* methods, and
    ''' so through WrapCopyPasteAction.
    ''' </summary>
    Private ReadOnly _cmsCut As ToolStripMenuItem = New ToolStripMenuItem("Ausschneiden", Nothing, AddressOf Handle_Cut)
    Private ReadOnly _cmsCopy As ToolStripMenuItem = New ToolStripMenuItem("Kopieren", Nothing, AddressOf Handle_Copy)
    Private ReadOnly _cmsPaste As ToolStripMenuItem = New ToolStripMenuItem("Einfügen", Nothing, AddressOf Handle_Paste)
    Private ReadOnly _cmsSeperator As ToolStripSeparator = New ToolStripSeparator()
    Private ReadOnly _cmsSelectAll As ToolStripMenuItem = New ToolStripMenuItem("Alles auswählen", Nothing, AddressOf Handle_SelectAll)

    Public Sub New()
        MyBase.New()
        InitializeContextMenu()
    End Sub

    Private Sub InitializeContextMenu()
        ContextMenuStrip = New ContextMenuStrip()
        ContextMenuStrip.Items.Add(_cmsCut)
        ContextMenuStrip.Items.Add(_cmsCopy)
        ContextMenuStrip.Items.Add(_cmsPaste)
        ContextMenuStrip.Items.Add(_cmsSeperator)
        ContextMenuStrip.Items.Add(_cmsSelectAll)
        ' Enabled states are recomputed every time the menu opens, so they reflect the current
        ' selection, ReadOnly and the clipboard content.
        AddHandler ContextMenuStrip.Opening, Sub() CheckContextmenuItemsEnable()
    End Sub

    Public ReadOnly Property CanCutText As Boolean
        Get
            Return SelectionLength > 0 AndAlso Not [ReadOnly]
        End Get
    End Property

    Public ReadOnly Property CanCopyText As Boolean
        Get
            Return SelectionLength > 0
        End Get
    End Property

    Public ReadOnly Property CanPasteText As Boolean
        Get
            ' Clipboard access can throw, and a failure is reported as nothing to paste.
            Try
                Return Clipboard.ContainsText() AndAlso Not [ReadOnly]
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Private Sub CheckContextmenuItemsEnable()
        _cmsCut.Enabled = CanCutText
        _cmsCopy.Enabled = CanCopyText
        _cmsPaste.Enabled = CanPasteText
    End Sub

    ''' <summary>
    ''' Windows-Defaultbehavior nicht überschreiben!!!!!!!! Wenn man es aber wieder einfügt,
    ''' dann bitte die Shortcuts rausnehmen, sonst doppelt paste!!!!! Da reagiert das RTB noch verbuggt. 
    ''' </summary>
    ''' <param name="e"></param>
    Private Sub CheckContextMenuShortcut(e As KeyEventArgs)
        ' When the key combination qualifies, X, C, V and A run the menu actions and are marked
        ' handled, so the native control does not perform them a second time.
        If e.IsPossibleShortcutCombination() Then
            Select Case e.KeyCode
                Case Keys.X
                    Handle_Cut()
                    e.Handled = True
                Case Keys.C
                    Handle_Copy()
                    e.Handled = True
                Case Keys.V
                    Handle_Paste()
                    e.Handled = True
                Case Keys.A
                    Handle_SelectAll()
                    e.Handled = True
            End Select
        End If
    End Sub


    Public Sub Handle_Cut()
        WrapCopyPasteAction(CopyPasteEventArgs.Modie.Cut,
                            Sub()
                                Cut()
                            End Sub)
    End Sub

    Public Sub Handle_Copy()
        WrapCopyPasteAction(CopyPasteEventArgs.Modie.Copy,
                            Sub()
                                Copy()
                            End Sub)
    End Sub

    Public Sub Handle_Paste()
        ' Only the plain-text format is pasted, so formatting from the clipboard does not enter
        ' the RTF.
        WrapCopyPasteAction(CopyPasteEventArgs.Modie.Paste, Sub() Paste(DataFormats.GetFormat(DataFormats.Text)))
    End Sub

    Private Sub Handle_SelectAll()
        SelectAll()
    End Sub

    Private _flagInCopyPasteAction As Boolean = False

    ''' <summary>
    ''' Begin and Finish bracket the action, so _flagInCopyPasteAction is set while Cut or Paste
    ''' changes the text. TextChanged raised during that time is ignored by direction tracking and
    ''' completion, and subscribers are told the mode before and after.
    ''' </summary>
    Private Sub WrapCopyPasteAction(modus As CopyPasteEventArgs.Modie, action As [Delegate])
        OnBeginCopyPasteAction(modus)
        action.DynamicInvoke()
        OnFinishCopyPasteAction(modus)
    End Sub

    Public Class CopyPasteEventArgs
        Inherits EventArgs

        Public Enum Modie
            Cut = 0
            Copy = 1
            Paste = 2
        End Enum

        Public ReadOnly Property Modus As Modie

        Public Sub New(modusValue As Modie)
            Me.Modus = modusValue
        End Sub
    End Class

    Public Event BeginCopyPasteAction As EventHandler(Of CopyPasteEventArgs)

    Public Event FinishCopyPasteAction As EventHandler(Of CopyPasteEventArgs)

    Protected Sub OnBeginCopyPasteAction(modus As CopyPasteEventArgs.Modie)
        _flagInCopyPasteAction = True
        RaiseEvent BeginCopyPasteAction(Me, New CopyPasteEventArgs(modus))
    End Sub

    Protected Sub OnFinishCopyPasteAction(modus As CopyPasteEventArgs.Modie)
        _flagInCopyPasteAction = False
        RaiseEvent FinishCopyPasteAction(Me, New CopyPasteEventArgs(modus))
    End Sub

#End Region

#Region " Event SelChanged manually raisen, Bug in .NET Framework auffangen "


    ''' <summary>
    ''' Snapshot compared on selection change. While the control is unfocused it follows every text
    ''' change, so programmatic changes do not raise SelectionChangedManuelly later.
    ''' </summary>
    Private _lastRecordedText As String = Text

    Private Sub HandleOnSelectionChanged_SelChangedManuelly()
        If Text <> _lastRecordedText Then
            OnSelectionChangedManuelly()
            _lastRecordedText = Text
        End If
    End Sub

    Private Sub HandleOnTextChanged_SelChangedManually()
        If Not Focused Then
            _lastRecordedText = Text
        End If
    End Sub


    Public Event SelectionChangedManuelly(sender As Object, e As EventArgs)

    Protected Sub OnSelectionChangedManuelly()
        RaiseEvent SelectionChangedManuelly(Me, New EventArgs())
    End Sub
#End Region

#Region "TextEditDirection-Checker"

    ''' <summary>
    ''' Starts as AddText, so the first typed character can already trigger completion.
    ''' </summary>
    Private _currentTextDirection As TextEditDirection = TextEditDirection.AddText
    Private _lastRecordTextDirection As String = Text

    ''' <summary>
    ''' Compares lengths with the previous text, where equal or longer counts as AddText. Only
    ''' focused, non-programmatic changes update the direction, but the snapshot is always
    ''' refreshed, so the next comparison starts from the current text. Example: going from "Abc" to
    ''' "Ab" switches to RemoveText and raises TextEditDirectionChanged once.
    ''' </summary>
    Private Sub CheckTextDirection()
        If Focused AndAlso Not _flagInCopyPasteAction Then
            Dim newEditDirection = If(Text.Length >= _lastRecordTextDirection.Length,
                                      TextEditDirection.AddText, TextEditDirection.RemoveText)
            If newEditDirection <> _currentTextDirection Then
                OnTextEditDirectionChanged(newEditDirection)
                _currentTextDirection = newEditDirection
            End If
        End If
        _lastRecordTextDirection = Text
    End Sub

    Public Enum TextEditDirection
        AddText = 0
        RemoveText = 1
    End Enum

    Public Class TextEditDirectionChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property NewEditDirection As TextEditDirection

        Public Sub New(editDirection As TextEditDirection)
            Me.NewEditDirection = editDirection
        End Sub
    End Class

    Public Event TextEditDirectionChanged(sender As Object, e As TextEditDirectionChangedEventArgs)

    Protected Sub OnTextEditDirectionChanged(newEditDirection As TextEditDirection)
        RaiseEvent TextEditDirectionChanged(Me, New TextEditDirectionChangedEventArgs(newEditDirection))
    End Sub

#End Region

#Region "Text ColorFormatting retten "

    'Jeder Text der mit Coloring gesetzt wird, wird falsch ausgerichtet.
    Private Const CenterAlign As String = "qc\"
    ''' <summary>
    ''' RTF control words for centered and right alignment, checked right after the first "pard\";
    ''' each is 3 characters long, which matches the fixed length the HorizontalAlign setter
    ''' removes.
    ''' </summary>
    Private Const RightAlign As String = "qr\"
    Private _HorizontalAlign As HorizontalAlignment = HorizontalAlignment.Left

    ''' <summary>
    ''' Stores the value and writes it into the RTF. The setter finds the first "pard\", removes a
    ''' following "qc\" or "qr\", and inserts the word for the new value, or nothing for Left.
    ''' Example: "\pard\f0" with Center becomes "\pard\qc\f0". Without a parent only the field is
    ''' stored, and OnParentChanged applies it later.
    ''' </summary>
    Property HorizontalAlign As HorizontalAlignment
        Get
            Return _HorizontalAlign
        End Get

        Set(value As HorizontalAlignment)
            _HorizontalAlign = value

            'sicherheit
            If Parent Is Nothing Then Return
            If Rtf Is Nothing Then Return
            Dim curRtf = Rtf
            Dim idx = (curRtf.IndexOf("pard\", StringComparison.Ordinal))
            If idx = -1 Then Return
            ' At least three characters must follow "pard\" before they can be compared with the
            ' alignment words.
            If curRtf.Length < idx + 5 + 3 Then Return

            'Alignment löschen
            Dim editIt = curRtf.Substring(idx + 5, 3)
            If editIt = CenterAlign OrElse editIt = RightAlign Then
                curRtf = curRtf.Remove(idx + 5, 3)
            End If

            'Align eintragen
            Dim insert As String
            Select Case value
                Case Windows.Forms.HorizontalAlignment.Left
                    insert = ""
                Case Windows.Forms.HorizontalAlignment.Center
                    insert = CenterAlign
                Case Else
                    insert = RightAlign
            End Select
            curRtf = curRtf.Insert(idx + 5, insert)
            ' If this assignment raises TextChanged, EnsureTextAlignIsNotBroken finds the inserted
            ' word and does not set the alignment again (Mono's RTF carries none, so there this runs
            ' on each typed key and keeps the caret). Unchanged RTF is not written back, changed RTF
            ' without its closing \par: Mono reads that as one more (empty) line.
            If curRtf <> Rtf Then
                Dim caret = SelectionStart
                Rtf = curRtf.Remove(curRtf.LastIndexOf("\par", StringComparison.Ordinal), 4)
                SelectionStart = caret
            End If
        End Set
    End Property

    ''' <summary>
    ''' The alignment is read before the text is set, and is reapplied to the RTF once the control
    ''' has a parent.
    ''' </summary>
    Public Overrides Property Text As [String]
        Get
            Return MyBase.Text
        End Get

        Set(Value As [String])
            Dim bifAlignment = HorizontalAlign
            MyBase.Text = Value

            If Parent IsNot Nothing Then
                Dim bif = Rtf
                MyBase.Text = Value
                HorizontalAlign = bifAlignment
            End If

        End Set
    End Property

    ''' <summary>
    ''' The self-assignment writes the stored alignment into the RTF now that a parent may exist.
    ''' </summary>
    Protected Overrides Sub OnParentChanged(e As EventArgs)
        HorizontalAlign = HorizontalAlign
        MyBase.OnParentChanged(e)
    End Sub

#End Region

#Region "Multiline-CenterAlign-Hack"
    ''' <summary>
    ''' The text is reassigned after switching, so the overridden Text setter runs and reapplies the
    ''' alignment.
    ''' </summary>
    Public Overrides Property Multiline As Boolean
        Get
            Return MyBase.Multiline
        End Get
        Set(value As Boolean)
            Dim currentText As String = Text
            MyBase.Multiline = value
            Text = currentText
        End Set
    End Property

    ''' <summary>
    ''' Runs on every TextChanged. The alignment is rewritten only when the stored value is Center
    ''' or Right and its control word is missing from the RTF; Left never triggers a rewrite.
    ''' </summary>
    Private Sub EnsureTextAlignIsNotBroken()
        If Parent Is Nothing Then Return
        If Rtf Is Nothing Then Return

        Dim shallResetAlign As Boolean = False
        If HorizontalAlign = HorizontalAlignment.Center Then
            shallResetAlign = Not Rtf.Contains(CenterAlign)
        ElseIf HorizontalAlign = HorizontalAlignment.Right Then
            shallResetAlign = Not Rtf.Contains(RightAlign)
        End If
        If shallResetAlign Then
            HorizontalAlign = HorizontalAlign
        End If
    End Sub
#End Region

End Class
End Namespace
