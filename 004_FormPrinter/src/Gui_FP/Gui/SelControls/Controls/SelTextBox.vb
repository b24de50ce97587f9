' Shows and edits a text field on a form canvas by pairing a drawable selectable object with an
' embedded rich text box. The embedded box is shown only while the field is focused or in edit
' mode; otherwise the text is painted, either freely or into fixed character cells whose width is
' the usable width divided by MaxLength. Property setters report each change to an undo item and
' group related changes between OpenUndoContainer and CloseUndoContainer, so one user action
' undoes as one step. Mouse handlers split a field in two, resize it in whole-character steps and
' move text between fields by drag and drop. Key handlers hand focus to neighbouring fields at
' text edges or once MaxLength is reached, and data-connect content may be plain text or an XML
' element that also carries a length and a font size.
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.Objects
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Common.Draw
Imports FormPrinter.App.Common.Utils
Imports System.Drawing.Drawing2D
Imports System.Text
Imports UndoRedo

Namespace Gui_FP.Gui.SelControls.Controls

    ''' <summary>
    ''' The debugger shows the rectangle and text; the class combines the canvas object base with
    ''' need-content marking, alignment, text provision for the render services and overflow
    ''' checking.
    ''' </summary>
    <System.Diagnostics.DebuggerDisplay("SelTextBox Rect={Rect} Text={Text}")>
    Public Class SelTextBox
        Inherits SelectableControl
        Implements INeedContent
        Implements IAlignable
        Implements ITextContentProvider
        Implements ICanCheckOverflow

#Region "Konstruktoren Dispose"
        ''' <summary>
        ''' Starts without an owner page at width 100 and height 0; InitializeComponents then raises
        ''' the height to the minimal single-line height.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing, New RectangleF(0, 0, 100, 0))
        End Sub

        Public Sub New(rect As RectangleF)
            Me.New(Nothing, rect)
        End Sub

        ''' <summary>
        ''' Both render services are built before InitializeComponents and take this instance as
        ''' their content provider, so they read the live text, font and CharWidth each time they
        ''' are used. Passing False for doInitializeComponents leaves component setup to the caller.
        ''' </summary>
        Protected Sub New(ownerPage As AppWorkspace.AppWorkspace.AppWorkspacePage, rect As RectangleF, Optional doInitializeComponents As Boolean = True)
            MyBase.New(New ModifiedRichTextBox())
            ' Used by IsOverflow to measure text without fixed character cells.
            Me.charWidthIgnorantRenderingService = New SimpleTextRenderService(Me, True)
            ' The adapter swaps the alignment padding for the 1-pixel fixed padding, so the cells
            ' line up with CharWidth, which is also measured inside FixedSizeTextPadding.
            Me.fixedCharWidthRenderingService = New FixedCharWidthRenderService(New FixedTextSizeRenderServiceAdapter(Me, Me))
            ' InitializeComponents wires the key, text, mouse, drag and copy/paste events of the
            ' embedded box, turns off its border and scroll bars, and forces Rect to the minimal
            ' height for the current font.
            If doInitializeComponents Then
                InitializeComponents(ownerPage, New SelectableControlBase.CoreSelectableControl(rect), AppWorkspace.AppWorkspace.DrawPriority.Level2)
                MoveBackableContent_Save()
            End If
        End Sub
        Protected Overrides Sub InitializeComponents(ownerPage As AppWorkspace.AppWorkspace.AppWorkspacePage, initialCoreData As AppWorkspace.Objects.SelectableObject.CoreBase, drawLevel As AppWorkspace.AppWorkspace.DrawPriority)
            MyBase.InitializeComponents(ownerPage, initialCoreData, drawLevel)

            'Standard Eigenschaften vergeben
            RefControl.BorderStyle = Windows.Forms.BorderStyle.None
            AddHandler RefControl.KeyDown,
                Sub(sender As Object, e As KeyEventArgs)
                    If (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Enter) AndAlso EditValue AndAlso Not RefControl.Multiline Then EditValue = False

                    If Not EditValue AndAlso e.KeyCode = Keys.Back AndAlso MaxLength = 1 AndAlso Text = "" Then
                        'Navigieren zum letzten Objekt
                        [Global].FlagSelectedByNavigateLeftKey = True
                        e.Handled = True
                        NavigateObjBeforeMe()
                        [Global].FlagSelectedByNavigateLeftKey = False
                    End If
                End Sub
            AddHandler RefControl.TextChanged,
                Sub(sender As Object, e As EventArgs)
                    Text = RefControl.Text
                    If Me.Focused Then CheckNavigateByMaxLength()
                End Sub

            AddHandler RefControl.MouseDown, AddressOf RefControl_MouseDown
            AddHandler RefControl.MouseMove, AddressOf RefControl_MouseMove
            AddHandler RefControl.DragEnter, AddressOf DragEnter
            AddHandler RefControl.DragDrop, AddressOf DragDrop
            AddHandler RefControl.SelectionChanged, AddressOf OnSelectedTextChanged
            AddHandler RefControl.BeginCopyPasteAction,
                Sub(sender As Object, e As ModifiedRichTextBox.CopyPasteEventArgs)
                    'Ausschneiden ist eigentlich ein Löschen, wenn der gelöschte Text aber länger war als der neue, müssen die anderen Abbilder der Eigenschaft als Lösch-Benutzeraktion gewertet werden
                    CutAutoSyncValue_Text()
                    Dim UndoContainerName As String = Nothing
                    Select Case e.Modus
                        Case ModifiedRichTextBox.CopyPasteEventArgs.Modie.Cut : UndoContainerName = "Ausschneiden"
                        Case ModifiedRichTextBox.CopyPasteEventArgs.Modie.Copy : UndoContainerName = "Kopieren"
                        Case ModifiedRichTextBox.CopyPasteEventArgs.Modie.Paste : UndoContainerName = "Einfügen"
                    End Select
                    OpenUndoContainer(UndoContainerName)
                End Sub
            AddHandler RefControl.FinishCopyPasteAction,
                Sub()
                    CloseUndoContainer()
                End Sub
            AddHandler Me.CoreData.SizeChanged,
                Sub()
                    If EditValue Then EditValue = False
                End Sub
            AddHandler RefControl.TextEditDirectionChanged, AddressOf CutAutoSyncValue_Text

            RefControl.AllowDrop = True
            RefControl.ScrollBars = RichTextBoxScrollBars.None
            MinimumSize = New Size(5, MinimalHeight)
            Rect = New RectangleF(Rect.Left, Rect.Top, Rect.Width, MinimalHeight)
        End Sub
        ''' <summary>
        ''' The brush palette caches the brushes used by RenderObjectInternal and is released before
        ''' the base disposes the embedded control.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            Me.myBrushes.Dispose()
            Call MyBase.Dispose(disposing)
        End Sub
