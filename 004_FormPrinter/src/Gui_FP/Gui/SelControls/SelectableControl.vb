' Binds a WinForms control (RefControl) to a selectable workspace object and keeps the two in
' sync. The object's rect, scale factor, font, colors, text and size limits are pushed onto the
' control, and the control is positioned in the owner's control coordinates. When the workspace
' changes, the control moves into the new workspace's Controls collection. The control is shown
' only outside Edit and ConfigDataConnectRelation mode, and only after the object has been
' rendered or focused once; a change of owner or workspace resets that flag. Focus runs both ways
' between the Focused property and the control's Enter/Leave events, and key or mouse release
' closes any open undo container.
Imports System.Windows.Forms

Imports FormPrinter.App.Common.Utils

Imports AppWorkspace.Objects.SelectableObject
Imports System.Drawing

Namespace Gui_FP.Gui.SelControls
    Public MustInherit Class SelectableControl
        Inherits SelectableControlBase

        ''' <summary>
        ''' Set True by the first RenderObject or by gaining focus, and reset on every owner or
        ''' workspace change, so the control stays hidden until the object is drawn or focused
        ''' again.
        ''' </summary>
        Private _ControlInitialized As Boolean = False

        ''' <summary>
        ''' Snapshot of Rect taken when a core property change starts, so the finish handler can
        ''' tell which bounds actually moved.
        ''' </summary>
        Private rectPropertyChangedStart As RectangleF

        ''' <summary>
        ''' The scaled copy of Font that RefControl currently uses; it is owned here and disposed
        ''' when replaced.
        ''' </summary>
        Private _ScaledFont As Font

        Private ReadOnly _RefControl As Control

        Protected Sub New(ByVal refControl As Control)
            _RefControl = refControl
        End Sub

        Protected Overrides Sub InitializeComponents(ByVal owner As AppWorkspace.AppWorkspace.AppWorkspacePage, _
            ByVal coreData As CoreBase, ByVal drawLevel As AppWorkspace.AppWorkspace.DrawPriority)

            MyBase.InitializeComponents(owner, coreData, drawLevel)

            ' Create a window in Vb6-Forms you can't set parent of any
            ' Vb6 window to a not windowed control in vb.net -> set AllowDrop to false
            If Application.OleRequired <> Threading.ApartmentState.STA Then
                If Not RefControl.IsHandleCreated Then
                    Try
                        Dim dummy As Integer = Me.RefControl.Handle
                        RefControl.AllowDrop = False
                    Catch ex As Exception

                    End Try
                End If
            End If

            AddHandler coreData.StartPropertyChanged, AddressOf CoreStartPropertyChanged
            AddHandler coreData.FinishPropertyChanged, AddressOf CoreFinishPropertyChanged

            AddHandler RefControl.Enter, AddressOf ControlEnter
            AddHandler RefControl.Leave, AddressOf ControlLeave
            AddHandler RefControl.KeyDown, AddressOf ControlKeyDown
            AddHandler RefControl.KeyUp, AddressOf ControlKeyUp
            AddHandler RefControl.MouseUp, AddressOf ControlMouseUp
            MinimumSize = RefControl.MinimumSize
            MaximumSize = RefControl.MaximumSize


            ' Acts UpdateControlRect + UpdateControlFont
            UpdateControlScaleFactor()
        End Sub

        ''' <summary>
        ''' The wrapped control is disposed first, then the base class cleans up.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            RefControl.Dispose()
            MyBase.Dispose(disposing)
        End Sub


        ''' <summary>
        ''' The setter acts only on a real change, so repeated assignments don't re-run
        ''' UpdateControlVisible.
        ''' </summary>
        Protected Property ControlInitalized As Boolean
            Get
                Return _ControlInitialized
            End Get
            Private Set(ByVal value As Boolean)
                If value <> ControlInitalized Then
                    _ControlInitialized = value
                    UpdateControlVisible()
                End If
            End Set
        End Property


        ''' <summary>
        ''' On a real change the setter records the ConfigDataConnectRelation flag before switching
        ''' and refreshes visibility. While focused, leaving that mode moves keyboard focus into
        ''' RefControl, and entering it runs CheckLostFocusUndoAction.
        ''' </summary>
        Public Overrides Property Modus As SelectableControlBase.Modie
            Get
                Return MyBase.Modus
            End Get
            Set(ByVal value As SelectableControlBase.Modie)
                If (value <> MyBase.Modus) Then

                    ' Read before the base setter runs so the old and new state of the flag can be
                    ' compared afterwards.
                    Dim oldNotUserWriteable As Boolean = MyBase.Item(SelectableControlBase.Modie.ConfigDataConnectRelation)

                    MyBase.Modus = value
                    UpdateControlVisible()

                    If (Focused) Then
                        If (oldNotUserWriteable AndAlso Not MyBase.Item(SelectableControlBase.Modie.ConfigDataConnectRelation)) Then

                            RefControl.Focus()

                        ElseIf ((Not oldNotUserWriteable) AndAlso MyBase.Item(SelectableControlBase.Modie.ConfigDataConnectRelation)) Then

                            CheckLostFocusUndoAction()

                        End If
                    End If
                End If
            End Set
        End Property

        Public Overrides Property Owner As AppWorkspace.AppWorkspace.AppWorkspacePage
            Get
                Return MyBase.Owner
            End Get
            Set(ByVal value As AppWorkspace.AppWorkspace.AppWorkspacePage)
                MyBase.Owner = value
                If (Owner IsNot Nothing) Then
                    Modus = Context.Modus
                    UpdateControlVisible()
                    UpdateControlScaleFactor()
                End If
                ' Runs after the updates above, even when the owner is Nothing, so the control
                ' stays hidden until it is rendered or focused again.
                ControlInitalized = False
            End Set
        End Property

        ''' <summary>
        ''' Acts only when the base value really changes. Gaining focus pushes keyboard focus into
        ''' RefControl. Losing it while RefControl still holds keyboard focus selects the owner
        ''' page, which pulls that focus away.
        ''' </summary>
        Public Overrides Property Focused As Boolean
            Get
                Return MyBase.Focused
            End Get
            Set(ByVal value As Boolean)
                Dim oldValue As Boolean = Focused

                MyBase.Focused = value

                If Focused <> oldValue Then
                    If Focused Then

                        If Not RefControl.Focused Then
                            ' Marking the control initialized first lets UpdateControlVisible show
                            ' it before it is asked to take focus.
                            If (Not ControlInitalized) Then
                                ControlInitalized = True
                            End If
                            RefControl.Focus()
                        End If

                    ElseIf (RefControl.Focused AndAlso Not Focused) Then

                        If (Not Owner Is Nothing) Then
                            Owner.SelectPage(True)
                        End If

                    End If
                End If
            End Set
        End Property


        ''' <summary>
        ''' DirectCast throws if the base core data is not a CoreSelectableControl.
        ''' </summary>
        Public Overloads ReadOnly Property CoreData() As CoreSelectableControl
            Get
                Return DirectCast(MyBase.CoreData, CoreSelectableControl)
            End Get
        End Property

        Public ReadOnly Property RefControl() As Control
            Get
                Return _RefControl
            End Get
        End Property

        ''' <summary>
        ''' The value is mirrored to RefControl only when it differs, so the control's own change
        ''' handling runs only on a real change.
        ''' </summary>
        Public Overrides Property ForeColor As System.Drawing.Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                MyBase.ForeColor = value
                If (RefControl.ForeColor <> value) Then
                    RefControl.ForeColor = value
                End If
            End Set
        End Property

        Protected Overrides Property BackColor As System.Drawing.Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                MyBase.BackColor = value
                If (RefControl.BackColor <> value) Then
                    RefControl.BackColor = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The value is kept in the base class and handed to the overridable hook, which does
        ''' nothing here.
        ''' </summary>
        Public Overrides Property MinimumSize As SizeF
            Get
                Return MyBase.MinimumSize
            End Get
            Set(ByVal value As SizeF)
                MyBase.MinimumSize = value
                UpdateRefControlMinimumSize()
            End Set
        End Property

        Public Overrides Property MaximumSize As SizeF
            Get
                Return MyBase.MaximumSize
            End Get
            Set(ByVal value As SizeF)
                MyBase.MaximumSize = value
                UpdateRefControlMaximumSize()
            End Set
        End Property


        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                If (value <> RefControl.Text) Then
                    RefControl.Text = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Whitespace-only text counts as no content, e.g. "  " gives False.
        ''' </summary>
        Public Overrides ReadOnly Property HasDrawableContent As Boolean
            Get
                Return (Text.Trim() <> "")
            End Get
        End Property

        Protected Overridable Sub CoreStartPropertyChanged()
            rectPropertyChangedStart = Rect
        End Sub

        ''' <summary>
        ''' Only the bounds that changed are reapplied. For example, if only X moves from 10 to 20,
        ''' the flag is X alone, and SetBounds leaves Y, Width and Height as they are.
        ''' </summary>
        Protected Overridable Sub CoreFinishPropertyChanged()
            If (rectPropertyChangedStart <> Rect) Then
                Dim flag As BoundsSpecified = BoundsSpecified.None

                If (rectPropertyChangedStart.X <> Rect.X) Then flag = flag Or BoundsSpecified.X
                If (rectPropertyChangedStart.Y <> Rect.Y) Then flag = flag Or BoundsSpecified.Y

                If (rectPropertyChangedStart.Width <> Rect.Width) Then flag = flag Or BoundsSpecified.Width
                If (rectPropertyChangedStart.Height <> Rect.Height) Then flag = flag Or BoundsSpecified.Height

                UpdateControlRect(flag)
            End If
        End Sub

        ''' <summary>
        ''' Order: bounds first, then the scaled font, then the min/max hooks.
        ''' </summary>
        Protected Overridable Sub UpdateControlScaleFactor()
            UpdateControlRect(BoundsSpecified.All)
            UpdateControlFont()
            UpdateRefControlMinimumSize()
            UpdateRefControlMaximumSize()
        End Sub

        ''' <summary>
        ''' The top-left of ScaledRect is converted from canvas client coordinates to control
        ''' coordinates; without an owner it falls back to (0,0). CInt rounds to nearest with ties
        ''' to even, so 10.5 becomes 10 and 11.5 becomes 12. SetBounds applies only the parts named
        ''' in specified.
        ''' </summary>
        Protected Overridable Sub UpdateControlRect(ByVal specified As BoundsSpecified)
            Dim pt As Point = Point.Empty

            If (Owner IsNot Nothing) Then
                pt = Owner.CanvasClientPointToControlPoint(New Point(CInt(ScaledRect.X), CInt(ScaledRect.Y)))
            End If

            RefControl.SetBounds(pt.X, pt.Y, CInt(ScaledRect.Width), CInt(ScaledRect.Height), specified)
        End Sub

        ''' <summary>
        ''' Empty hook; subclasses can map MinimumSize onto RefControl here.
        ''' </summary>
        Protected Overridable Sub UpdateRefControlMinimumSize()

        End Sub

        ''' <summary>
        ''' Empty hook; subclasses can map MaximumSize onto RefControl here.
        ''' </summary>
        Protected Overridable Sub UpdateRefControlMaximumSize()

        End Sub

        ''' <summary>
        ''' Does nothing until the object belongs to a workspace. If the control is about to be
        ''' hidden while it holds keyboard focus, focus moves to the workspace first.
        ''' </summary>
        Protected Sub UpdateControlVisible()
            If (OwnerWorkspace IsNot Nothing) Then
                Dim cp As Boolean = ControlIsVisible()

                If (Not cp) AndAlso (RefControl.Focused) Then
                    Owner.AppWorkspace.Focus()
                End If

                RefControl.Visible = cp
            End If
        End Sub

        ''' <summary>
        ''' Visible only when not in Edit, not in ConfigDataConnectRelation mode, and already
        ''' initialized.
        ''' </summary>
        Protected Overridable Function ControlIsVisible() As Boolean
            Return (Not Edit AndAlso Not Me(Modie.ConfigDataConnectRelation) AndAlso ControlInitalized)
        End Function

        ''' <summary>
        ''' Unsubscribes from the old workspace and removes the control from it. It then subscribes
        ''' to the new workspace, adds the control, positions it and resets the initialized flag,
        ''' which keeps the control hidden.
        ''' </summary>
        Protected Overrides Sub Object_AppWorkspaceChanged(sender As Object, e As AppWorkspace.AppWorkspace.AppWorkspacePage.AppWorkspaceChangedEventArgs)
            If (Not e.OldAppWorkspace Is Nothing) Then
                RemoveHandler e.OldAppWorkspace.SelectedObjectsChanged, AddressOf AppWorkspace_SelectedObjectsChanged
                e.OldAppWorkspace.Controls.Remove(RefControl)
            End If
            If (Not e.NewAppWorkspace Is Nothing) Then
                AddHandler e.NewAppWorkspace.SelectedObjectsChanged, AddressOf AppWorkspace_SelectedObjectsChanged

                ' CreateControl creates no handle while Visible is False, so the control is
                ' briefly made visible to force its creation and then hidden again.
                If Not RefControl.Created Then
                    RefControl.Visible = True
                    RefControl.CreateControl()
                    RefControl.Visible = False
                End If

                e.NewAppWorkspace.Controls.Add(RefControl)
                UpdateControlRect(BoundsSpecified.All)
                ControlInitalized = False
            End If

            MyBase.Object_AppWorkspaceChanged(sender, e)
        End Sub

        ''' <summary>
        ''' Scrolling the canvas only moves the control, so only its location is reapplied.
        ''' </summary>
        Protected Overrides Sub Object_CanvasPositionChanged(sender As Object, e As System.EventArgs)
            UpdateControlRect(BoundsSpecified.Location)
            MyBase.Object_CanvasPositionChanged(sender, e)
        End Sub

        Protected Overrides Sub Object_ScaleFactorChanged(sender As Object, e As System.EventArgs)
            UpdateControlScaleFactor()
            MyBase.Object_ScaleFactorChanged(sender, e)
        End Sub

        ''' <summary>
        ''' Both the workspace's selection event and the other-object-focused message end up here.
        ''' </summary>
        Protected Overridable Sub Object_SelectedFocusedObjectsChaged()
            URItemText.CutAutoSyncValue()
        End Sub

        ''' <summary>
        ''' The base handler runs first, then the focus message is checked.
        ''' </summary>
        Protected Overrides Sub Object_Message(sender As Object, e As AppWorkspace.AppWorkspace.ObjMessageArgs)
            MyBase.Object_Message(sender, e)
            If (e.MsgKey = ObjectMessageOtherObjFocused) Then
                Object_SelectedFocusedObjectsChaged()
            End If
        End Sub

        Private Sub AppWorkspace_SelectedObjectsChanged(sender As Object, e As System.EventArgs)
            Object_SelectedFocusedObjectsChaged()
        End Sub

        ''' <summary>
        ''' A new font is built from Font with its size multiplied by ScaleFactor, e.g. 10 pt at
        ''' factor 1.5 gives 15 pt. The old font is disposed only after RefControl has switched to
        ''' the new one.
        ''' </summary>
        Protected Overridable Sub UpdateControlFont()
            Dim oldScaledFont As Font = _ScaledFont
            _ScaledFont = New System.Drawing.Font(Font.FontFamily, _
                Font.Size * ScaleFactor, _
                Font.Style, Font.Unit, Font.GdiCharSet, Font.GdiVerticalFont)
            RefControl.Font = _ScaledFont
            If oldScaledFont IsNot Nothing Then
                oldScaledFont.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Any change of the unscaled font is re-scaled onto the control.
        ''' </summary>
        Protected Overrides Sub HandleFontChanged(ByVal oldFont As Font, ByVal newFont As Font)
            MyBase.HandleFontChanged(oldFont, newFont)
            UpdateControlFont()
        End Sub

        ''' <summary>
        ''' The first render marks the control initialized, which lets UpdateControlVisible show it;
        ''' NotOverridable keeps subclasses from skipping this step.
        ''' </summary>
        Public NotOverridable Overrides Sub RenderObject(e As AppWorkspace.AppWorkspace.RenderEventArgs)
            If (Not ControlInitalized) Then
                ControlInitalized = True
            End If
            MyBase.RenderObject(e)
        End Sub

        ''' <summary>
        ''' A full redraw happens only in the modes where the control is hidden; otherwise only the
        ''' thumbnail is invalidated.
        ''' </summary>
        Protected Overrides Sub RedrawIfNecessary(Optional ByVal redrawThumbnail As Boolean = True)
            If (Edit OrElse Me(Modie.ConfigDataConnectRelation)) Then
                MyBase.RedrawIfNecessary(redrawThumbnail)
            Else
                MyBase.InvalidateThumbnail()
            End If
        End Sub

        ''' <summary>
        ''' When the base finds no action at the lowest priority, the object is not in Edit, and the
        ''' pointer is inside the outline, a no-op action with the current cursor at Middle priority
        ''' is returned. This keeps the workspace from overriding the control's cursor. On an
        ''' exception the base action is returned.
        ''' </summary>
        Public Overrides Function GetAction(ByVal e As AppWorkspace.AppWorkspace.ObjMouseEventArgs) As AppWorkspace.AppWorkspace.SelObjAction
            Dim action As AppWorkspace.AppWorkspace.SelObjAction = MyBase.GetAction(e)

            If (action.RotatedAction = AppWorkspace.AppWorkspace.Action.None) And _
               (action.Priority = AppWorkspace.AppWorkspace.CursorPriority.Lowest) And _
               (Not Edit) And _
               (WrappedRotatedOutlineRect.Contains(e.RotatedLocation)) Then
                Try
                    ' Pointer position relative to the object's Location, in the control's own
                    ' coordinates.
                    Dim loc As Point = e.Location(Me).Subtract(Location).ToPoint()

                    Dim child As Control = RefControl.GetChildAtPoint(loc)

                    ' Only change cursor if necessary
                    ' otherwise the cursor will only change very slowly
                    ' (or doesn't change at all) in the Winforms-Controls

                    Dim currentCursor As Cursor = Cursor.Current

                    Return New AppWorkspace.AppWorkspace.SelObjAction(Me, AppWorkspace.AppWorkspace.Action.None, currentCursor, _
                                 AppWorkspace.AppWorkspace.CursorPriority.Middle, True, True)
                Catch ex As Exception

                End Try
            End If

            Return action
        End Function

        ''' <summary>
        ''' True only while ControlEnter is running; ControlLeave reads it to ignore the Leave
        ''' raised during that time.
        ''' </summary>
        Private enteringControl As Boolean

        Private Sub ControlEnter(sender As Object, e As System.EventArgs)
            ' No focus is taken while FlagChangeZoomFlag is set. Setting Focused gives the
            ' workspace the focus first (then the control again); the Leave raised on the way must
            ' not drop the focus being set here.
            enteringControl = True
            Try
                Focused = Not FlagChangeZoomFlag
            Finally
                enteringControl = False
            End Try
        End Sub

        ''' <summary>
        ''' On leave, focus is kept only in ConfigDataConnectRelation mode; otherwise Focused
        ''' becomes False.
        ''' </summary>
        Private Sub ControlLeave(sender As Object, e As System.EventArgs)
            If enteringControl Then Return
            Focused = Focused AndAlso Me(Modie.ConfigDataConnectRelation)
        End Sub

        ''' <summary>
        ''' Key presses inside the control are offered to CheckNavigateByKey.
        ''' </summary>
        Private Sub ControlKeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            CheckNavigateByKey(e)
        End Sub

        ''' <summary>
        ''' Releasing a key closes any undo container still open; mouse release is handled the same
        ''' way below.
        ''' </summary>
        Private Sub ControlKeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
            If (UndoContainerIsOpen) Then
                CloseUndoContainer()
            End If
        End Sub

        Private Sub ControlMouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            If (UndoContainerIsOpen) Then
                CloseUndoContainer()
            End If
        End Sub
    End Class
End Namespace
