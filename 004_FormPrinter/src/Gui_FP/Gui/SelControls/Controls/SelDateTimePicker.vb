' Places an editable date on a workspace page. A real date-time picker is attached to the
' workspace only while the value is being edited, or when the object isn't editable. Otherwise the
' object is painted from a bitmap of a second, off-screen picker, with the date text drawn on top.
' Value, Format and TextAlign are the saved state. Setting Value pushes it into the live picker,
' records an undo entry and writes the picker's text into DataConnectContent, and incoming
' data-connect text is parsed back into Value. A Value with zero ticks is shown as the ErrorFormat
' text, and height is locked to the font so the top and bottom grab boxes are hidden.
Option Explicit On

Imports System.Drawing.Imaging
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.Localize
Imports FormPrinter.App.Core.OutputTasks
Imports AppWorkspace.AppWorkspace
Imports AppWorkspace.Objects
Imports UndoRedo

Namespace Gui_FP.Gui.SelControls.Controls
    <System.Diagnostics.DebuggerDisplay("SelDateTimePicker Rect={Rect} Value={Value}")> _
    Public Class SelDateTimePicker
        Inherits SelectableControl
        Implements IAlignable

#Region "new --> function"

        ''' <summary>
        ''' Picker subclass that consumes Tab and Shift+Tab itself instead of letting them move
        ''' focus, so the key handlers attached to the control still see those keys.
        ''' </summary>
        Protected Class ModifiedDateTimePicker
            Inherits System.Windows.Forms.DateTimePicker
            ''' <summary>
            ''' Um TAB und Shift+TAB im DateTimePicker abfangen zu können muss ProcessCmdKey geaendert werden
            ''' </summary>
            Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As System.Windows.Forms.Keys) As Boolean
                ' Any error raised inside the key event handlers below is skipped, and the method
                ' still reaches its Return.
                On Error Resume Next
                Dim result As Boolean = False
                Select Case keyData
                    Case Keys.Tab
                        result = True
                    ' Shift+Tab arrives as the combined flag value, so it needs its own case next
                    ' to plain Tab.
                    Case Keys.Shift Or Keys.Tab
                        result = True
                    Case Else
                        ' Every other key keeps the picker's normal command handling and its
                        ' result.
                        Return MyBase.ProcessCmdKey(msg, keyData)
                End Select
                If result Then

                    'OnKeyDown (und mkoglich OnKeyUp) von SendKey ausloesen, ermitteln spezielle Tasten
                    OnKeyDown(New KeyEventArgs(keyData))

                    'ähnlich zur Code in Textboxbase.WndProc
                    Dim e = New KeyEventArgs(keyData)
                    ' The character is built from the key code, so Tab and Shift+Tab both produce
                    ' the tab character.
                    OnKeyPress(New KeyPressEventArgs(ChrW(e.KeyCode)))
                    OnKeyUp(e)

                End If
                ' Returning True marks the key as handled, so the form does not move focus to
                ' another control.
                Return result

            End Function

        End Class


        ''' <summary>
        ''' Used as the picker's custom format whenever Value has zero ticks, and as the text
        ''' rendered for unparsable record content.
        ''' </summary>
        Protected Const ErrorFormat = "ERROR!"

        Public Overrides Property Owner As AppWorkspace.AppWorkspace.AppWorkspacePage
            Get
                Return MyBase.Owner
            End Get
            Set(value As AppWorkspace.AppWorkspace.AppWorkspacePage)
                ' Reassigning the same page is ignored, so the picker is not detached and attached
                ' again.
                If Owner Is value Then Exit Property

                MyBase.Owner = value
                ' The live picker must move to the new page's workspace controls, or be removed
                ' from them.
                SetRefControlOwner()
            End Set
        End Property

        Public Sub New()
            ' The zero height is replaced during initialization, because UpdateMinMaxSize pins the
            ' height to the font.
            Me.New(Nothing, New RectangleF(0, 0, 100, 0))
        End Sub
        Public Sub New(rect As Rectangle)
            Me.New(Nothing, rect)
        End Sub
        ''' <summary>
        ''' Passing False for initializeComponents skips setup, so a subclass can call
        ''' InitializeComponents itself with its own core data and draw level.
        ''' </summary>
        Protected Sub New(owner As AppWorkspace.AppWorkspace.AppWorkspacePage, rect As RectangleF, Optional initializeComponents As Boolean = True)
            MyBase.New(New ModifiedDateTimePicker)

            If initializeComponents Then
                Me.InitializeComponents(owner, New CoreSelectableControl(rect), DrawPriority.Level2)
                ' Takes the initial value as the restore point used by CanMoveBack and
                ' MoveBackableContent_MoveBack.
                MoveBackableContent_Save()
            End If
        End Sub

        Protected Overrides Sub InitializeComponents(owner As AppWorkspace.AppWorkspace.AppWorkspacePage, coreData As AppWorkspace.Objects.SelectableObject.CoreBase, drawLevel As AppWorkspace.AppWorkspace.DrawPriority)
            MyBase.InitializeComponents(owner, coreData, drawLevel)

            ' DateTimePicker.ProcessCmdKey verändert eingegebene Daten und setzt den Cursor nach vorne. Dadurch wird bei TAB, ENTER keine Daten verändert
            AddHandler Me.RefControl.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                                  If Me.EditValue AndAlso (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return) Then
                                                      Me.EditValue = False
                                                  End If
                                              End Sub

            AddHandler Me.CoreData.SizeChanged, Sub()
                                                    If EditValue Then EditValue = False
                                                End Sub
            AddHandler Me.RefControl.ValueChanged, Sub()
                                                       If Me.Value <> Me.RefControl.Value Then Me.Value = Me.RefControl.Value
                                                   End Sub

            Me.RefControl.Format = DateTimePickerFormat.Custom ' Ermoglicht MouseWheel op DownUp-Control
            Me.RefControl.Cursor = Cursors.Default ' Bei darueberfahren mit Maus und DateTimePicker im EditValue=true

            Me.MinimumSize = New Size(20, 0)
            Me.Format = "dd.MM.yyyy"
            Me.Value = Date.Now
            UpdateMinMaxSize()
        End Sub

#End Region ' New

#Region "Property Ref::SelControls"

        ''' <summary>
        ''' Edit mode shows the live picker and gives it focus. Leaving edit mode hides it and hands
        ''' selection back to the page.
        ''' </summary>
        Public Overrides Property EditValue As Boolean
            Get
                Return MyBase.EditValue
            End Get
            Set(value As Boolean)
                If value = EditValue Then Exit Property

                ' Edit mode can only be switched on when the object is editable. Turning it off
                ' always succeeds.
                MyBase.EditValue = (value AndAlso Edit)
                UpdateControlVisible()
                ' Visibility is decided by ControlIsVisible through UpdateControlVisible, so it is
                ' checked here after the update.
                If RefControl.Visible Then
                    RefControl.Focus()
                Else
                    If Owner IsNot Nothing Then Owner.SelectPage(True)
                End If
            End Set
        End Property
        Public Overrides Property Modus As SelectableControlBase.Modie
            Get
                Return MyBase.Modus
            End Get
            Set(value As SelectableControlBase.Modie)
                ' Edit mode always ends before the mode changes, so the picker never stays open
                ' into another mode.
                EditValue = False
                MyBase.Modus = value
            End Set
        End Property
        ''' <summary>
        ''' Narrows the base control to the subclass created in the constructor. The cast holds
        ''' because the constructor always passes a ModifiedDateTimePicker.
        ''' </summary>
        Protected Shadows ReadOnly Property RefControl As ModifiedDateTimePicker
            Get
                Return DirectCast(MyBase.RefControl, ModifiedDateTimePicker)
            End Get
        End Property
        Public Overrides Property Selected As Boolean
            Get
                Return MyBase.Selected
            End Get
            Set(value As Boolean)
                MyBase.Selected = value
                ' Deselecting ends edit mode. Selecting leaves it unchanged.
                EditValue = EditValue AndAlso Selected
            End Set
        End Property
        Public Overrides ReadOnly Property HasDrawableContent As Boolean
            Get
                Try
                    ' Content counts as drawable when the date formatted with the current format
                    ' is not blank. A format that throws is treated as drawable.
                    Return Me.Value.ToString(Me.Format).Trim <> ""
                Catch ex As Exception
                    Return True
                End Try
            End Get
        End Property

        Private _Format As String = ""
        Public Property Format() As String
            Get
                Return _Format
            End Get
            Set(ByVal value As String)
                ' An unchanged format returns early, so no undo entry and no redraw are produced.
                If value = Format Then Exit Property

                _Format = value
                ' The picker is updated first, so its CustomFormat matches before the change is
                ' recorded and redrawn.
                UpdateDtpValue()
                CheckForChanges(URItemFormat, value, Nothing)
                RedrawIfNecessary(True)
            End Set
        End Property
        Private _TextAlign As HorizontalAlignment = HorizontalAlignment.Left
        Public Property TextAlign As HorizontalAlignment Implements IAlignable.TextAlign
            Get
                Return Me._TextAlign
            End Get
            Set(ByVal value As HorizontalAlignment)
                If value = Me._TextAlign Then Exit Property

                Me._TextAlign = value
                Redraw(True)
                CheckForChanges(URItemTextAlign, value, Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Starts at the creation time and is replaced during InitializeComponents and whenever
        ''' data or XML is loaded.
        ''' </summary>
        Private _Value As Date = Date.Now
        Public Property Value() As Date
            Get
                Return _Value
            End Get
            Set(ByVal value As Date)
                ' VB keeps this Static per instance. It blocks re-entry while a change is in
                ' progress, for example from the picker's ValueChanged handler or from
                ' DataConnectContent feeding back into Value.
                Static newValueNodeCounter As New Boolean
                If newValueNodeCounter Then Exit Property
                newValueNodeCounter = True

                Try
                ' An equal date does nothing, which ends the ping-pong between Value and the
                ' picker's ValueChanged event.
                If value <> Me.Value Then
                    _Value = value
                    UpdateDtpValue()
                    ' The value change and the data-connect text change are grouped into one undo
                    ' container, so one undo reverts both.
                    OpenUndoContainer(Nothing)
                    CheckForChanges(Me._itemDtpValue, Me.Value.Ticks, Nothing) ' Value beeinflusst DataConnectContent
                    ' The text comes from the picker after UpdateDtpValue, so it uses the current
                    ' Format, or the ErrorFormat text when ticks are zero.
                    DataConnectContent = Me.RefControl.Text
                    CloseUndoContainer()

                    RedrawIfNecessary(True)
                End If
                Finally
                ' Resetting in Finally keeps the setter usable even if recording or redrawing
                ' throws.
                newValueNodeCounter = False
                End Try

            End Set
        End Property
        ''' <summary>
        ''' Mirrors Value into the live picker. Zero ticks, which DateTime.MinValue has, switches
        ''' the display to ErrorFormat instead of showing a date.
        ''' </summary>
        Private Sub UpdateDtpValue()
            If Me.Value.Ticks = 0 Then
                ' The picker's value is set to now only on the switch into error display, so
                ' repeated calls don't keep moving it.
                If Me.RefControl.CustomFormat <> ErrorFormat Then
                    Me.RefControl.Value = Date.Now
                End If
                Me.RefControl.CustomFormat = ErrorFormat
            Else
                ' Assigning only on a difference avoids raising ValueChanged again.
                If Me.RefControl.Value <> Me.Value Then
                    Me.RefControl.Value = Me.Value
                End If
                Me.RefControl.CustomFormat = Me.Format
            End If
        End Sub

#End Region ' Property

#Region "Property Ref::ContextMenu"

        ''' <summary>
        ''' Builds a new menu item on every access, carrying the Ctrl+E shortcut that
        ''' CheckForContextmenuShortcut also handles.
        ''' </summary>
        Protected ReadOnly Property ContextMenuItemEditValue As ToolStripMenuItem
            Get
                Dim psp As New ToolStripMenuItem("Wert bearbeiten", Nothing, Nothing, Keys.E Or Keys.Control)
                Return psp
            End Get
        End Property

        Protected Overrides Sub GenerateContextMenu(sender As Object, e As AppWorkspace.AppWorkspace.CooperatedContextMenuEventArgs)
            MyBase.GenerateContextMenu(sender, e)

            If Me.Selected Then
                ' With more than one selected object the group is still confirmed, but with no
                ' items, so value editing is offered only for a single selection.
                Dim items As MenuData.MenuDataItem() = {}
                If Me.Owner.SelectedObjects.Count = 1 Then
                    items = {
                        New MenuData.MenuDataItem("Edit Text", Me.ContextMenuItemEditValue,
                                                  Sub(obj As ToolStripItem) AddHandler obj.Click, AddressOf HandleEditValue
                                                 )}
                End If
                e.ContextMenuData.ConfirmItems("ObjectSpecific", items)
                ' Moves the object-specific group to the top of the menu.
                e.ContextMenuData.MoveMenuItem("ObjectSpecific", 0)
            End If
        End Sub

        Protected Overrides Sub CheckForContextmenuShortcut(e As KeyEventArgs)
            If Me.Selected AndAlso e.Control Then
                If e.KeyCode = Keys.E Then
                    Me.HandleEditValue()
                End If
            End If
            ' The base shortcut handling always runs, whether or not Ctrl+E was handled here.
            MyBase.CheckForContextmenuShortcut(e)
        End Sub

        Protected Sub HandleEditValue()
            ' Editing the value only starts when exactly one object is selected, matching the
            ' context menu entry.
            If Me.Owner.SelectedObjects.Count = 1 Then
                Me.EditValue = True
            End If
        End Sub

#End Region ' Property

#Region "Methode::PersonalStuff"

        Protected Overrides Sub DataConnectContentChanged()
            MyBase.DataConnectContentChanged()

            ' Incoming data-connect text replaces Value. Empty text gives today, and unparsable
            ' text gives MinValue, which is then displayed as ErrorFormat.
            Me.Value = GetDatensatzContent(DataConnectContent)
        End Sub
        ''' <summary>
        ''' Parses record text with the current culture. Empty gives today's date at midnight, and a
        ''' parse failure gives DateTime.MinValue, whose zero ticks mean error everywhere else in
        ''' this class.
        ''' </summary>
        Private Shared Function GetDatensatzContent(datensatzContent As String) As DateTime
            Try
                If datensatzContent = "" Then
                    Return Date.Now.Date
                Else
                    Return DateTime.Parse(datensatzContent)
                End If
            Catch ex As Exception
                Return DateTime.MinValue
            End Try
        End Function

        Protected Overrides Sub Object_AppWorkspaceChanged(sender As Object, e As AppWorkspace.AppWorkspace.AppWorkspacePage.AppWorkspaceChangedEventArgs)
            MyBase.Object_AppWorkspaceChanged(sender, e)
        End Sub

        Protected Overrides Sub Object_DoubleClick(sender As Object, e As AppWorkspace.AppWorkspace.ObjMouseEventArgs)
            ' A double-click opens value editing only when the object is selected and editable,
            ' the pointer is over it, no one has handled the event yet, and the rotate point is
            ' unchanged since mouse down.
            If Me.Selected AndAlso Me.Edit AndAlso MouseOverObj(e) AndAlso Not e.Handled AndAlso Me.MouseDownCoreData.RotatePoint = RotatePoint Then
                Me.EditValue = True
                e.Handled = True
            End If

            MyBase.Object_DoubleClick(sender, e)
        End Sub

        Protected Overrides Sub Object_MouseDown(sender As Object, e As AppWorkspace.AppWorkspace.CooperatedObjMouseEventArgs)
            ' Any mouse press on the object ends value editing before the base handles selection
            ' or dragging.
            If EditValue Then EditValue = False
            MyBase.Object_MouseDown(sender, e)
        End Sub

        Protected Overrides Sub CheckNavigateByKey(e As System.Windows.Forms.KeyEventArgs)
            ' While the picker has focus, the arrow keys go to the picker to change date parts,
            ' instead of moving the object.
            If Me.Focused AndAlso (e.KeyCode >= Keys.Left AndAlso e.KeyCode <= Keys.Down) Then
                ' Nichts machen
            Else
                MyBase.CheckNavigateByKey(e)
            End If
        End Sub

        Protected Overrides Sub HandleFontChanged(ByVal oldFont As System.Drawing.Font, ByVal newFont As System.Drawing.Font)
            MyBase.HandleFontChanged(oldFont, newFont)
            ' Height depends on the font height, so a font change must re-pin the minimum and
            ' maximum height.
            Me.UpdateMinMaxSize()
        End Sub