#End Region

        ''' <summary>
        ''' Edit mode requires Edit to be True. Showing the box focuses it and selects all text;
        ''' hiding it hands focus back to the owner page and ends the running text auto-sync. An
        ''' unchanged request returns early, so focus and selection are not reset again.
        ''' </summary>
        Public Overrides Property EditValue As Boolean
            Get
                Return MyBase.EditValue
            End Get
            Set(value As Boolean)
                ' Example: requesting True while Edit is False yields False, so a field that is
                ' not editable stays out of edit mode.
                Dim calced As Boolean = (value AndAlso Me.Edit)
                If calced = Me.EditValue Then Exit Property
                MyBase.EditValue = calced
                UpdateControlVisible()
                If RefControl.Visible Then
                    RefControl.Focus()
                    RefControl.SelectAll()
                Else
                    If Owner IsNot Nothing Then Owner.SelectPage(True)
                End If
                ' Runs after the control update, so text typed before leaving edit mode is closed
                ' off from later changes in the text undo item.
                If Not RefControl.Visible Then CutAutoSyncValue_Text()

                ' The redraw is forced because the painted text appears or disappears together
                ' with the embedded box.
                CheckLostFocusUndoAction()
                Redraw(New AppWorkspace.AppWorkspace.RedrawRect(Rect), True)
            End Set
        End Property

        ''' <summary>
        ''' Focus also toggles the embedded box through UpdateControlVisible. How focus arrived
        ''' decides the selection: arrow navigation or Tab/Enter selects everything, while a mouse
        ''' focus keeps the caret position the box sets itself.
        ''' </summary>
        Public Overrides Property Focused As Boolean
            Get
                Return MyBase.Focused
            End Get
            Set(value As Boolean)
                If value = Me.Focused Then Exit Property
                MyBase.Focused = value
                UpdateControlVisible()
                If Me.Focused Then
                    RefControl.Focus()
                    ' These global flags are raised only around the NavigateObj calls in the
                    ' neighbour's key handling, so they tell this field how it was reached.
                    If [Global].FlagSelectedByNavigateLeftKey OrElse [Global].FlagSelectedByNavigateRightKey Then
                        RefControl.Select(0, RefControl.TextLength)
                    Else
                        If [Global].FlagSelectedByNavigateRightKey Then
                            RefControl.Select(0, RefControl.TextLength)
                        Else
                            If [Global].FlagSelectedByTabKey Then RefControl.SelectAll()
                        End If
                    End If
                Else
                    'Um fehlerhafte Markierung sicherheitshalber entfernen
                    If Not Edit Then
                        ' Collapsing the selection and scrolling to the caret keeps a hidden,
                        ' non-editable box from carrying an old highlight into its next display.
                        RefControl.Select(0, 0)
                        RefControl.ScrollToCaret()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only Nothing or "" count as empty; a string of blanks counts as content for the
        ''' need-content marker.
        ''' </summary>
        Public ReadOnly Property IsEmptyContent As Boolean
            Get
                Return String.IsNullOrEmpty(Text)
            End Get
        End Property

        ''' <summary>
        ''' Edit mode is left before the mode changes, so the embedded box is hidden under the
        ''' previous mode's rules.
        ''' </summary>
        Public Overrides Property Modus As SelectableControlBase.Modie
            Get
                Return MyBase.Modus
            End Get
            Set(value As SelectableControlBase.Modie)
                EditValue = False
                MyBase.Modus = value
            End Set
        End Property

        ''' <summary>
        ''' Typed access to the embedded box; the base stores it as the ModifiedRichTextBox passed
        ''' to MyBase.New.
        ''' </summary>
        Protected Shadows ReadOnly Property RefControl() As ModifiedRichTextBox
            Get
                Return DirectCast(MyBase.RefControl, ModifiedRichTextBox)
            End Get
        End Property

        ''' <summary>
        ''' Deselecting also ends edit mode; selecting does not start it.
        ''' </summary>
        Public Overrides Property Selected As Boolean
            Get
                Return MyBase.Selected
            End Get
            Set(value As Boolean)
                MyBase.Selected = value
                EditValue = EditValue AndAlso Selected
            End Set
        End Property

        ''' <summary>
        ''' Backing field for the missing-content marker that UpdateBackColor shows.
        ''' </summary>
        Private _ShowNeedContent As Boolean = False
        ''' <summary>
        ''' The stored value is True only if NeedContent is set and the text is empty. Example:
        ''' setting True on a field holding "abc" stores False and leaves the back colour unchanged.
        ''' </summary>
        Public Overridable Property ShowNeedContent As Boolean Implements INeedContent.ShowNeedContent
            Get
                Return _ShowNeedContent
            End Get
            Set(value As Boolean)
                value = value AndAlso NeedContent AndAlso IsEmptyContent
                If value = ShowNeedContent Then Exit Property
                _ShowNeedContent = value
                UpdateBackColor()
            End Set
        End Property
        ''' <summary>
        ''' Starts as an empty array, so the Any() calls in rendering and saving have a list to
        ''' test.
        ''' </summary>
        Private _suggestedValues As IReadOnlyList(Of (String, String)) = New ValueTuple(Of String, String)() {}
        ''' <summary>
        ''' Compared by reference: a new list with the same pairs still counts as a change, is
        ''' pushed to the embedded box as NameValueTuple items, triggers a redraw for the drop-down
        ''' area and is recorded for undo.
        ''' </summary>
        Public Property SuggestedValues As IReadOnlyList(Of (String, String))
            Get
                Return Me._suggestedValues
            End Get
            Set(value As IReadOnlyList(Of (String, String)))
                If value Is Me._suggestedValues Then Exit Property
                Me._suggestedValues = value
                Me.RefControl.SuggestedValues = value.Select(Function(x) CType(x, NameValueTuple)).ToArray()
                RedrawIfNecessary()
                CheckForChanges(URItemSuggestedValues, value, Nothing)
            End Set
        End Property


        ''' <summary>
        ''' Padding for the current alignment; ContentRect shrinks Rect by it before plain text
        ''' rendering.
        ''' </summary>
        Protected ReadOnly Property TextPadding As Padding
            Get
                Return TextPadding(TextAlign)
            End Get
        End Property
        ''' <summary>
        ''' One pixel on every side, so Horizontal is 2 in every width and cell calculation.
        ''' </summary>
        Protected ReadOnly Property FixedSizeTextPadding As Padding
            Get
                'border original from winforms 1,3,1,3
                Return New Padding(1)
            End Get
        End Property

        ''' <summary>
        ''' The side the text runs toward gets one extra pixel. Example at scale 1: Left alignment
        ''' gives 1,1,2,1 (horizontal 3), Right gives 2,1,1,1, Center keeps 1 all round.
        ''' </summary>
        Friend Shared ReadOnly Property TextPadding(alignment As HorizontalAlignment) As Padding
            Get
                Dim res As Padding = ControlPaddingScaled(1)
                If alignment = HorizontalAlignment.Left Then
                    res.Right += 1
                ElseIf alignment = HorizontalAlignment.Right Then
                    res.Left += 1
                End If
                Return res
            End Get
        End Property
        ''' <summary>
        ''' Unscaled padding; MinimalHeight adds its vertical part to the font height.
        ''' </summary>
        Friend Shared ReadOnly Property ControlPadding() As Padding
            Get
                Return ControlPaddingScaled(1)
            End Get
        End Property
        ''' <summary>
        ''' Padding takes whole pixels, so the scaled value is rounded: 0.4 gives 0 and 1.6 gives 2.
        ''' </summary>
        Friend Shared ReadOnly Property ControlPaddingScaled(scaleFactorForPadding As Single) As Padding
            Get
                Return New Padding(1 * scaleFactorForPadding)
            End Get
        End Property


        ''' <summary>
        ''' Minimal height for the field's current font.
        ''' </summary>
        Protected ReadOnly Property MinimalHeight As Integer
            Get
                Return MinimalHeight(Font)
            End Get
        End Property
        ''' <summary>
        ''' Font height plus 2 pixels of vertical padding. Example: a font with Height 15 gives 17.
        ''' This is also the height that UpdateControlRect treats as single-line.
        ''' </summary>
        Public Shared ReadOnly Property MinimalHeight(font As Font) As Integer
            Get
                Return font.Height + ControlPadding.Vertical
            End Get
        End Property

        ''' <summary>
        ''' Places the embedded box over the scaled canvas rectangle, inset by the scaled padding,
        ''' and switches it to multiline when the field is taller than its minimum height.
        ''' </summary>
        Protected Overrides Sub UpdateControlRect(specified As BoundsSpecified)
            ' Example: with MinimumSize.Height 17, height 17 stays single-line and height 18 turns
            ' on multiline.
            Dim nowMultiline As Boolean = Rect.Height > MinimumSize.Height
            If RefControl.Multiline <> nowMultiline Then
                RefControl.Multiline = nowMultiline
                ' The font is reapplied after a multiline switch, because the embedded box is
                ' reconfigured by that change.
                UpdateControlFont()
            End If
            Dim controlPoint As Point = Point.Empty
            Dim scaledPadding = SelTextBox.ControlPaddingScaled(ScaleFactor)
            Try
                ' Subtracting 0.0001 moves coordinates that lie exactly on .5 just below it, so
                ' the conversion to Point rounds them down rather than to the nearest even number.
                If Owner IsNot Nothing Then controlPoint = Owner.CanvasClientPointToControlPoint(New Point(ScaledRect.X - 0.0001 + scaledPadding.Left, ScaledRect.Y - 0.0001 + scaledPadding.Top))
            Catch ex As OverflowException
                ' Rethrown with the scaled rectangle and padding in the message, keeping the
                ' original exception as inner exception.
                Throw New OverflowException($"Overflow bei SelTextBox.UpdateControlRect. ScaledRect: {ScaledRect.ToString()}, ControlPaddingScaled: {scaledPadding.ToString()}", ex)
            End Try
            ' Width and height lose the full scaled padding, so the box fits inside the border
            ' drawn by RenderObjectInternal.
            RefControl.SetBounds(controlPoint.X, controlPoint.Y, ScaledRect.Width - scaledPadding.Horizontal, ScaledRect.Height - scaledPadding.Vertical, specified)
        End Sub
        ''' <summary>
        ''' AndAlso binds tighter than OrElse, so the box is visible in edit mode regardless of the
        ''' base check; otherwise the base must allow it and the field must be focused or have no
        ''' fixed character width. Unfocused fixed-width fields are therefore painted instead of
        ''' shown.
        ''' </summary>
        Protected Overrides Function ControlIsVisible() As Boolean
            Return MyBase.ControlIsVisible() AndAlso (Focused OrElse CharWidth = -1) OrElse (EditValue AndAlso Edit AndAlso ControlInitalized)
        End Function
        ''' <summary>
        ''' Ends the running auto-sync of the text undo item; called when leaving edit mode, around
        ''' copy/paste and on losing selection.
        ''' </summary>
        Protected Sub CutAutoSyncValue_Text()
            URItemText.CutAutoSyncValue()
        End Sub

        ''' <summary>
        ''' Char width captured when a whole-character resize begins; -1 means no such resize is
        ''' running.
        ''' </summary>
        Private beginActionCharWidth As Single = -1
        ''' <summary>
        ''' True while a whole-character resize is running; GetSnaping and Object_KeyDownInternal
        ''' use it to adjust width and MaxLength.
        ''' </summary>
        Private snapeFixedCharWidth As Boolean = False
        ''' <summary>
        ''' The key and mouse sources are tracked apart, so the resize ends only after both have
        ''' released it.
        ''' </summary>
        Private snapeFixedCharWidthByKey As Boolean = False
        Private snapeFixedCharWidthByMouse As Boolean = False

        ''' <summary>
        ''' Width of one character cell, or -1 when the width is not fixed or no length limit is
        ''' set.
        ''' </summary>
        Public ReadOnly Property CharWidth As Single
            Get
                Return CalculateCharWidth(MaxLength)
            End Get
        End Property

        ''' <summary>
        ''' Divides the width inside FixedSizeTextPadding by the character count. Example: Width 102
        ''' and 10 characters give (102 - 2) / 10 = 10. A count of 0, a width of 2 or less, or
        ''' CharWidthFixed off give -1. RenderContent also calls it with a length read from
        ''' data-connect content.
        ''' </summary>
        Private Function CalculateCharWidth(maximumCharacters As Integer) As Single
            Dim tbWidth = Me.Width - FixedSizeTextPadding.Horizontal
            If CharWidthFixed AndAlso maximumCharacters <> 0 AndAlso tbWidth > 0 Then
                Return tbWidth / maximumCharacters
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Backing field; LoadFromXMLInternal writes it directly so no MaxLength adjustment or undo
        ''' entry happens while loading.
        ''' </summary>
        Private _CharWidthFixed As Boolean = False
        ''' <summary>
        ''' MaxLength from before fixed width was turned on, restored when it is turned off.
        ''' </summary>
        Private maxLenghtBeforeFixed As Integer = 0
        ''' <summary>
        ''' Turning fixed width on keeps the old MaxLength and, when cells would be wider than 35
        ''' units or there is no limit, derives a new one from the preferred character width.
        ''' Turning it off restores the kept length. Flag and length share one undo container.
        ''' </summary>
        Public Property CharWidthFixed As Boolean
            Get
                Return _CharWidthFixed
            End Get
            Set(value As Boolean)
                If value = _CharWidthFixed Then Exit Property
                OpenUndoContainer(Nothing)
                ' The field is True while MaxLength changes below, so the MaxLength setter does
                ' not record the derived or restored length as _LastMaxLength; the requested value
                ' is stored afterwards.
                _CharWidthFixed = True
                CheckForChanges(URItemCharWidthFixed, value, Nothing)
                If value Then
                    'Beim Aktivieren überlegen, ob es schon Festbreit ist. Wenn nicht, Maxlänge anpassen
                    maxLenghtBeforeFixed = MaxLength
                    ' Example: Width 200 with MaxLength 4 gives 50-unit cells, above 35, so the
                    ' length becomes 200 divided by the preferred character width, rounded to a
                    ' whole number.
                    If MaxLength = 0 OrElse Me.Width / MaxLength > 35 Then MaxLength = Me.Width / fixedCharWidthRenderingService.GetPreferedCharWidth()
                Else
                    MaxLength = maxLenghtBeforeFixed
                End If
                _CharWidthFixed = value
                CloseUndoContainer()

                RedrawIfNecessary()
            End Set
        End Property

        ''' <summary>
        ''' Reflects the embedded box, whose mode UpdateControlRect sets from the height.
        ''' </summary>
        Public ReadOnly Property Multiline As Boolean
            Get
                Return RefControl.Multiline
            End Get
        End Property
        ''' <summary>
        ''' The height is raised to at least the minimal height for the current font; the width
        ''' passes through unchanged.
        ''' </summary>
        Public Overrides Property MinimumSize As SizeF
            Get
                Return MyBase.MinimumSize
            End Get
            Set(value As SizeF)
                If value.Height < MinimalHeight Then value.Height = MinimalHeight
                MyBase.MinimumSize = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for the mandatory-field flag.
        ''' </summary>
        Private _NeedContent As Boolean = False
        ''' <summary>
        ''' Records the change for undo; ShowNeedContent is not recalculated here and has to be set
        ''' again to refresh the marker.
        ''' </summary>
        Public Property NeedContent As Boolean Implements INeedContent.NeedContent
            Get
                Return _NeedContent
            End Get
            Set(value As Boolean)
                If value = NeedContent Then Exit Property
                _NeedContent = value
                CheckForChanges(URItemNeedContent, value, Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Last positive length set while fixed width was off; -1 until one has been set or loaded.
        ''' </summary>
        Private _LastMaxLength As Integer = -1
        ''' <summary>
        ''' Current limit if one is set; otherwise the last remembered limit, or 6 when none has
        ''' ever been remembered. Example: MaxLength 0 after an earlier 8 returns 8.
        ''' </summary>
        Public ReadOnly Property LastMaxLength As Integer
            Get
                If Me.MaxLength = 0 Then
                    If _LastMaxLength = -1 Then
                        Return 6
                    Else
                        Return _LastMaxLength
                    End If
                Else
                    Return Me.MaxLength
                End If
            End Get
        End Property

        ''' <summary>
        ''' Backing field; 0 means no limit.
        ''' </summary>
        Private _MaxLenght As Integer = 0
        ''' <summary>
        ''' MaxLength - Anzahl an Zeichen, die maximal im Textfeld stehen dürfen.
        ''' </summary>
        ''' <value>Maximale Textlänge</value>
        ''' <returns>Maximale Textlänge -> 0 wenn keine Längenbeschränkung</returns>
        ''' <remarks>Ist durch CharWidthFixed abhängig, kann auch LastMaxLenght gesetzt werden</remarks>
        Public Property MaxLength As Integer
            Get
                Return _MaxLenght
            End Get
            Set(value As Integer)
                ' Skipping equal values keeps undo records, events and redraws to real changes.
                If value = Me.MaxLength Then Exit Property
                _MaxLenght = value
                ' Only positive limits set while fixed width is off are remembered for
                ' LastMaxLength.
                If value > 0 AndAlso Not CharWidthFixed Then _LastMaxLength = value
                ' The embedded box enforces the same limit while typing, and 0 lifts it there as
                ' well.
                RefControl.MaxLength = value
                CheckForChanges(URItemMaxLenght, value, Nothing)
                OnMaxCharLengthChanged()
                ' A new limit changes CharWidth, so the cell separators have to be repainted.
                RedrawIfNecessary()
            End Set
        End Property
        ''' <summary>
        ''' Caret position in the embedded box; DragDrop uses it as the insertion point.
        ''' </summary>
        Public Property SelectionStart As Integer
            Get
                Return RefControl.SelectionStart
            End Get
            Set(value As Integer)
                RefControl.SelectionStart = value
            End Set
        End Property
        ''' <summary>
        ''' Passes through to the embedded box; DragDrop reads it on the source field to cut the
        ''' moved text.
        ''' </summary>
        Public Property SelectionLength As Integer
            Get
                Return RefControl.SelectionLength
            End Get
            Set(value As Integer)
                RefControl.SelectionLength = value
            End Set
        End Property

        ''' <summary>
        ''' Line breaks are normalised to LF before comparing, so text that differs only in CR/LF
        ''' versus LF, which the rich text box uses internally, is not treated as a change. Example:
        ''' "a" &amp; vbCrLf &amp; "b" equals "a" &amp; vbLf &amp; "b" and returns early.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                Dim fodderOrigin = Me.Text.Replace(vbCrLf, vbLf).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
                Dim fodderNew = value.Replace(vbCrLf, vbLf).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
                If fodderOrigin = fodderNew Then Exit Property

                ' The container takes the text undo item's title; the null-conditional guards the
                ' case that the item does not exist yet.
                OpenUndoContainer(URItemText?.Title)
                MyBase.Text = value
                ' Non-empty text clears the need-content marker; empty text does not set it again.
                If Not Me.IsEmptyContent Then ShowNeedContent = False
                ' The overflow colour depends on the text length, so it is refreshed on each
                ' change while overflow display is on.
                If Me.DisplayAndCheckOverflow Then UpdateBackColor()
                ' Mirrors the new text into the data-connect content, inside the same undo
                ' container.
                DataConnectContent = value
                CloseUndoContainer()
            End Set
        End Property

        ''' <summary>
        ''' Backing field for the alignment; it also decides the padding side in TextPadding.
        ''' </summary>
        Private _TextAlign As HorizontalAlignment = HorizontalAlignment.Left
        ''' <summary>
        ''' Pushes the alignment to the embedded box, reapplies the font, forces a full redraw and
        ''' records the change for undo.
        ''' </summary>
        Public Property TextAlign As HorizontalAlignment Implements IAlignable.TextAlign
            Get
                Return _TextAlign
            End Get
            Set(value As HorizontalAlignment)
                If value = _TextAlign Then Exit Property
                _TextAlign = value
                RefControl.HorizontalAlign = value
                UpdateControlFont()
                Redraw(True)
                CheckForChanges(URItemTextAlign, value, Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Rechnet die Maximale Zeichenanzahl aus, welche angezeigt werden können, bei einer festen Zeichenbreite
        ''' </summary>
        ''' <param name="targetCharWidth">Feste Zeichenbreite</param>
        ''' <param name="tbWidth">Veränderte Breite der Textbox - zum testen</param>
        Public Function CharWidthMaxLength(targetCharWidth As Single, Optional tbWidth As Single = -1) As Single
            ' -1 stands for the current width; UpdateSplitPosition passes the planned width of
            ' each half instead.
            If tbWidth = -1 Then tbWidth = Me.Width
            ' Result is fractional; callers truncate or round it up. Example: width 102 at char
            ' width 10 gives (102 - 2) / 10 = 10.
            Return (tbWidth - FixedSizeTextPadding.Horizontal) / targetCharWidth
        End Function
        ''' <summary>
        ''' Inverse of CharWidthMaxLength: the box width that holds the given number of cells.
        ''' Example: char width 10 and 10 characters give 10 * 10 + 2 = 102; -1 stands for the
        ''' current MaxLength.
        ''' </summary>
        Public Function CharWidthTbWidth(targetCharWidth As Single, Optional maxLenght As Integer = -1) As Single
            If maxLenght = -1 Then maxLenght = Me.MaxLength
            Return targetCharWidth * maxLenght + FixedSizeTextPadding.Horizontal
        End Function
        ''' <summary>
        ''' With fixed cells the right padding grows to cover the grab box, which GetGrabBoxRec
        ''' moves out past the right edge, so redraws include it.
        ''' </summary>
        Public Overrides ReadOnly Property DrawRect As AppWorkspace.AppWorkspace.RedrawRect
            Get
                Dim tmp = MyBase.DrawRect
                If CharWidth > -1 Then tmp.FixedPadding = New Padding(tmp.FixedPadding.Left, tmp.FixedPadding.Top, Math.Max(tmp.FixedPadding.Right, GrabRecSize + _moveFixedCharWidthGrabPadding + 2), tmp.FixedPadding.Bottom)
                Return tmp
            End Get
        End Property

        Private ReadOnly Property ITextContentProvider_TextAlign As HorizontalAlignment Implements ITextContentProvider.TextAlign
            Get
                Return Me.TextAlign
            End Get
        End Property
        Private ReadOnly Property ITextContentProvider_CharWidth As Single Implements ITextContentProvider.CharWidth
            Get
                Return Me.CharWidth
            End Get
        End Property
        Private ReadOnly Property ITextContentProvider_Font As Font Implements ITextContentProvider.Font
            Get
                Return Me.Font
            End Get
        End Property
        Private ReadOnly Property ITextContentProvider_ForeColor As Color Implements ITextContentProvider.ForeColor
            Get
                Return Me.ForeColor
            End Get
        End Property
        ''' <summary>
        ''' Rect shrunk by the alignment padding; the fixed-width adapter swaps this padding back
        ''' out.
        ''' </summary>
        Private ReadOnly Property ITextContentProvider_ContentRect As RectangleF Implements ITextContentProvider.ContentRect
            Get
                Return Shrink(Rect, TextPadding)
            End Get
        End Property
        Private ReadOnly Property ITextContentProvider_Text As String Implements ITextContentProvider.Text
            Get
                Return Me.Text
            End Get
        End Property


#Region "Implements ICanCheckOverflow"
        ''' <summary>
        ''' Backing field for overflow display.
        ''' </summary>
        Private _displayAndCheckOverflow As Boolean
        ''' <summary>
        ''' A change updates the back colour, which shows overflow.
        ''' </summary>
        Public Property DisplayAndCheckOverflow As Boolean Implements ICanCheckOverflow.DisplayAndCheckOverflow
            Get
                Return Me._displayAndCheckOverflow
            End Get
            Set(value As Boolean)
                If value = Me.DisplayAndCheckOverflow Then Exit Property
                Me._displayAndCheckOverflow = value
                UpdateBackColor()
            End Set
        End Property
        ''' <summary>
        ''' Fixed-width fields report no overflow; otherwise the plain render service measures the
        ''' current text against the content area.
        ''' </summary>
        Public Function IsOverflow() As Boolean Implements ICanCheckOverflow.IsOverflow
            If CharWidthFixed Then Return False
            Return Me.charWidthIgnorantRenderingService.IsContentOverflow()
        End Function
#End Region

        ''' <summary>
        ''' Creates a new item on each call, showing Ctrl+E as shortcut; the click handler is
        ''' attached by the menu data callback.
        ''' </summary>
        Protected ReadOnly Property ContextMenuItemEditValue() As ToolStripMenuItem
            Get
                Return New ToolStripMenuItem("Text bearbeiten", Nothing, Nothing, Keys.Control Or Keys.E)
            End Get
        End Property
        ''' <summary>
        ''' Adds the edit item only when this field is selected and is the only selected object;
        ''' with several selected, an empty list is confirmed for the group. The group is then moved
        ''' to the first menu position.
        ''' </summary>
        Protected Overrides Sub GenerateContextMenu(sender As System.Object, e As AppWorkspace.AppWorkspace.CooperatedContextMenuEventArgs)
            MyBase.GenerateContextMenu(sender, e)

            If Not Selected Then Exit Sub

            Dim items1() As AppWorkspace.AppWorkspace.MenuData.MenuDataItem = {}

            If Owner.SelectedObjects.Count = 1 Then
                items1 =
                    {
                    New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("Edit Text", ContextMenuItemEditValue, Sub(obj As ToolStripItem) AddHandler obj.Click, AddressOf HandleEditValue)
                    }
            End If

            'Typisches Beispiel für einen nicht kombinierbaren Item-Baum
            e.ContextMenuData.ConfirmItems("ObjectSpecific", items1)
            e.ContextMenuData.MoveMenuItem("ObjectSpecific", 0)
        End Sub
        ''' <summary>
        ''' Ctrl+E starts edit mode only for a single selected field; the base handler still runs
        ''' for its own shortcuts.
        ''' </summary>
        Protected Overrides Sub CheckForContextmenuShortcut(e As System.Windows.Forms.KeyEventArgs)
            If Selected AndAlso e.Control Then
                If e.KeyCode = Keys.E Then
                    If Owner.SelectedObjects.Count = 1 Then HandleEditValue()
                End If
            End If
            MyBase.CheckForContextmenuShortcut(e)
        End Sub
        ''' <summary>
        ''' Shared entry for the menu item, Ctrl+E and double click; the EditValue setter still
        ''' requires Edit.
        ''' </summary>
        Protected Sub HandleEditValue()
            EditValue = True
        End Sub

        ''' <summary>
        ''' Clipboard actions are offered only while the embedded box is shown, because they run
        ''' inside it.
        ''' </summary>
        Public Overrides ReadOnly Property CanCutContent As Boolean
            Get
                Return RefControl.Visible AndAlso RefControl.CanCutText
            End Get
        End Property
        Public Overrides ReadOnly Property CanCopyContent As Boolean
            Get
                Return RefControl.Visible AndAlso RefControl.CanCopyText
            End Get
        End Property
        Public Overrides ReadOnly Property CanPasteContent As Boolean
            Get
                Return RefControl.Visible AndAlso RefControl.CanPasteText
            End Get
        End Property
        ''' <summary>
        ''' Reports availability only while the box is shown; SelectAllContent itself does not check
        ''' it.
        ''' </summary>
        Public Overrides ReadOnly Property CanSelectAllContent As Boolean
            Get
                Return RefControl.Visible
            End Get
        End Property
        ''' <summary>
        ''' Handle_Cut raises BeginCopyPasteAction and FinishCopyPasteAction, which open and close
        ''' the undo container named in InitializeComponents.
        ''' </summary>
        Public Overrides Sub CutContent()
            If Not CanCutContent Then Exit Sub
            RefControl.Handle_Cut()
        End Sub
        Public Overrides Sub CopyContent()
            If Not CanCopyContent Then Exit Sub
            RefControl.Handle_Copy()
        End Sub
        Public Overrides Sub PasteContent()
            If Not CanPasteContent Then Exit Sub
            RefControl.Handle_Paste()
        End Sub
        Public Overrides Sub SelectAllContent()
            RefControl.SelectAll()
        End Sub

        ''' <summary>
        ''' Applies connected content: text always, MaxLength and font size only when the content
        ''' supplies them, and the font only when its size differs. The box becomes read-only only
        ''' when a record relation exists and the content was structured.
        ''' </summary>
        Protected Overrides Sub DataConnectContentChanged()
            MyBase.DataConnectContentChanged()
            Dim contentData As DataConnectContentData = ParseDataConnectContent(DataConnectContent)

            Text = contentData.Text
            If contentData.MaxLength.HasValue Then MaxLength = contentData.MaxLength.Value
            If contentData.FontSize.HasValue AndAlso Not Font.Size = contentData.FontSize.Value Then Font = Font.WithOtherPointSize(contentData.FontSize.Value)
            RefControl.ReadOnly = HasDataConnectRecordRelation AndAlso contentData.IsStrucuredData
        End Sub

        ''' <summary>
        ''' Parsed content; Nothing in a field means the content did not supply that value.
        ''' </summary>
        Private Class DataConnectContentData
            Public Property Text As String
            Public Property MaxLength As Integer?
            Public Property FontSize As Single?
            Public Property IsStrucuredData As Boolean
        End Class

        ''' <summary>
        ''' Content starting with "&lt;FormPrinterData " (trailing space included) is parsed as XML
        ''' attributes; anything else becomes the text as is, with no limit or font size.
        ''' </summary>
        Private Shared Function ParseDataConnectContent(rawContent As String) As DataConnectContentData
            Dim res As New DataConnectContentData

            If rawContent.StartsWith("<FormPrinterData ") Then
                Try
                    res.IsStrucuredData = True
                    ' Example: <FormPrinterData Text="Ab" MaxLenght="4" FontSize="9.5"/> gives
                    ' text "Ab", length 4 and font size 9.5. The length attribute is read under
                    ' the name MaxLenght.
                    Dim xData = XElement.Parse(rawContent)
                    Dim xAttributeText = xData.Attribute("Text")
                    If xAttributeText IsNot Nothing Then res.Text = xAttributeText.Value

                    Dim xAttributeMaxLength = xData.Attribute("MaxLenght")
                    ' Invariant culture makes "9.5" parse the same on every system locale.
                    If xAttributeMaxLength IsNot Nothing Then res.MaxLength = Integer.Parse(xAttributeMaxLength.Value, System.Globalization.CultureInfo.InvariantCulture)

                    Dim xAttributeFontSize = xData.Attribute("FontSize")
                    If xAttributeFontSize IsNot Nothing Then res.FontSize = Single.Parse(xAttributeFontSize.Value, System.Globalization.CultureInfo.InvariantCulture)
                Catch ex As Exception
                    ' Any parse failure discards values already read and returns only a fixed
                    ' error text, still marked as structured so the box becomes read-only.
                    res = New DataConnectContentData()
                    res.IsStrucuredData = True
                    res.Text = "(FEHLER in der Datenstruktur)"
                End Try
            Else
                res.Text = rawContent
            End If

            Return res
        End Function

        ''' <summary>
        ''' Records whether text was already selected when the button went down, so a following drag
        ''' moves that selection instead of extending it.
        ''' </summary>
        Private _hasSelectionByMouseDown As Boolean = False
        Private Sub RefControl_MouseDown(sender As Object, e As MouseEventArgs)
            _hasSelectionByMouseDown = (RefControl.SelectionLength > 0)
        End Sub
        ''' <summary>
        ''' Dragging with the left button after pressing on a selection starts a drag of the
        ''' selected text, marking this field as the shared drag source. Exceptions from DoDragDrop
        ''' are dropped.
        ''' </summary>
        Private Sub RefControl_MouseMove(sender As Object, e As MouseEventArgs)
            If _hasSelectionByMouseDown AndAlso e.Button = MouseButtons.Left Then
                DragSource = Me
                Try
                    RefControl.DoDragDrop(RefControl.SelectedText, DragDropEffects.Copy Or DragDropEffects.Move)
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Shared by all fields: the field a drag started in, or Nothing for drags coming from
        ''' outside; DragEnter and DragDrop use it to tell copy from move.
        ''' </summary>
        Protected Shared DragSource As SelTextBox
        ''' <summary>
        ''' Only text is accepted; drags from another field move, outside drags copy.
        ''' </summary>
        Private Shared Sub DragEnter(sender As Object, e As DragEventArgs)
            If Not e.Data.GetDataPresent(DataFormats.Text) Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            If DragSource Is Nothing Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End Sub
        ''' <summary>
        ''' Undo container name for text inserted by drag and drop.
        ''' </summary>
        Protected Const NameDragDropTextChanged As String = "DragDrop"
        ''' <summary>
        ''' Inserts dropped text at the caret and, for a field-to-field drag, removes the selection
        ''' from the source, all in one undo container. The inserted text is left selected in the
        ''' focused target.
        ''' </summary>
        Private Sub DragDrop(sender As Object, e As DragEventArgs)
            Dim content = e.Data.GetData(DataFormats.Text).ToString

            ' AndAlso binds tighter than OrElse: the drop is accepted when there is no limit, or
            ' when the combined length fits and the source is another field. Example: limit 10
            ' with 6 characters accepts 4 dropped characters and rejects 5.
            If RefControl.MaxLength = 0 OrElse (RefControl.TextLength + content.Length) <= RefControl.MaxLength AndAlso DragSource IsNot Me Then
                OpenUndoContainer(NameDragDropTextChanged)
                Dim pos As Integer = RefControl.SelectionStart
                Dim rightPart = RefControl.Text.Substring(pos)
                Text = RefControl.Text.Substring(0, pos) & content & rightPart
                If DragSource IsNot Nothing Then
                    ' Cuts the source's selection by splicing the text before and after it.
                    DragSource.Text = DragSource.Text.Substring(0, DragSource.RefControl.SelectionStart) & DragSource.Text.Substring(DragSource.SelectionStart + DragSource.SelectionLength)
                    DragSource.RefControl.ReleaseDragDrop()
                    DragSource = Nothing
                End If
                RefControl.SelectionStart = pos
                RefControl.SelectionLength = content.Length
                RefControl.Focus()
                CloseUndoContainer()
            ElseIf DragSource IsNot Nothing Then
                ' A rejected drop still releases the source and clears its selection, so the drag
                ' state does not carry over to the next drag.
                DragSource.RefControl.ReleaseDragDrop()
                DragSource.RefControl.SelectionLength = 0
                DragSource = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Neither split half may be narrower than the minimum width or one character cell;
        ''' CharWidth -1 leaves the minimum width in charge.
        ''' </summary>
        Private ReadOnly Property MinSplitWidth As Integer
            Get
                Return Math.Max(MinimumSize.Width, CharWidth)
            End Get
        End Property

        ''' <summary>
        ''' Canvas-level drag over the field: strings are accepted as copy only if editable, but the
        ''' event is marked handled whenever the point is inside, so objects below do not react.
        ''' </summary>
        Protected Overrides Sub Object_DragOver(sender As Object, e As AppWorkspace.AppWorkspace.ObjDragEventArgs)
            If Not e.Handled AndAlso Rect.Contains(e.Location(Me)) Then
                If Edit AndAlso e.Data.GetDataPresent(DataFormats.StringFormat) Then e.Effect = DragDropEffects.Copy
                e.Handled = True
            End If
            MyBase.Object_DragOver(sender, e)
        End Sub
        ''' <summary>
        ''' Unlike the embedded box's DragDrop, a canvas drop replaces the whole text.
        ''' </summary>
        Protected Overrides Sub Object_DragDrop(sender As Object, e As AppWorkspace.AppWorkspace.ObjDragEventArgs)
            If Not e.Handled AndAlso Rect.Contains(e.Location(Me)) Then
                If e.Data.GetDataPresent(DataFormats.StringFormat) Then Text = CStr(e.Data.GetData(DataFormats.StringFormat))
                e.Handled = True
            End If
            MyBase.Object_DragDrop(sender, e)
        End Sub
        ''' <summary>
        ''' Double click starts edit mode only when the field is selected, editable, under the
        ''' mouse, not already handled, not clicked with Ctrl alone, and not moved since the button
        ''' went down.
        ''' </summary>
        Protected Overrides Sub Object_DoubleClick(sender As Object, e As AppWorkspace.AppWorkspace.ObjMouseEventArgs)
            If Selected AndAlso Edit AndAlso MouseOverObj(e) AndAlso Not e.Handled AndAlso System.Windows.Forms.Control.ModifierKeys <> Keys.Control AndAlso MouseDownCoreData.RotatePoint = Me.RotatePoint Then
                HandleEditValue()
                e.Handled = True
            End If
            MyBase.Object_DoubleClick(sender, e)
        End Sub

        ''' <summary>
        ''' Places the split between this field and splittedTb at canvas x. x is first clamped so
        ''' each half keeps MinSplitWidth plus 5. Example: Left 100 and MinSplitWidth 20 move x
        ''' below 125 up to 125.
        ''' </summary>
        Private Sub UpdateSplitPosition(x As Integer)
            If x - 5 - Me.Left < MinSplitWidth Then x = Me.Left + MinSplitWidth + 5
            If splittedTb.Rect.Right - (x + 5) < MinSplitWidth Then x = splittedTb.Rect.Right - MinSplitWidth - 5

            'Position aufteilen und die neuen ChangePoints berechnen
            Dim oldChangePoint As New PointF(x, x)
            ' In fixed mode the two points are recomputed from the cell counts; otherwise they
            ' become x - 5 and x + 5, leaving a 10-unit gap.
            Dim newChangePoint As New PointF(x, x)
            If CharWidthFixed Then
                'MaxLength aufteilen, alles andere passiert automatisch über die Eigenschaft
                MaxLength = CInt(Math.Truncate(CharWidthMaxLength(charWidthBeforeSplit, oldChangePoint.X - Me.Left)))
                splittedTb.MaxLength = Math.Ceiling(splittedTb.CharWidthMaxLength(charWidthBeforeSplit, splittedTb.Rect.Right - newChangePoint.X))

                'Fälle von "reshow" abfangen -> was vorher sichtbar war muss auch später noch sichtbar sein!
                Do
                    ' Example with char width 10, Left 0, clone right edge 202 and x 101: left
                    ' gets 9 cells and ends at 92, right gets ceil(9.9) = 10 and starts at 100.
                    ' Since 100 is not below 92 the loop ends with 19 cells.
                    oldChangePoint.X = Me.Left + CharWidthTbWidth(charWidthBeforeSplit, MaxLength)
                    newChangePoint.X = splittedTb.Rect.Right - splittedTb.CharWidthTbWidth(charWidthBeforeSplit, splittedTb.MaxLength)
                    ' Overlapping halves shrink the right half one cell at a time until its left
                    ' edge is not left of the first half's right edge.
                    If newChangePoint.X < oldChangePoint.X Then
                        'Zweiten reduzieren
                        splittedTb.MaxLength -= 1
                    Else
                        ' A right half with no cells takes one from the left half, so both stay
                        ' visible.
                        If splittedTb.MaxLength = 0 And MaxLength > 0 Then 'GAR NICHT sichtbar
                            'Ersten reduzieren
                            splittedTb.MaxLength = 1
                            MaxLength -= 1
                        Else
                            Exit Do
                        End If
                    End If
                Loop
            Else
                oldChangePoint.X = x - 5
                newChangePoint.X = x + 5

                ' Snapping is tried for the left half's right edge and the right half's left edge,
                ' and the smaller shift moves both points, keeping the 10-unit gap.
                If SnapingActivated AndAlso splittedTb.Owner IsNot Nothing Then
                    'Snaping nur fürs Textfeld durchführen
                    Dim textBefore = RectangleF.FromLTRB(Me.Rect.Left, Me.Rect.Top, oldChangePoint.X, Me.Rect.Bottom)
                    Dim snapedTextBefore = CType(GetSnaping(New AppWorkspace.Objects.SelRectangle.CoreRectangle(textBefore), AppWorkspace.AppWorkspace.Action.ResizeRightLine, False), AppWorkspace.Objects.SelectableFigure.CoreFigure).Rect
                    Dim textAfter = RectangleF.FromLTRB(newChangePoint.X, splittedTb.Rect.Top, splittedTb.Rect.Right, splittedTb.Rect.Bottom)
                    Dim snapedTextAfter = CType(splittedTb.GetSnaping(New AppWorkspace.Objects.SelRectangle.CoreRectangle(textAfter), AppWorkspace.AppWorkspace.Action.ResizeLeftLine, False), AppWorkspace.Objects.SelectableFigure.CoreFigure).Rect
                    Dim deltaBefore As Single = snapedTextBefore.Right - textBefore.Right
                    Dim deltaAfter As Single = snapedTextAfter.Left - textAfter.Left
                    ' A zero delta means that edge did not snap; 100000 marks it so the other
                    ' edge's shift wins. Example: deltaBefore 0 and deltaAfter -3 shift both
                    ' points by -3.
                    If deltaBefore = 0 Then deltaBefore = 100000
                    If deltaAfter = 0 Then deltaAfter = 100000

                    Dim delta As Single = If(Math.Abs(deltaBefore) <= Math.Abs(deltaAfter), deltaBefore, deltaAfter)
                    If delta <> 100000 Then
                        oldChangePoint.X += delta
                        newChangePoint.X += delta
                    End If
                End If
            End If

            ' Both rectangles are set only at the end, after every adjustment above.
            Rect = RectangleF.FromLTRB(Rect.Left, Rect.Top, oldChangePoint.X, Rect.Bottom)
            splittedTb.Rect = RectangleF.FromLTRB(newChangePoint.X, splittedTb.Rect.Top, splittedTb.Rect.Right, splittedTb.Rect.Bottom)

        End Sub

        ''' <summary>
        ''' Keeps the minimum height in step with the font; a field sitting exactly at the old
        ''' minimal height, meaning single-line, follows the new one.
        ''' </summary>
        Protected Overrides Sub HandleFontChanged(oldFont As System.Drawing.Font, newFont As System.Drawing.Font)
            MyBase.HandleFontChanged(oldFont, newFont)

            Dim oldMinHeight = MinimalHeight(oldFont)
            Dim newMinHeight = MinimalHeight(newFont)

            MinimumSize = New Size(MinimumSize.Width, newMinHeight)
            ' Example: minimal height 17 growing to 21 resizes a field of height 17 to 21 but
            ' leaves a multiline field of 40 unchanged.
            If Me.Height = oldMinHeight Then Height = newMinHeight
            ' Single-line fields move Top by the point size difference, for example up by 2 from
            ' 10 to 12 pt, so letters stay at the same height; this is skipped while URHelper
            ' reports an undo item changing.
            If Not Multiline AndAlso Not URHelper.URItemChanging Then
                'Top je nach Fontcell-Größe verschieben, damit Buchstaben auf gleichen Höhen sind
                Top -= (newFont.Size - oldFont.Size)
            End If

            If Me.DisplayAndCheckOverflow Then UpdateBackColor()
        End Sub

        ''' <summary>
        ''' Distance from the text baseline to the field top for a font, as a negative value. Points
        ''' become pixels at 100 per inch, and the descent share of the cell gives the baseline
        ''' offset.
        ''' </summary>
        Public Shared Function GetTopDeltaFromBaseLine(font As Font) As Single
            Dim fontSizeInPixel As Integer = font.SizeInPoints / 72 * 100
            'https://social.msdn.microsoft.com/Forums/en-US/b47f77db-c238-4fb3-9e92-0bdb37649a5a/get-ascent-for-a-font?forum=measure
            'https://www.microsoft.com/typography/otspec/ttch01.htm#para04
            Dim cellDescent = font.FontFamily.GetCellDescent(font.Style)
            ' Example: cell ascent 1800 and descent 200 design units give a ratio of 0.1; at 18 pt
            ' (25 pixels) the baseline offset is 2.5, and with a minimal height of 30 the result
            ' is -27.5.
            Dim descentRatio = cellDescent / (font.FontFamily.GetCellAscent(font.Style) + cellDescent)
            Dim baseLineDelta As Single = fontSizeInPixel * descentRatio
            Return -(MinimalHeight(font) - baseLineDelta) 'Requested minimaler Abstand zum Text
        End Function

        ''' <summary>
        ''' Top offset that centres the minimal-height field in a rectangle of rectHeight, plus the
        ''' estimated blank space above the glyphs from the font's ascent, descent, line spacing and
        ''' em height.
        ''' </summary>
        Public Shared Function GetTopDeltaFromTopRect(rectHeight As Single, font As Font) As Single
            Dim fontSizeInPixel As Integer = font.SizeInPoints / 72 * 100
            Dim cellAscent = font.FontFamily.GetCellAscent(font.Style)
            Dim cellDescent = font.FontFamily.GetCellDescent(font.Style)
            Dim lineSpacing = font.FontFamily.GetLineSpacing(font.Style)
            Dim emHeigth = font.FontFamily.GetEmHeight(font.Style)
            ' Line spacing left over after ascent and descent, scaled to pixels.
            Dim realFontSpace As Single = ((lineSpacing - cellAscent - cellDescent) * fontSizeInPixel) / emHeigth
            ' Half of the em box not covered by the ascent, less that extra spacing.
            Dim calcedRealFontWhite As Single = ((fontSizeInPixel - (cellAscent * fontSizeInPixel) / emHeigth) / 2) - realFontSpace
            Return (rectHeight - MinimalHeight(font)) / 2 + calcedRealFontWhite
        End Function

#Region "XML Serialize"
        ''' <summary>
        ''' MaxLength goes through its setter, while LastMaxLength, CharWidthFixed and the kept
        ''' length are written to fields directly. That way the stored values win over what the
        ''' setters would derive. Absent elements keep the current values, and the base data loads
        ''' last.
        ''' </summary>
        Public Overrides Sub LoadFromXMLInternal(xmlHelperSource As AppWorkspace.SerXMLFileFormat)
            With xmlHelperSource
                MaxLength = .GetInteger("MaxLength")
                If .ContainsElement("LastMaxLength") Then _LastMaxLength = .GetInteger("LastMaxLength")
                If .ContainsElement("CharWidthFixed") Then
                    _CharWidthFixed = .GetBoolean("CharWidthFixed")
                    maxLenghtBeforeFixed = .GetInteger("maxLenghtBeforeFixed")
                End If
                NeedContent = .GetBoolean("MustFilled")
                If .ContainsElement("TextAlign") Then TextAlign = CType(.GetInteger("TextAlign"), HorizontalAlignment)
                'Multiline Kontrolle
                If Not .GetBoolean("Multiline") Then
                    Height = MinimalHeight
                    UpdateControlRect(BoundsSpecified.Height)
                End If

                ' Pairs are read in element order into a new list, so the SuggestedValues setter
                ' sees a new reference and applies it.
                If .ContainsElement("SuggestedValues") Then
                    Dim res As New List(Of (String, String))
                    For Each xItem In .GetSingleElement("SuggestedValues").Elements("SuggestedValue")
                        res.Add((xItem.GetString("Name"), xItem.GetString("Value")))
                    Next
                    SuggestedValues = res
                End If
            End With
            MyBase.LoadFromXMLInternal(xmlHelperSource)
        End Sub
        ''' <summary>
        ''' Writes every setting, including the raw LastMaxLength, which may be -1, and the base
        ''' data last.
        ''' </summary>
        Public Overrides Sub SaveToXmlInternal(xmlHelperTarget As AppWorkspace.SerXMLFileFormat)
            With xmlHelperTarget
                .SetInteger("MaxLength", MaxLength)
                .SetBoolean("CharWidthFixed", CharWidthFixed)
                .SetInteger("maxLenghtBeforeFixed", maxLenghtBeforeFixed)
                .SetInteger("LastMaxLength", _LastMaxLength)
                .SetBoolean("MustFilled", NeedContent)
                .SetInteger("TextAlign", CType(TextAlign, Integer))
                .SetBoolean("Multiline", RefControl.Multiline)

                ' Old entries are removed first, so a list that is now empty leaves no stale
                ' pairs; entries are then written by index.
                xmlHelperTarget.RemoveAllEntriesOfItem("SuggestedValues")
                If SuggestedValues.Any() Then
                    With .GetOrAddSingleElement("SuggestedValues")
                        Dim index As Integer = 0
                        For Each nvt In SuggestedValues
                            Dim item = .GetOrAddElementAt("SuggestedValue", index)
                            item.SetString("Name", nvt.Item1)
                            item.SetString("Value", nvt.Item2)
                            index += 1
                        Next
                    End With
                End If
            End With
            MyBase.SaveToXmlInternal(xmlHelperTarget)
        End Sub
#End Region

        Private Const splitDistance As Integer = 5
        ''' <summary>
        ''' Unscaled border thickness; RenderObjectInternal scales it and keeps at least one pixel.
        ''' </summary>
        Protected Const BorderWidth As Integer = 1
        Private ReadOnly charWidthIgnorantRenderingService As SimpleTextRenderService
        Private ReadOnly fixedCharWidthRenderingService As FixedCharWidthRenderService
        ''' <summary>
        ''' Cell width captured when a split starts, so both halves use the original cell width
        ''' while MaxLength changes alter CharWidth.
        ''' </summary>
        Private charWidthBeforeSplit As Single = -1
        ''' <summary>
        ''' With fixed cells a custom grab box is drawn at the shifted middle-right position: an
        ''' orange fill plus four one-pixel black edges that leave the corners open. The base grab
        ''' boxes are drawn afterwards.
        ''' </summary>
        Public Overrides Sub RenderGrabBox(e As AppWorkspace.AppWorkspace.RenderEventArgs)
            If CharWidth > -1 Then
                Dim riGrabBoxRec = GetGrabBoxRec(ScaledRect, AppWorkspace.Objects.SelectableObject.GrabPosition.MitteRechts)
                With e.Graphics
                    'Backfigur
                    .FillRectangle(Brushes.Orange, New RectangleF(riGrabBoxRec.Left + 1, riGrabBoxRec.Top + 1, riGrabBoxRec.Width - 2, riGrabBoxRec.Height - 2))

                    'Smoothing mode for thin lines
                    If Not Angle Mod 90 = 0 Then .SmoothingMode = SmoothingMode.AntiAlias

                    'Rand verbessern
                    .FillRectangle(Brushes.Black, riGrabBoxRec.X + 1, riGrabBoxRec.Y, riGrabBoxRec.Width - 2, 1)
                    .FillRectangle(Brushes.Black, riGrabBoxRec.Right - 1, riGrabBoxRec.Y + 1, 1, riGrabBoxRec.Height - 2)
                    .FillRectangle(Brushes.Black, riGrabBoxRec.X + 1, riGrabBoxRec.Bottom - 1, riGrabBoxRec.Width - 2, 1)
                    .FillRectangle(Brushes.Black, riGrabBoxRec.Left, riGrabBoxRec.Y + 1, 1, riGrabBoxRec.Height - 2)
                End With
            End If
            MyBase.RenderGrabBox(e)
        End Sub
        ''' <summary>
        ''' Brushes are cached by colour here and released in Dispose.
        ''' </summary>
        Private ReadOnly myBrushes As New App.Common.Draw.BrushPalette()
        ''' <summary>
        ''' Paints fill, optional drop-down area, border, cell separators and, when the embedded box
        ''' is hidden or for thumbnails, the text. AutoScale stays off for the pixel-exact parts and
        ''' is back on at the end.
        ''' </summary>
        Public Overrides Sub RenderObjectInternal(e As AppWorkspace.AppWorkspace.RenderEventArgs)
            'TextBox bei Thumbnails anzeigen?
            Dim fillColor As Color = Color.FromArgb(If(Selected AndAlso Edit AndAlso Not EditValue AndAlso Not e.IsThumbnail, If(CharWidthFixed, 50, 110), 255), Me.GetBackColor(e.IsThumbnail))
            ' Below scale 1 the border and separators fade. Example: scale 0.4 gives alpha 102,
            ' scale 1 or more gives 255.
            Dim borderColor As Byte = If(e.ScaleFactor.X >= 1, 255, 255 * e.ScaleFactor.X)
            e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
            e.AutoScale = False

            ' The scaled border is at least one pixel on each axis.
            Dim border As New Point(Math.Max(1, BorderWidth * e.ScaleFactor.X), Math.Max(1, BorderWidth * e.ScaleFactor.Y))
            Dim outerRect As Rectangle
            Dim frontRect As Rectangle
            Try
                ' The same 0.0001 offset as in UpdateControlRect makes exact .5 coordinates round
                ' down.
                outerRect = New Rectangle(
                                     Rect.Left * e.ScaleFactor.X - 0.0001,
                                     Rect.Top * e.ScaleFactor.Y - 0.0001,
                                     Rect.Width * e.ScaleFactor.X,
                                     Rect.Height * e.ScaleFactor.Y
                                     )
            Catch ex As Exception
                ' Rethrown with the rectangle and scale factor in the message, keeping the
                ' original exception.
                Throw New Exception("Fehler beim Errechnen des Borders. Rect: " & Rect.ToString & "; ScaleFactor: " & e.ScaleFactor.ToString, ex)
            End Try
            frontRect = New Rectangle(outerRect.Left + border.X,
                                   outerRect.Top + border.Y,
                                 outerRect.Width - (border.X * 2),
                                   outerRect.Height - (border.Y * 2))

            ' A selected, editable field that is not in edit mode is drawn see-through: alpha 50
            ' with fixed cells, 110 otherwise; every other case uses an opaque fill.
            e.Graphics.FillRectangle(myBrushes.GetSolidBrush(fillColor), frontRect)

            If SuggestedValues.Any() Then
                e.AutoScale = True

                ' The drop-down area is drawn with AutoScale on, in canvas units offset one unit
                ' inside the field.
                e.Graphics.TranslateTransform(Me.Rect.Left + 1, Me.Rect.Top + 1)
                RefControl.DrawDropDownArea(e.Graphics, Me.ScaleFactor)

                e.AutoScale = False
            End If

            ' The path holds two nested rectangles, and the default alternate fill mode paints
            ' only the ring between them, which is the border.
            Using grPath As New GraphicsPath
                grPath.AddRectangle(outerRect)
                grPath.AddRectangle(frontRect)
                e.Graphics.FillPath(myBrushes.GetSolidBrush(Color.FromArgb(borderColor, 100, 100, 100)), grPath)
            End Using

            'TextBox-Viewer
            If CharWidth > 0 AndAlso (Edit OrElse Not Focused) Then
                ' Cell separators are drawn when cells exist and the field is editable or not
                ' focused.
                Dim fillBrush As SolidBrush = myBrushes.GetSolidBrush(Color.FromArgb(borderColor, Color.Red))
                Dim pixelSize As Single = Math.Max(1, Math.Round(e.ScaleFactor.X))
                Dim textBoxRectScaled As Rectangle = Rectangle.FromLTRB(
                    (Rect.Left * e.ScaleFactor.X), (Rect.Top * e.ScaleFactor.Y) + pixelSize,
                    (Rect.Right * e.ScaleFactor.X), (Rect.Bottom * e.ScaleFactor.Y) - pixelSize
                    )
                ' Draws one line between neighbouring cells. Example: 100 units inside the padding
                ' at char width 10 give 9 lines; lines past the field's right edge are skipped.
                For tmp As Integer = 1 To (Me.Width - FixedSizeTextPadding.Horizontal) / CharWidth - 1
                    Dim posX = (Me.Rect.Left + FixedSizeTextPadding.Left + (CharWidth * tmp)) * e.ScaleFactor.X
                    If posX < textBoxRectScaled.Right Then e.Graphics.FillRectangle(fillBrush, posX - (pixelSize / 2), textBoxRectScaled.Top,
                                                                                    pixelSize, textBoxRectScaled.Height)
                Next
            End If

            ' The text is painted only when the embedded box is not showing it, or for thumbnails,
            ' which get plain anti-aliasing instead of ClearType.
            If Not RefControl.Visible OrElse e.IsThumbnail Then
                e.Graphics.TextRenderingHint = If(e.IsThumbnail, System.Drawing.Text.TextRenderingHint.AntiAlias, System.Drawing.Text.TextRenderingHint.ClearTypeGridFit)
                e.AutoScale = True
                RenderContentInternal(New App.Core.OutputTasks.RenderGraphics(e.Graphics), Me, False)
            End If
            e.AutoScale = True
        End Sub

        ''' <summary>
        ''' Output rendering; when record content is given and a column is connected, the parsed
        ''' column value overrides the text, font size and, via CalculateCharWidth, the cell width.
        ''' </summary>
        Public Overrides Sub RenderContent(context As IRenderable, Optional content As IRecordContent = Nothing)
            Dim contentProvider As New OverrideContentProvider(Me, Me)

            If content IsNot Nothing AndAlso Me.DataConnectColumnIndex > -1 Then
                Dim dataContent = content(Me.DataConnectColumnIndex)
                Dim contentData As DataConnectContentData = ParseDataConnectContent(dataContent)

                contentProvider.TextOverride = contentData.Text
                contentProvider.FontSizeInPtOverride = contentData.FontSize
                If contentData.MaxLength.HasValue Then contentProvider.CharWidthOverride = CalculateCharWidth(contentData.MaxLength.Value)
            End If

            RenderContentInternal(context, contentProvider, True)
        End Sub

        ''' <summary>
        ''' Decorator over a text provider: each override left at Nothing falls back to the source
        ''' value.
        ''' </summary>
        Private Class OverrideContentProvider
            Implements ITextContentProvider

            Private ReadOnly _source As ITextContentProvider
            Private ReadOnly _textbox As SelTextBox

            Public Sub New(source As ITextContentProvider, textbox As SelTextBox)
                _source = source
                _textbox = textbox
            End Sub

            Public ReadOnly Property TextAlign As HorizontalAlignment Implements ITextContentProvider.TextAlign
                Get
                    Return _source.TextAlign
                End Get
            End Property

            Public ReadOnly Property CharWidth As Single Implements ITextContentProvider.CharWidth
                Get
                    If Me.CharWidthOverride.HasValue Then
                        Return Me.CharWidthOverride.Value
                    Else
                        Return _source.CharWidth
                    End If
                End Get
            End Property
            Public Property CharWidthOverride As Single?

            Public ReadOnly Property Font As Font Implements ITextContentProvider.Font
                Get
                    Dim f = _source.Font
                    If Me.FontSizeInPtOverride.HasValue Then
                        ' The font size is replaced through WithOtherPointSize; without an
                        ' override the source font is returned.
                        Return f.WithOtherPointSize(Me.FontSizeInPtOverride.Value)
                    Else
                        Return _source.Font
                    End If
                End Get
            End Property
            Public Property FontSizeInPtOverride As Single?
            Public ReadOnly Property ForeColor As Color Implements ITextContentProvider.ForeColor
                Get
                    Return _source.ForeColor
                End Get
            End Property

            Public Property TextOverride As String = Nothing
            ReadOnly Property Text As String Implements ITextContentProvider.Text
                Get
                    If Me.TextOverride IsNot Nothing Then Return Me.TextOverride Else Return _source.Text
                End Get
            End Property

            ReadOnly Property ContentRect As RectangleF Implements ITextContentProvider.ContentRect
                Get
                    ' Multiline fields keep their content rectangle.
                    If _textbox.Multiline Then Return _source.ContentRect
                    Dim sourceFontSize = _source.Font.Size
                    Dim newFontSize = Me.Font.Size
                    ' Single-line fields grow upward by the font size difference, so the bottom
                    ' stays put. Example: 10 to 12 moves Y up 2 and adds 2 to the height.
                    Dim delta = newFontSize - sourceFontSize
                    Return New RectangleF(_source.ContentRect.X, _source.ContentRect.Y - delta,
                                          _source.ContentRect.Width, _source.ContentRect.Height + delta)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Chooses the renderer from this field's CharWidth, not the provider's.
        ''' </summary>
        Private Sub RenderContentInternal(context As IRenderable, textContent As ITextContentProvider, renderForContent As Boolean)
            ' Free rendering runs when the field has no fixed cells, or on screen when it is
            ' focused but not editable; every other case renders into fixed cells.
            If CharWidth = -1 OrElse Not renderForContent AndAlso Not Edit AndAlso Focused Then
                Dim charWidthIgnorantRenderingService As New SimpleTextRenderService(textContent, True)
                Call charWidthIgnorantRenderingService.RenderContent(context, textContent.Text)
            Else
                'Zwei Unterschiede (je nach Zustand und Konstruktion des SelTextBoxes)
                '- Text abgeschnitten 
                '- TextLänge zum Control passend

                'Entweder RenderFixedCharWidth (weil größer)
                'Oder RenderNoCharWidth (weil größer oder gleich)
                'Gibt es immer etwas abgeschnittenes? Ja, die VerticalDistance

                Dim fixedWidthRenderingService As New FixedCharWidthRenderService(New FixedTextSizeRenderServiceAdapter(textContent, Me))
                fixedWidthRenderingService.RenderContent(context, textContent.Text)
            End If
        End Sub
        ''' <summary>
        ''' Non-editable fixed-width fields always get a full redraw; the others use the base logic.
        ''' </summary>
        Protected Overrides Sub RedrawIfNecessary(Optional redrawThumbnail As Boolean = True)
            If Not Edit AndAlso CharWidthFixed Then
                Redraw(True)
            Else
                MyBase.RedrawIfNecessary(redrawThumbnail)
            End If
        End Sub

        ''' <summary>
        ''' Wraps a text provider, passing everything through except the content rectangle, which
        ''' uses the fixed 1-pixel padding.
        ''' </summary>
        Private Class FixedTextSizeRenderServiceAdapter
            Implements ITextContentProvider
            Private ReadOnly _textbox As SelTextBox
            Private ReadOnly _source As ITextContentProvider
            Private ReadOnly Property ContentProviderSource As ITextContentProvider
                Get
                    Return _source
                End Get
            End Property
            Public Sub New(source As ITextContentProvider, textbox As SelTextBox)
                Me._source = source
                Me._textbox = textbox
            End Sub
            ReadOnly Property CharWidth As Single Implements ITextContentProvider.CharWidth
                Get
                    Return ContentProviderSource.CharWidth
                End Get
            End Property
            ReadOnly Property Font As Font Implements ITextContentProvider.Font
                Get
                    Return ContentProviderSource.Font
                End Get
            End Property
            ReadOnly Property ForeColor As Color Implements ITextContentProvider.ForeColor
                Get
                    Return ContentProviderSource.ForeColor
                End Get
            End Property
            ReadOnly Property ContentRect As RectangleF Implements ITextContentProvider.ContentRect
                Get
                    ' The alignment padding is added back and the fixed padding taken off, so the
                    ' first cell starts one unit inside the field.
                    Return Widen(_source.ContentRect, _textbox.TextPadding).Shrink(_textbox.FixedSizeTextPadding)
                End Get
            End Property
            ReadOnly Property Text As String Implements ITextContentProvider.Text
                Get
                    Return ContentProviderSource.Text
                End Get
            End Property
            ReadOnly Property TextAlign As HorizontalAlignment Implements ITextContentProvider.TextAlign
                Get
                    Return ContentProviderSource.TextAlign
                End Get
            End Property
        End Class


#Region "ICanNavigate implementation"
        ''' <summary>
        ''' With the split tool on, the inner band counts as the split area: wider than
        ''' MinSplitWidth plus 5 from each side, and between top and bottom. Otherwise the base
        ''' action applies, adjusted for the char-width grab box and edit mode.
        ''' </summary>
        Public Overrides Function GetAction(e As AppWorkspace.AppWorkspace.ObjMouseEventArgs) As AppWorkspace.AppWorkspace.SelObjAction
            Dim minSplit As Integer = MinSplitWidth + 5
            ' The middle band, at least one minimum split width plus 5 away from both edges, is
            ' the split area while the split tool is on.
            If Me(Modie.SplitTb) AndAlso
               e.Location(Me).X > Me.Left + minSplit AndAlso
               e.Location(Me).X < Rect.Right - minSplit AndAlso
               e.Location(Me).Y >= Me.Top AndAlso
               e.Location(Me).Y <= Rect.Bottom Then
                Return New AppWorkspace.AppWorkspace.SelObjAction(Me, AppWorkspace.AppWorkspace.Action.CustomAction1, SplitCursor, AppWorkspace.AppWorkspace.CursorPriority.High, True, Selected)
            Else
                Dim res = MyBase.GetAction(e)

                'Width change for fixedCharWidth
                If Selected AndAlso res.MouseOverObj Then
                    Dim scaledMouseLocation = e.ScaledLocation(Me)
                    ' The shifted char-width grab box is mapped to a horizontal resize,
                    ' CustomAction2.
                    If GetGrabBoxRec(ScaledRect, AppWorkspace.Objects.SelectableObject.GrabPosition.MitteRechts).Contains(scaledMouseLocation) Then
                        res = New AppWorkspace.AppWorkspace.SelObjAction(Me, AppWorkspace.AppWorkspace.Action.CustomAction2, Cursors.NoMoveHoriz, AppWorkspace.AppWorkspace.CursorPriority.High, res.MouseOverObj, res.SelectedAtRequest)
                    End If
                End If

                'EditValue gültigen Cursor anzeigen
                If EditValue AndAlso res.RotatedAction = AppWorkspace.AppWorkspace.Action.MoveAll Then
                    res = New AppWorkspace.AppWorkspace.SelObjAction(Me, AppWorkspace.AppWorkspace.Action.None, Cursors.Default, AppWorkspace.AppWorkspace.CursorPriority.Lowest, res.MouseOverObj, res.SelectedAtRequest)
                End If
                Return res
            End If
        End Function

        ''' <summary>
        ''' CustomAction2 is passed on as ResizeRightLine, so the shifted grab box resizes like the
        ''' right edge.
        ''' </summary>
        Protected Overrides Function GetNewCoreBase(RotatedDiff As PointF, RotatedAction As AppWorkspace.AppWorkspace.Action, ComanderObjRotatePoint As PointF) As AppWorkspace.Objects.SelectableObject.CoreBase
            Return MyBase.GetNewCoreBase(RotatedDiff, CInt(IIf(RotatedAction = AppWorkspace.AppWorkspace.Action.CustomAction2, AppWorkspace.AppWorkspace.Action.ResizeRightLine, RotatedAction)), ComanderObjRotatePoint)
        End Function
        ''' <summary>
        ''' Runs the base snapping, then corrects the height near its minimum and, during a
        ''' whole-character resize, rounds the width to whole cells.
        ''' </summary>
        Protected Overrides Function GetSnaping(idea As AppWorkspace.Objects.SelectableObject.CoreBase, rotatedAction As AppWorkspace.AppWorkspace.Action, Optional actionRaisedByKey As Boolean = False) As AppWorkspace.Objects.SelectableObject.CoreBase

            Dim oldRect = CType(idea, AppWorkspace.Objects.SelectableFigure.CoreFigure).Rect
            idea = MyBase.GetSnaping(idea, rotatedAction, actionRaisedByKey)

            With CType(idea, AppWorkspace.Objects.SelectableFigure.CoreFigure)
                Dim hDelta = .Rect.Height - MinimumSize.Height
                ' Heights no more than 4 above the minimum are corrected. With keys, 1 above jumps
                ' to 3 above and 2 above drops back to the minimum. Example with minimum 17: 18
                ' becomes 20 and 19 becomes 17.
                If hDelta <= 4 Then
                    If actionRaisedByKey Then
                        Dim newBottom = 0
                        If hDelta = 1 Then
                            newBottom = +2
                        ElseIf hDelta = 2 Then
                            newBottom = -2
                        End If
                        .Rect = New RectangleF(.Rect.Left, .Rect.Top, .Rect.Width, .Rect.Height + newBottom)
                    Else
                        If SnapingActivated Then
                            If rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeTopAll OrElse
                                rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeTopLine OrElse
                                rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeRightAll Then
                                ' With the mouse and snapping on, the height falls back to the
                                ' minimum; top-side actions keep the bottom in place, bottom-side
                                ' actions keep the top.
                                .Rect = New RectangleF(.Rect.Left, .Rect.Top + hDelta, .Rect.Width, .Rect.Height - hDelta)
                            ElseIf rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeBottomAll OrElse
                                rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeBottomLine OrElse
                                rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeLeftAll Then
                                .Rect = New RectangleF(.Rect.Left, .Rect.Top, .Rect.Width, .Rect.Height - hDelta)
                            End If
                        End If
                    End If
                End If

                If CharWidth <> -1 AndAlso snapeFixedCharWidth AndAlso Not actionRaisedByKey Then
                    ' The cell count comes from the width before snapping at the starting char
                    ' width, with at least one cell. Example: width 57 at char width 10 gives 6
                    ' cells and a target width of 62.
                    Dim newMaxLength As Integer = CInt(Math.Round(oldRect.Width / beginActionCharWidth))
                    If newMaxLength < 1 Then newMaxLength = 1
                    ' The width difference is added on the dragged side: left-side actions move
                    ' the left edge, right-side actions extend the right edge.
                    Dim wDiff As Single = CharWidthTbWidth(beginActionCharWidth, newMaxLength) - .Rect.Width
                    If rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeLeftAll Or rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeLeftLine Or rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeTopAll Then
                        .Rect = New RectangleF(.Rect.Left - wDiff, .Rect.Top, .Rect.Width + wDiff, .Rect.Height)
                    ElseIf rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeRightAll Or rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeRightLine Or rotatedAction = AppWorkspace.AppWorkspace.Action.ResizeBottomAll Then
                        .Rect = New RectangleF(.Rect.Left, .Rect.Top, .Rect.Width + wDiff, .Rect.Height)
                    End If
                    MaxLength = newMaxLength
                End If
            End With

            Return idea
        End Function

        ''' <summary>
        ''' Distance from the field's right edge to the shifted grab box, so it sits beyond the base
        ''' grab boxes.
        ''' </summary>
        Private _moveFixedCharWidthGrabPadding As Integer = GrabPadding + GrabRecSize + 3

        ''' <summary>
        ''' With fixed cells the top and bottom grab boxes are empty, so height and corners cannot
        ''' be dragged, and the middle-right box moves outward; the remaining boxes use the base
        ''' layout.
        ''' </summary>
        Protected Overrides Function GetGrabBoxRec(refRect As System.Drawing.RectangleF, grabBox As AppWorkspace.Objects.SelectableObject.GrabPosition) As System.Drawing.RectangleF
            If CharWidth = -1 Then Return MyBase.GetGrabBoxRec(refRect, grabBox)
            Select Case grabBox
                Case AppWorkspace.Objects.SelectableObject.GrabPosition.ObenLinks,
                     AppWorkspace.Objects.SelectableObject.GrabPosition.ObenMitte,
                     AppWorkspace.Objects.SelectableObject.GrabPosition.ObenRechts,
                     AppWorkspace.Objects.SelectableObject.GrabPosition.UntenRechts,
                     AppWorkspace.Objects.SelectableObject.GrabPosition.UntenMitte,
                     AppWorkspace.Objects.SelectableObject.GrabPosition.UntenLinks
                    Return Rectangle.Empty
                Case AppWorkspace.Objects.SelectableObject.GrabPosition.MitteRechts
                    'GrabBox ans Ende des verkleinerbaren Bereiches schieben.

                    Return New RectangleF(refRect.X + refRect.Width + _moveFixedCharWidthGrabPadding, (refRect.Y + (refRect.Height / 2)) - (GrabRecSize / 2), GrabRecSize, GrabRecSize)
                Case Else
                    Return MyBase.GetGrabBoxRec(refRect, grabBox)
            End Select
        End Function
#End Region

        ''' <summary>
        ''' Raised after each change of MaxLength.
        ''' </summary>
        Public Event MaxCharLengthChanged As EventHandler(Of EventArgs)
        ''' <summary>
        ''' Shared event, so listeners hear selection changes from any field; only the focused field
        ''' raises it.
        ''' </summary>
        Public Shared Event SelectedTextChanged(sender As Object, e As EventArgs)
        Protected Sub OnMaxCharLengthChanged()
            RaiseEvent MaxCharLengthChanged(Me, New EventArgs)
        End Sub
        Protected Sub OnSelectedTextChanged()
            If Not Me.Focused Then Return
            RaiseEvent SelectedTextChanged(Me, New EventArgs)
        End Sub

#Region "Factory"
#Region "Undo/Redo"
        ''' <summary>
        ''' Undo items for the properties this class adds; the text item comes from the base.
        ''' </summary>
        Protected URItemCharWidthFixed As IUndoItem(Of Boolean)
        Protected URItemMaxLenght As IUndoItem(Of Integer)
        Protected URItemNeedContent As IUndoItem(Of Boolean)
        Protected URItemTextAlign As IUndoItem(Of HorizontalAlignment)
        Protected URItemSuggestedValues As IUndoItem(Of IReadOnlyCollection(Of (String, String)))
        ''' <summary>
        ''' Registers the undo items with their current values and setters so undo and redo assign
        ''' the properties back. After the base setup, text changes are auto-synced until a cut.
        ''' </summary>
        Protected Overrides Sub InitializeUndoRedoInternal()
            With URHelper
                URItemCharWidthFixed = .CreateURProperty(CharWidthFixed, "Zeichenbreite", Sub(newVal As Boolean) CharWidthFixed = newVal, {Context.UndoCategory_BackendChange}, True, False, True)
                URItemMaxLenght = .CreateURProperty(Me.MaxLength, "Zeichenbegrenzung", Sub(newVal As Integer) MaxLength = newVal, {Context.UndoCategory_BackendChange}, True, False, True)
                URItemNeedContent = .CreateURProperty(Me.NeedContent, "Pflichtfeld", Sub(newVal As Boolean) NeedContent = newVal, {Context.UndoCategory_BackendChange}, False, False, True)
                URItemTextAlign = .CreateURProperty(Me.TextAlign, "Textausrichtung", Sub(newVal As HorizontalAlignment) TextAlign = newVal, {Context.UndoCategory_BackendChange}, False, False, True)
                URItemSuggestedValues = .CreateURProperty(Of IReadOnlyCollection(Of (String, String)))(
                    Me.SuggestedValues, "Standardwerte",
                    Sub(newVal As IReadOnlyCollection(Of (String, String)))
                        Me.SuggestedValues = newVal
                    End Sub,
                    {Context.UndoCategory_BackendChange}, False, False, False)
            End With


            MyBase.InitializeUndoRedoInternal()

            URItemText.AutoSyncValue = True
        End Sub
        ''' <summary>
        ''' Losing selection ends auto-sync for both text and MaxLength before the base does its
        ''' own.
        ''' </summary>
        Protected Overrides Sub CutAutoSyncLostSelection()
            CutAutoSyncValue_Text()
            URItemMaxLenght.CutAutoSyncValue()

            MyBase.CutAutoSyncLostSelection()
        End Sub

        ''' <summary>
        ''' Connected data changes are recorded through the text undo item.
        ''' </summary>
        Protected Overrides ReadOnly Property UndoRedoItemOfDataConnectProperty As IUndoRedoable
            Get
                Return URItemText
            End Get
        End Property