#End Region ' Methode

#Region "IO"
        ''' <summary>
        ''' Loads the base data with an empty Text element, then puts the stored Text back so the
        ''' source is left as it was. Format is loaded before Value, so the picker text written into
        ''' DataConnectContent uses the loaded format.
        ''' </summary>
        Public Overrides Sub LoadFromXMLInternal(xmlHelperSource As AppWorkspace.SerXMLFileFormat)
            If xmlHelperSource.ContainsElement("Text") Then
                Dim t = xmlHelperSource.GetString("Text")
                xmlHelperSource.SetString("Text", "")
                MyBase.LoadFromXMLInternal(xmlHelperSource)
                xmlHelperSource.SetString("Text", t)
            Else
                MyBase.LoadFromXMLInternal(xmlHelperSource) ' Load Rect
            End If
            With xmlHelperSource
                Me.Format = .GetString("Format")
                Me.Value = .GetDate("Value")
                If .ContainsElement("TextAlign") Then
                    ' Older files without TextAlign keep the current alignment.
                    Me.TextAlign = CType(.GetInteger("TextAlign"), HorizontalAlignment)
                End If
            End With
        End Sub
        ''' <summary>
        ''' Object-specific elements are written before the base data, and LoadFromXMLInternal reads
        ''' the same names.
        ''' </summary>
        Public Overrides Sub SaveToXmlInternal(xmlHelperTarget As AppWorkspace.SerXMLFileFormat)
            With xmlHelperTarget
                .SetString("Format", Me.Format)
                .SetDate("Value", Me.Value)
                .SetInteger("TextAlign", CInt(Me.TextAlign))
            End With
            MyBase.SaveToXmlInternal(xmlHelperTarget) ' Save Rect
        End Sub

#End Region ' IO

#Region "IRestoreable"

        ''' <summary>
        ''' Restore point for Value, taken in the constructor and by MoveBackableContent_Save.
        ''' </summary>
        Protected _moveBackableContentValue As DateTime = Date.Now
        Public Overrides ReadOnly Property CanMoveBack As Boolean
            Get
                ' Ticks are compared, so any change to the date or time makes the object
                ' restorable.
                Return MyBase.CanMoveBack OrElse _moveBackableContentValue.Ticks <> Me.Value.Ticks
            End Get
        End Property
        Public Overrides Sub MoveBackableContent_Save()
            _moveBackableContentValue = Me.Value
            MyBase.MoveBackableContent_Save()
        End Sub
        Public Overrides Sub MoveBackableContent_MoveBack()
            ' Goes through the Value setter, so restoring also updates the picker, records undo
            ' and refreshes the data-connect text.
            Me.Value = _moveBackableContentValue
            MyBase.MoveBackableContent_MoveBack()
        End Sub

#End Region ' IRestoreable

#Region "Zeichnen"

        Public Overrides Sub RenderObjectInternal(e As AppWorkspace.AppWorkspace.RenderEventArgs)
            ' Draws the picker's frame from a cached bitmap of the off-screen picker. The date
            ' text is then painted separately by RenderContent.
            Dim img As Image = GetDtpBitmap(e.ScaleFactor.X)

            Using _SF As Font = Me.ScaledFont(e.ScaleFactor.X), g = Graphics.FromImage(img)
                ' Ohne Graphics.FromImage(..) wird Text gelöscht
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

                ' Hintergrundfarbe
                g.FillRectangle(Brushes.White,
                                New Rectangle(SystemInformation.BorderSize.Width * 2, _
                                              SystemInformation.BorderSize.Height * 2, _
                                              CInt(Math.Min(g.MeasureString(RefControl.Text, _SF).Width, img.Width - SystemInformation.BorderSize.Width * 4 - 17)), _
                                              img.Height - SystemInformation.BorderSize.Height * 4)) ' '17' erstreckt sich bis kurz vor das UpDown
            End Using

            ' Selected objects are drawn lighter outside thumbnails, at alpha 110 of 255, about 43
            ' percent.
            Dim isAlphaImage As Boolean = Selected AndAlso Not e.IsThumbnail
            If isAlphaImage Then
                ' GetAlphaImage returns a new bitmap, so only this copy is disposed below. The
                ' cached bitmap is kept.
                img = GetAlphaImage(img, 110) ' Bild aufhellen
            End If

            ' Case 1: ThumbnailMode, Case 2: (Me.Selected AndAlso Me.EditValue)
            With e.Graphics
                ' Auto scaling is switched off while the target rectangle is scaled by hand, then
                ' switched back on for RenderContent.
                e.AutoScale = False
                ' The height comes from the scaled font height rather than the object height. For
                ' example, a 15-pixel font at scale 1 with a 1-pixel border gives 15 + 4 + 3 = 22.
                Dim targetRect As New RectangleF(Me.Left * e.ScaleFactor.X, _
                               Me.Top * e.ScaleFactor.Y, _
                               Me.Width * e.ScaleFactor.X, _
                               GetPreferredHeight(Me.Font.Height * e.ScaleFactor.X))
                .DrawImage(img, targetRect, New Rectangle(0, 0, img.Width, img.Height), GraphicsUnit.Pixel)
                If isAlphaImage Then img.Dispose()
                e.AutoScale = True

                ' Thumbnails use plain antialiasing. The page view uses ClearType grid fitting.
                e.Graphics.TextRenderingHint = If(e.IsThumbnail, Drawing.Text.TextRenderingHint.AntiAlias, Drawing.Text.TextRenderingHint.ClearTypeGridFit)
                Me.RenderContent(New RenderGraphics(e.Graphics))
            End With
        End Sub

        ''' <summary>
        ''' Draws the date text. With record content and a data-connect column, it formats that
        ''' record's value. Otherwise it uses the live picker's current text.
        ''' </summary>
        Public Overrides Sub RenderContent(context As IRenderable, Optional content As IRecordContent = Nothing)
            Dim c As String
            If content IsNot Nothing AndAlso Me.DataConnectColumnIndex > -1 Then
                Dim val = GetDatensatzContent(content(Me.DataConnectColumnIndex))
                ' Zero ticks means the record text was unparsable, so ErrorFormat is shown instead
                ' of a date.
                If val.Ticks = 0 Then
                    c = ErrorFormat
                Else
                    c = val.ToString(Me.Format)
                End If
            Else
                c = Me.RefControl.Text
            End If


            ' The offsets place the text inside the picker frame. With a 1-pixel system border the
            ' text starts 1 pixel right of and 3 pixels below the object's top-left corner.
            context.DrawString(c, _
                               Me.Font, _
                               Me.ForeColor, _
                               New Rectangle(CInt(Me.Rect.Left + SystemInformation.BorderSize.Width * 2 - 1),
                                             CInt(Me.Rect.Top + SystemInformation.BorderSize.Height * 2 + 1),
                                             CInt(Me.Rect.Width),
                                             CInt(Me.Rect.Height)),
                               Me.TextAlign)
        End Sub