#End Region
#End Region

#Region "SplitMode"
        ''' <summary>
        ''' Loaded once per type from a resource in the main form's assembly.
        ''' </summary>
        Private Shared ReadOnly SplitCursor As Cursor = New Cursor _
            (Context.MainForm.GetType.Assembly.GetManifestResourceStream("FormPrinter.Split.ico"))

        ''' <summary>
        ''' The new right half while a split drag runs; Nothing otherwise, which is what the move
        ''' and up handlers test.
        ''' </summary>
        Private splittedTb As SelTextBox = Nothing
        ''' <summary>
        ''' Pressing the mouse leaves edit mode. The char-width grab box starts a whole-character
        ''' resize. On the split area the field is cloned with empty text and the clone added to the
        ''' page. The undo container opened here stays open until mouse up, so the whole split
        ''' undoes at once.
        ''' </summary>
        Protected Overrides Sub Object_MouseDown(sender As Object, e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
            If EditValue Then EditValue = False

            'FixedCharWidth change
            If e.ObjAction.RotatedAction = AppWorkspace.AppWorkspace.Action.CustomAction2 Then
                snapeFixedCharWidthByMouse = True
                BeginSnapFixedCharWidth()
            End If

            If e.CommanderObj Is Me AndAlso DirectCast(e.ObjAction, AppWorkspace.AppWorkspace.SelObjCursor).MouseOverObj AndAlso e.ObjAction.RotatedAction = AppWorkspace.AppWorkspace.Action.CustomAction1 Then
                OpenUndoContainer("Textfeld teilen")
                charWidthBeforeSplit = CharWidth
                splittedTb = CType(Me.Clone(), SelTextBox)
                splittedTb.Text = ""
                UpdateSplitPosition(e.Location(Me).X)

                Owner.Objects.Add(splittedTb)
                OwnerWorkspace.ImportantCursor = SplitCursor
                Owner.SelectedObjects.Clear()
            Else
                MyBase.Object_MouseDown(sender, e)
            End If
        End Sub
        ''' <summary>
        ''' During a split the position follows the mouse; dragging the char-width grab box is
        ''' corrected for the page area as a right-edge resize.
        ''' </summary>
        Protected Overrides Sub Object_MouseMove(sender As Object, e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
            If splittedTb IsNot Nothing Then UpdateSplitPosition(e.Location(Me).X)

            If Selected Then
                If e.ObjAction.RotatedAction = AppWorkspace.AppWorkspace.Action.CustomAction2 Then
                    TmpCoreData = GetCorrectedOutOfArreaGeometry(Me.TmpCoreData, AppWorkspace.AppWorkspace.Action.ResizeRightLine, False)
                End If
            End If

            MyBase.Object_MouseMove(sender, e)
        End Sub
        ''' <summary>
        ''' Ends a split by closing the MaxLength auto-sync on both halves and the undo container,
        ''' ends a mouse-driven char-width resize, and resets the split cursor.
        ''' </summary>
        Protected Overrides Sub Object_MouseUp(sender As Object, e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
            If splittedTb IsNot Nothing Then
                URItemMaxLenght.CutAutoSyncValue()
                splittedTb.URItemMaxLenght.CutAutoSyncValue()
                splittedTb = Nothing
                CloseUndoContainer()
            End If

            snapeFixedCharWidthByMouse = False
            EndSnapFixedCharWidth()

            If OwnerWorkspace.ImportantCursor Is SplitCursor Then OwnerWorkspace.ImportantCursor = Cursors.Default
            MyBase.Object_MouseUp(sender, e)
        End Sub
#End Region

#Region "Can Navigation"
        ''' <summary>
        ''' Applies only to a focused field not in edit mode: an open drop-down gets the keys first,
        ''' and arrow keys leave the field only at the matching text edge. Alt with Up or Down opens
        ''' the drop-down. Enter in a single-line field moves on like Tab, and other keys go to the
        ''' base. Outside these cases the base runs only when not in edit mode.
        ''' </summary>
        Protected Overrides Sub CheckNavigateByKey(e As KeyEventArgs)
            If Not e.Handled AndAlso Focused AndAlso Not EditValue Then
                'Control keys
                If RefControl.DroppedDown Then
                    RefControl.HandleKeysDroppedDown(e)
                Else
                    Select Case e.KeyCode
                        Case Keys.Left
                            If RefControl.SelectionStart = 0 AndAlso RefControl.SelectionLength = 0 Then
                                [Global].FlagSelectedByNavigateLeftKey = True
                                NavigateObjBeforeMe()
                                [Global].FlagSelectedByNavigateLeftKey = False
                                e.Handled = True
                            End If
                        Case Keys.Right
                            If RefControl.SelectionStart = RefControl.TextLength AndAlso RefControl.SelectionLength = 0 Then
                                [Global].FlagSelectedByNavigateRightKey = True
                                NavigateObjAfterMe()
                                [Global].FlagSelectedByNavigateRightKey = False
                                e.Handled = True
                            End If
                        Case Keys.Up
                            If e.Alt Then
                                RefControl.DroppedDown = True
                            Else
                                ' Up leaves the field only when the caret is on the first line.
                                If RefControl.GetLineFromCharIndex(RefControl.SelectionStart) = 0 Then
                                    NavigateToObjUpMe()
                                    e.Handled = True
                                End If
                            End If
                        Case Keys.Down
                            If e.Alt Then
                                RefControl.DroppedDown = True
                            Else
                                ' Down leaves the field only when the caret is on the last line.
                                If RefControl.GetLineFromCharIndex(RefControl.SelectionStart) >= RefControl.GetLineFromCharIndex(RefControl.TextLength) Then
                                    NavigateToObjDownMe()
                                    e.Handled = True
                                End If
                            End If
                        Case Keys.Enter

                            If Not RefControl.Multiline Then
                                [Global].FlagSelectedByTabKey = True
                                NavigateObjAfterMe()
                                [Global].FlagSelectedByTabKey = False
                                e.Handled = True
                            End If
                        Case Else
                            MyBase.CheckNavigateByKey(e)
                    End Select
                End If
            Else
                If Not EditValue Then MyBase.CheckNavigateByKey(e)
            End If
        End Sub

        ''' <summary>
        ''' Moves to the next field once the text reaches MaxLength with the caret at the end and no
        ''' selection. Example: MaxLength 4, typing the fourth character moves on; a limit of 0 or a
        ''' selection keeps focus.
        ''' </summary>
        Protected Sub CheckNavigateByMaxLength()
            If Not Me.Focused OrElse Me.EditValue OrElse Not RefControl.Text.Length = MaxLength OrElse MaxLength <= 0 OrElse RefControl.SelectionLength <> 0 OrElse RefControl.SelectionStart <> MaxLength Then Exit Sub
            NavigateObjAfterMe()
        End Sub