#End Region

#Region "Undo/Redo"

        Protected URItemFormat As IUndoItem(Of String)
        ''' <summary>
        ''' Holds Value as ticks, because the undo item stores a Long and the restore lambda
        ''' rebuilds the date from it.
        ''' </summary>
        Protected _itemDtpValue As IUndoItem(Of Long)
        Protected URItemTextAlign As IUndoItem(Of HorizontalAlignment)

        ''' <summary>
        ''' Creates one undo item for each saved property. Each restore lambda goes back through the
        ''' property setter, so restoring also updates the picker and redraws.
        ''' </summary>
        Protected Overrides Sub InitializeUndoRedoInternal()
            With Me.URHelper
                Me.URItemFormat = .CreateURProperty(Me.Format,
                                                    "Anzeigeformat",
                                                    Sub(newVal)
                                                        Me.Format = newVal
                                                    End Sub,
                                                    {Context.UndoCategory_BackendChange},
                                                    True, False, True)

                Me._itemDtpValue = .CreateURProperty(Me.Value.Ticks,
                                                     "Eingabe",
                                                     Sub(newVal)
                                                         ' Rebuilding from ticks keeps the full precision of
                                                         ' the date and time.
                                                         Me.Value = New DateTime(newVal)
                                                     End Sub,
                                                     {Context.UndoCategory_FontendChange},
                                                     True, False, True)

                Me.URItemTextAlign = .CreateURProperty(Me.TextAlign,
                                                       "Textausrichtung",
                                                       Sub(newVal)
                                                           Me.TextAlign = newVal
                                                       End Sub,
                                                       {Context.UndoCategory_BackendChange},
                                                       False, False, True)
            End With
            MyBase.InitializeUndoRedoInternal()
        End Sub

        ''' <summary>
        ''' Wird kurz vor dem StartCalculations registriert um Änderungen nicht mehr in der UndoRedo-Liste zu speichern
        ''' </summary>
        Public Overrides Sub CheckLostFocusUndoAction()
            ' Copies any date still pending in the picker into Value before the base handles the
            ' lost-focus undo step.
            Me.Value = Me.RefControl.Value
            MyBase.CheckLostFocusUndoAction()
        End Sub

        Protected Overrides Sub CutAutoSyncLostSelection()
            Me.URItemFormat.CutAutoSyncValue()
            Me._itemDtpValue.CutAutoSyncValue()
            MyBase.CutAutoSyncLostSelection()
        End Sub

        Protected Overrides ReadOnly Property UndoRedoItemOfDataConnectProperty As UndoRedo.IUndoRedoable
            Get
                ' Changes coming through the data connection are tied to the value undo item.
                Return Me._itemDtpValue
            End Get
        End Property

#End Region ' Undo/Redo

#Region "Cusor"

        Public Overrides Function GetAction(e As AppWorkspace.AppWorkspace.ObjMouseEventArgs) As AppWorkspace.AppWorkspace.SelObjAction
            Dim objAction As SelObjAction = MyBase.GetAction(e)
            ' While editing, a right-edge resize action is replaced by a custom action with the
            ' default cursor and high priority, so the base resize is not returned.
            If EditValue AndAlso objAction.RotatedAction = Action.ResizeRightLine Then objAction = New SelObjAction(Me, Action.CustomAction3, Cursors.Default, CursorPriority.High, objAction.MouseOverObj, objAction.SelectedAtRequest)
            Return objAction
        End Function


        Protected Overrides Function GetGrabBoxRec(refRect As RectangleF, grabBox As AppWorkspace.Objects.SelectableObject.GrabPosition) As RectangleF
            Select Case grabBox
                ' Top and bottom boxes, corners included, are hidden because the height is pinned
                ' to the font.
                Case GrabPosition.ObenLinks, GrabPosition.ObenMitte, GrabPosition.ObenRechts, _
                     GrabPosition.UntenLinks, GrabPosition.UntenMitte, GrabPosition.UntenRechts
                    Return Rectangle.Empty
            End Select
            Return MyBase.GetGrabBoxRec(refRect, grabBox)
        End Function

        ''' <summary>
        ''' Hits inside the object or on the middle-left and middle-right grab boxes, which can lie
        ''' outside the rectangle, count as over the object.
        ''' </summary>
        Protected Overrides Function MouseOverObj(e As AppWorkspace.AppWorkspace.ObjMouseEventBase) As Boolean
            Dim rect = Me.ScaledRect
            Dim location = e.ScaledLocation(Me)

            If Not rect.Contains(location) AndAlso _
              Not Me.GetGrabBoxRec(rect, GrabPosition.MitteLinks).Contains(location) AndAlso _
              Not Me.GetGrabBoxRec(rect, GrabPosition.MitteRechts).Contains(location) Then
                Return False
            End If

            Return True
        End Function
#End Region ' Cursor

#Region "Datepicker zeichnen"
        ''' <summary>
        ''' Off-screen picker used only to produce frame bitmaps. Its value, format, font and width
        ''' are synced from the live picker before each render.
        ''' </summary>
        Protected _drawBitmapDtp As New ModifiedDateTimePicker With {.Format = DateTimePickerFormat.Custom}
        Private ReadOnly _dateTimePickerLockObj As New Object
        Private drawToBitmapCachedImage As Bitmap = Nothing
        ''' <summary>
        ''' Returns the cached frame bitmap, rebuilding it when CachedDtpIsValid is False. On a
        ''' drawing failure it recreates the off-screen picker and retries once. After a second
        ''' failure it clears the cache and returns a blank bitmap of the scaled width.
        ''' </summary>
        Protected Function GetDtpBitmap(scaleFactor As Single) As Image
            Dim alreadyRetried As Boolean = False