#End Region
#Region "ForceAction"
        ''' <summary>
        ''' Only the first start captures the char width, so keys and mouse together do not
        ''' overwrite it mid-resize.
        ''' </summary>
        Private Sub BeginSnapFixedCharWidth()
            If Not Me.snapeFixedCharWidth Then
                Me.snapeFixedCharWidth = True
                Me.beginActionCharWidth = Me.CharWidth
            End If
        End Sub
        ''' <summary>
        ''' The resize ends only after both the mouse and the Alt key have released it.
        ''' </summary>
        Private Sub EndSnapFixedCharWidth()
            If Me.snapeFixedCharWidthByMouse OrElse Me.snapeFixedCharWidthByKey Then
                Exit Sub
            End If
            Me.snapeFixedCharWidth = False
            Me.beginActionCharWidth = -1
        End Sub
        ''' <summary>
        ''' Alt starts a key-driven whole-character resize. With Shift, Left or Right changes the
        ''' cell count by one at the starting char width, fitted to the page area. Example: char
        ''' width 10 and 5 cells, Alt+Shift+Right gives 6 cells and width 62.
        ''' </summary>
        Protected Overrides Sub Object_KeyDown(sender As Object, e As KeyEventArgs)
            If e.Alt Then
                'FixedCharWidth change
                snapeFixedCharWidthByKey = True
                BeginSnapFixedCharWidth()

                If Selected AndAlso e.Shift AndAlso Me.beginActionCharWidth <> -1 Then
                    If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
                        Dim newMaxLength = MaxLength
                        ' The count does not go below one cell.
                        If e.KeyCode = Keys.Left AndAlso MaxLength > 1 Then
                            newMaxLength = MaxLength - 1
                        ElseIf e.KeyCode = Keys.Right Then
                            newMaxLength = MaxLength + 1
                        End If

                        OpenUndoContainer(Nothing)
                        Width = CType(GetCorrectedOutOfArreaGeometry(New AppWorkspace.Objects.SelRectangle.CoreRectangle(New RectangleF(Left, Top, CharWidthTbWidth(Me.beginActionCharWidth, newMaxLength), Height)), AppWorkspace.AppWorkspace.Action.ResizeRightLine, True), AppWorkspace.Objects.SelectableFigure.CoreFigure).Rect.Width
                        MaxLength = newMaxLength
                        CloseUndoContainer()
                        Exit Sub
                    End If
                End If
            End If

            MyBase.Object_KeyDown(sender, e)
        End Sub
        ''' <summary>
        ''' With Shift and Left or Right during a char-width resize, the cell count changes by one,
        ''' at least one, and the field gets a right-edge resize to the width of the new count at
        ''' the previous char width.
        ''' </summary>
        Protected Overrides Function Object_KeyDownInternal(sender As Object, e As KeyEventArgs, Faktor As Single) As AppWorkspace.Objects.SelectableObject.ActionCore
            If Me.CharWidth <> -1 AndAlso snapeFixedCharWidth AndAlso e.Shift Then
                If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
                    Dim sizerCore As AppWorkspace.Objects.SelectableFigure.CoreFigure = DirectCast(Me.CoreData.Clone(), AppWorkspace.Objects.SelectableFigure.CoreFigure)
                    Dim beginCharWidth As Single = CharWidth
                    OpenUndoContainer("Objektgröße ändern")
                    MaxLength = Math.Max(1, MaxLength + If(e.KeyCode = Keys.Left, -1, 1))

                    CloseUndoContainer()
                    sizerCore.Rect = New RectangleF(sizerCore.Rect.Left, sizerCore.Rect.Top, CharWidthTbWidth(beginCharWidth), sizerCore.Rect.Height)
                    Return New AppWorkspace.Objects.SelectableObject.ActionCore(AppWorkspace.AppWorkspace.Action.ResizeRightLine, sizerCore)
                End If
            End If
            Return MyBase.Object_KeyDownInternal(sender, e, Faktor)
        End Function

        ''' <summary>
        ''' Releasing Alt ends the key-driven resize; a mouse-driven one still running keeps it
        ''' active.
        ''' </summary>
        Protected Overrides Sub Object_KeyUp(sender As Object, e As KeyEventArgs)
            If snapeFixedCharWidth AndAlso (e.Modifiers And Keys.Alt) = 0 Then
                snapeFixedCharWidthByKey = False
                EndSnapFixedCharWidth()
            End If
            MyBase.Object_KeyUp(sender, e)
        End Sub
#End Region
    End Class

End Namespace