ReturnValueHasntSetWarning:
            ' The lock is reentrant, so CachedDtpIsValid can take the same lock from inside it.
            SyncLock _dateTimePickerLockObj
                Try
                    If Not CachedDtpIsValid Then
                        With _drawBitmapDtp
                            Me.UpdateDrawToBitmapDtp()
                            Dim tBitmap = New Bitmap(.Width, .Height)
                            _drawBitmapDtp.DrawToBitmap(tBitmap, New Rectangle(0, 0, .Width, .Height))
                            drawToBitmapCachedImage = tBitmap
                        End With
                    End If
                    Return drawToBitmapCachedImage
                Catch ex As Exception
                    If Not alreadyRetried Then
                        alreadyRetried = True
                        _drawBitmapDtp = New ModifiedDateTimePicker With {.Format = DateTimePickerFormat.Custom}
                        ' Jumping back leaves the lock, then re-enters it with the fresh picker.
                        ' The alreadyRetried flag keeps this to one retry.
                        GoTo ReturnValueHasntSetWarning
                    Else
                        drawToBitmapCachedImage = Nothing
                        Return New Bitmap(CInt(Me.Width * scaleFactor), Me._drawBitmapDtp.Height)
                    End If
                End Try
            End SyncLock
        End Function
        ''' <summary>
        ''' The cache is valid only when the off-screen picker already matches the live picker's
        ''' value and format, the scaled font and the scaled width, and a bitmap exists.
        ''' </summary>
        Private ReadOnly Property CachedDtpIsValid As Boolean
            Get
                SyncLock Me._dateTimePickerLockObj
                    With _drawBitmapDtp
                        Dim b As Boolean = .Value = Me.RefControl.Value
                        b = b And .CustomFormat = Me.RefControl.CustomFormat
                        b = b And .Font.Equals((Me.ScaledFont(MyBase.ScaleFactor)))
                        b = b And .Width = Me.Width * MyBase.ScaleFactor
                        b = b And drawToBitmapCachedImage IsNot Nothing
                        Return b
                    End With
                End SyncLock
            End Get
        End Property
        ''' <summary>
        ''' Copies the live state into the off-screen picker. The width is rounded to whole pixels
        ''' at the current scale.
        ''' </summary>
        Private Sub UpdateDrawToBitmapDtp()
            With Me._drawBitmapDtp
                .Value = Me.RefControl.Value
                .CustomFormat = Me.RefControl.CustomFormat
                .Font = Me.ScaledFont(MyBase.ScaleFactor)
                .Width = CInt(Me.Width * MyBase.ScaleFactor)
            End With
        End Sub

        Public Function GetAlphaImage(image As Image, alpha As Byte) As Image
            Dim imageAttributes As New ImageAttributes()
            ' Identity color matrix with the alpha row scaled by alpha/255, so colors stay the
            ' same and only opacity falls. For example, 110 gives about 0.43.
            Dim colorMatrix As New ColorMatrix(New Single()() {New Single() {1, 0, 0, 0, 0}, _
                                                           New Single() {0, 1, 0, 0, 0}, _
                                                           New Single() {0, 0, 1, 0, 0}, _
                                                           New Single() {0, 0, 0, CSng(alpha / 255), 0}, _
                                                           New Single() {0, 0, 0, 0, 1}})
            imageAttributes.SetColorMatrix(colorMatrix)
            Dim ret As New Bitmap(image.Width, image.Height, PixelFormat.Format32bppArgb)
            ' libgdiplus gives new bitmaps a resolution of 0, which SetResolution refuses.
            If image.HorizontalResolution > 0 Then ret.SetResolution(image.HorizontalResolution, image.VerticalResolution)
            Dim g As Graphics = Graphics.FromImage(ret)
            g.DrawImage(image, New Rectangle(0, 0, ret.Width, ret.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imageAttributes)
            g.Dispose()
            imageAttributes.Dispose()
            Return ret
        End Function

#End Region

#Region "SelControl"

        ''' <summary>
        ''' Minimum and maximum height are both set to the preferred height, fixing the object's
        ''' height while its width stays free.
        ''' </summary>
        Protected Sub UpdateMinMaxSize()
            Dim nh As Integer = GetPreferredHeight(Me.Font.Height)
            Me.MinimumSize = New Size(CInt(Me.MinimumSize.Width), nh)
            Me.MaximumSize = New Size(CInt(Me.MaximumSize.Width), nh)
        End Sub
        ''' <summary>
        ''' Adds four border heights plus 3 pixels to the given font height. With a 1-pixel border
        ''' that is 7 pixels.
        ''' </summary>
        Protected Function GetPreferredHeight(fontSize As Single) As Integer
            Dim additional As Single = SystemInformation.BorderSize.Height * 4 + 3
            Return CInt(fontSize + additional)
        End Function

        ''' <summary>
        ''' Keeps the live picker among the workspace's child controls exactly when it should be
        ''' shown, and removes it otherwise.
        ''' </summary>
        Private Sub SetRefControlOwner()
            If Owner IsNot Nothing AndAlso Owner.AppWorkspace IsNot Nothing Then

                With DirectCast(Owner.AppWorkspace, Control).Controls

                    ' The picker is attached when the object isn't editable, or while its value is
                    ' being edited.
                    If Owner IsNot Nothing AndAlso (Not Me.Edit OrElse EditValue) Then
                        If Not .Contains(Me.RefControl) Then
                            .Add(Me.RefControl)
                            ' Only the location is set here, because setting the size at this
                            ' point has no effect.
                            UpdateControlRect(BoundsSpecified.Location) ' Größe setzen bringt nichts
                        End If
                    Else
                        If .Contains(Me.RefControl) Then .Remove(Me.RefControl)
                    End If
                End With
            End If
        End Sub

        Protected Overrides Function ControlIsVisible() As Boolean
            ' Syncs the picker's attachment on every visibility check, so attachment follows the
            ' same condition used for visibility.
            SetRefControlOwner()
            Return (Me.EditValue Or Not Me.Edit) AndAlso Owner IsNot Nothing AndAlso ControlInitalized
        End Function

#End Region ' SelControl

    End Class

End Namespace
