' Abstract base for objects placed on a workspace page. It keeps the object's geometry in a cached
' CoreBase instance and turns mouse, keyboard, rubber-band and context-menu input into proposed
' geometry. Each proposal is corrected by angle snapping and canvas demarcation, then written back
' through CoreBase.UpdateValues, whose start and finish events redraw the old and new area. A
' subclass must call InitializeComponents with a non-null CoreBase; that call wires geometry
' events to redraw, auto-expand and BoundsChanged. Dragging several selected objects is
' coordinated through a page-wide hashtable in which each object records its correction and from
' which all of them apply the largest one.
Imports System.Collections.Specialized
Imports Action = AppWorkspace.AppWorkspace.Action

Namespace Objects
Public MustInherit Class SelectableObject
    Implements ISelectableObject

#Region "   Konstruktor"

    ''' <summary>
    ''' The parameterless form leaves ImpulsRedraw False, so the object requests its own redraws.
    ''' </summary>
    Protected Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' ImpulsRedraw is fixed for the object's lifetime; True suits objects repainted on every
    ''' render anyway, because Redraw and InvalidateThumbnail then do nothing.
    ''' </summary>
    Protected Sub New(ByVal ImpulsRedraw As Boolean)
        _ImpulsRedraw = ImpulsRedraw
    End Sub

    Protected Overridable Sub InitializeComponents(ByVal Owner As AppWorkspacePage, ByVal CoreData As CoreBase, ByVal DrawLevel As DrawPriority)
        If CoreData Is Nothing Then Throw New ArgumentException("CoreData darf nicht Nothing sein")
        _DrawLevel = DrawLevel
        Me.Owner = Owner
        _CoreData = CoreData
        AddHandler CoreData.StartPropertyChanged, Sub() Redraw(True)
        AddHandler CoreData.FinishPropertyChanged, Sub() Redraw(True)
        AddHandler CoreData.AngleChanged, AddressOf CheckForAutoExpand
        AddHandler CoreData.LocationChanged, AddressOf CheckForAutoExpand
        AddHandler CoreData.SizeChanged, AddressOf CheckForAutoExpand
        AddHandler CoreData.LocationChanged, AddressOf OnBoundsChanged
        AddHandler CoreData.SizeChanged, AddressOf OnBoundsChanged
    End Sub

#End Region

#Region "   Properties"

    ''' <summary>
    ''' Assigning a page moves the object between the two pages' Objects lists under
    ''' AppWorkspaceChangeLock; assigning Nothing detaches it. Reassigning the current page does
    ''' nothing because of the reference check.
    ''' </summary>
    Public Overridable Property Owner As AppWorkspacePage Implements ISelectableObject.Owner
        Get
            Return _Owner
        End Get
        Set(ByVal value As AppWorkspacePage)
            If Owner IsNot value Then
                Dim OrigOwner As AppWorkspacePage = Owner
                Dim OrigAppWorkspace As AppWorkspace = Nothing
                Dim NewAppWorkspace As AppWorkspace = Nothing
                Dim RemovedFromOrig As Boolean = False
                Dim AddedToNew As Boolean = False

                'Lock auf das Owner Objekt, um Redraw zu verhindern
                SyncLock AppWorkspaceChangeLock
                    ' RemovedFromOrig and AddedToNew record how far the move got, so the Catch
                    ' block undoes only the list changes that actually happened.
                    Try
                        If OrigOwner IsNot Nothing Then
                            OrigOwner.Objects.Remove(Me)
                            RemovedFromOrig = True
                            OrigAppWorkspace = OrigOwner.AppWorkspace
                        End If
                        ' _Owner is set before the new page's Add runs, so anything that Add
                        ' triggers already sees the new owner.
                        _Owner = value
                        If value IsNot Nothing Then
                            value.Objects.Add(Me)
                            AddedToNew = True
                            NewAppWorkspace = value.AppWorkspace
                        End If
                        ' Moving between two pages of the same workspace skips the change
                        ' handling, so shared-memory setup and position correction run only when
                        ' the object enters a different workspace or leaves one.
                        If OrigAppWorkspace IsNot NewAppWorkspace Then
                            Object_AppWorkspaceChanged(Me, New AppWorkspacePage.AppWorkspaceChangedEventArgs(OrigAppWorkspace, NewAppWorkspace))
                        End If
                    Catch ex As Exception
                        ' On any failure, including one inside the workspace-change handling,
                        ' _Owner and the page lists revert to the previous page and an
                        ' ArgumentException is thrown.
                        _Owner = OrigOwner
                        If AddedToNew Then value.Objects.Remove(Me)
                        If RemovedFromOrig Then OrigOwner.Objects.Add(Me)
                        Throw New ArgumentException("Registrierung beim neuen Owner fehlgeschlagen", ex)
                    End Try
                End SyncLock
            End If
        End Set
    End Property

    ''' <summary>
    ''' SharedMemoryBoard takes the same lock, so reading the board cannot interleave with an owner
    ''' change on another thread.
    ''' </summary>
    Protected AppWorkspaceChangeLock As New Object
    Private _Owner As AppWorkspacePage

    ''' <summary>
    ''' Übernimmt die Daten des CoreData Objekts, dass im internen Cache gehalten wird
    ''' </summary>
    Private WithEvents _CoreData As CoreBase
    ''' <summary>
    ''' This instance receives every committed geometry change through UpdateValues; proposals are
    ''' always built on clones of it.
    ''' </summary>
    Protected ReadOnly Property CoreData() As CoreBase
        Get
            Return _CoreData
        End Get
    End Property

    ''' <summary>
    ''' With these defaults GrabSize is -1 + 7 = 6, so corner grab boxes overlap the reference
    ''' rectangle by one pixel (see GetGrabBoxRec).
    ''' </summary>
    Protected GrabPadding As Integer = -1
    Protected GrabRecSize As Integer = 7
    Protected MoveOnlyGrabRectPadding As Integer = 0
    Protected MoveOnlyGrabRectSize As Integer = 5
    Protected RotateGrabRectSize As Integer = 7
    Protected RotateGrabPaddingTop As Integer = 20

    Protected ReadOnly Property GrabSize As Integer
        Get
            Return GrabPadding + GrabRecSize
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Ursprünglichen Winkel des Objekts zurück oder setzt es
    ''' </summary>
    Public Property Angle() As Single Implements ISelectableObject.Angle
        Get
            ' Angle and RotatePoint pass straight through to CoreData, so setting them raises
            ' CoreData's change events and with them redraw, auto-expand and bounds handling.
            Return CoreData.Angle
        End Get
        Set(ByVal value As Single)
            CoreData.Angle = value
        End Set
    End Property

    Public Property RotatePoint() As PointF Implements ISelectableObject.RotatePoint
        Get
            Return CoreData.RotatePoint
        End Get
        Set(ByVal value As PointF)
            CoreData.RotatePoint = value
        End Set
    End Property

    Public Property DrawLevel As DrawPriority Implements ISelectableObject.DrawLevel
        Get
            Return _DrawLevel
        End Get
        Set(ByVal value As DrawPriority)
            If Owner IsNot Nothing Then Throw New Exception("DrawLevel kann nur dann festgelegt werden, wenn der Owner nochting ist!")
            _DrawLevel = value
        End Set
    End Property
    Private _DrawLevel As DrawPriority

    Private ReadOnly _ImpulsRedraw As Boolean
    ''' <summary>
    ''' Löst keine Redraw Events aus
    ''' </summary>
    ''' <remarks>Für Objekte, die bei jedem render Vorgang sowieso render werden (z.B. Trenner oder Rubberband)</remarks>
    Public ReadOnly Property ImpulsRedraw As Boolean Implements ISelectableObject.ImpulsRedraw
        Get
            Return _ImpulsRedraw
        End Get
    End Property

    ''' <summary>
    ''' Speichert die Punkte, an die eingerastet werden soll. Im Standard 0°, 90°, 180°,....
    ''' </summary>
    Private ReadOnly _SnapingAngles As New List(Of Single)
    ''' <summary>
    ''' Gibt eine Liste zurück, die die Werte enthält, an die eingerastet werden soll. 0°, 90°, 180° soll der Inhalt aus Sinnvollen Gründen sein.
    ''' </summary>
    Protected ReadOnly Property SnapingAngles() As List(Of Single)
        Get
            Return _SnapingAngles
        End Get
    End Property

    ''' <summary>
    ''' When False, DrawRect uses the smaller padding and GetNewCoreBase leaves the angle unchanged
    ''' for rotate drags.
    ''' </summary>
    Public Overridable Property AllowRotation As Boolean = True

    ''' <summary>
    ''' Gibt den Winkel als Wert zwischen 0 und 360 zurück.
    ''' </summary>
    Protected ReadOnly Property Angle360() As Single
        Get
            ' VB's Mod keeps the sign of the dividend, so a negative angle is shifted up by 360:
            ' -30 Mod 360 is -30, which becomes 330; 725 gives 5.
            Dim tmpAngle As Single = Angle Mod 360
            If tmpAngle < 0 Then tmpAngle = 360 + tmpAngle
            Return tmpAngle
        End Get
    End Property

    ''' <summary>
    ''' Without an owner the scale defaults to 1, meaning no zoom.
    ''' </summary>
    Protected ReadOnly Property ScaleFactor As Single
        Get
            If Owner Is Nothing Then
                Return 1
            Else
                Return Owner.ScaleFactor
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the page's hashtable, which all objects on the same page see, or Nothing while there
    ''' is no owner; InitializeSharedMemoryBoard and CooperatedDiffInfo therefore need an owner.
    ''' </summary>
    Protected ReadOnly Property SharedMemoryBoard As Hashtable
        Get
            SyncLock AppWorkspaceChangeLock
                If Owner IsNot Nothing Then
                    Return Owner.SharedMemoryBoard
                Else
                    Return Nothing
                End If
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Eckpunkt des Objekts unter berücksichtigung der Objektrotation zurück (ohne Zoom)
    ''' </summary>
    Protected ReadOnly Property RotatedObjPath() As Drawing2D.GraphicsPath
        Get
            Return CoreData.RotatedObjPath
        End Get
    End Property

    Public ReadOnly Property RotatedOutlineObjPath() As Drawing2D.GraphicsPath
        Get
            Return CoreData.RotatedOutlineObjPath
        End Get
    End Property

    ''' <summary>
    ''' Gibt die Rechteck zurück, die neu gezeichnet werden müssen, wenn sich das Objekt verändert hat
    ''' </summary>
    Public Overridable ReadOnly Property DrawRect() As RedrawRect Implements ISelectableObject.DrawRect
        Get
            ' The padding must cover everything drawn outside the outline. With default sizes and
            ' rotation allowed, Max(6, 20 + 7) = 27 includes the rotate handle above the object,
            ' and adding 2 gives 29 pixels per side; without rotation it is 6 + 2 = 8.
            Dim tmpGrabSize As Integer = If(Me.AllowRotation, Math.Max(GrabSize, RotateGrabPaddingTop + RotateGrabRectSize), GrabSize)
            Dim tmpPadding As New Padding(tmpGrabSize + 2)
            Dim tmpResult As New RedrawRect(WrappedRotatedOutlineRect, tmpPadding)
            Return tmpResult
        End Get
    End Property

    ''' <summary>
    ''' Overridable so a subclass can widen the area used by DrawRect and MouseOverObj.
    ''' </summary>
    Protected Overridable ReadOnly Property WrappedRotatedOutlineRect As RectangleF
        Get
            Return CoreData.WrappedRotatedOutlineRect
        End Get
    End Property

    ''' <summary>
    ''' Selection is not stored here but derived from membership in the owner's SelectedObjects, so
    ''' it reads False without an owner or workspace.
    ''' </summary>
    Public Overridable Property Selected() As Boolean Implements ISelectableObject.Selected
        Get
            Return Owner IsNot Nothing AndAlso Owner.AppWorkspace IsNot Nothing AndAlso Owner.SelectedObjects.Contains(Me)
        End Get
        Set(ByVal value As Boolean)
            ' Selecting first deselects the page itself; when the workspace forbids object
            ' selection, even assigning True removes the object from the selection.
            If value AndAlso Owner.AppWorkspace.ObjectsCanSelect Then
                Owner.SelectPage(False)
                Owner.SelectedObjects.Add(Me)
            Else
                Owner.SelectedObjects.Remove(Me)
            End If
        End Set
    End Property

#End Region

#Region "   Events"

    ''' <summary>
    ''' Wird ausgelöst, wenn sich der Workspace des Objekts ändert
    ''' </summary>
    ''' <param name="sender">Das das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_AppWorkspaceChanged(ByVal sender As Object, ByVal e As AppWorkspacePage.AppWorkspaceChangedEventArgs) Implements ISelectableObject.Object_AppWorkspaceChanged
        ' Only entry into a workspace is handled. The shared diff table is created, the
        ' scale-change hook runs so subclasses can adapt to the zoom, and the position is pulled
        ' into the canvas when the page uses demarcation.
        If e.NewAppWorkspace IsNot Nothing Then
            InitializeSharedMemoryBoard()
            Object_ScaleFactorChanged(sender, New EventArgs)
            CorrectPositionIfInvalidCollision()
        End If
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn sich Die Position des Workspace Canvas innerhalb des Steuerelements ändert, oder sein Zustand zwischen gültig und ungültig wechselt
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_CanvasPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ISelectableObject.Object_CanvasPositionChanged

    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn die Maus innerhalb eines Drag&Drop Vorgangs über dem Objekt befindet
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_DragOver(ByVal sender As Object, ByVal e As ObjDragEventArgs) Implements ISelectableObject.Object_DragOver
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn eine Drag&Drop Aktion ihr Ende erreicht
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    ''' <remarks>Wird nur dann aufgerufen, wenn DoDragDrop von diesem nicht abgebrochen wurde</remarks>
    Protected Overridable Sub Object_DragDrop(ByVal sender As Object, ByVal e As ObjDragEventArgs) Implements ISelectableObject.Object_DragDrop
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn eine Taste gedrückt wird
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements ISelectableObject.Object_KeyDown
        ' Tab navigation runs first and marks the event handled, so a Tab press never moves the
        ' object.
        CheckNavigateByKey(e)

        If Selected AndAlso Not e.Handled Then
            ' The stopwatch runs from the first KeyDown until Object_KeyUp resets it; repeated
            ' KeyDown events of a held key leave it running.
            If Not FirstKeyDown.IsRunning Then FirstKeyDown.Start()
            Dim AccelerationFactor As Single
            ' Within the first second each key event moves by 1 unit, later by 5, so holding an
            ' arrow key accelerates the movement.
            If FirstKeyDown.ElapsedMilliseconds < 1000 Then
                AccelerationFactor = 1
            Else
                AccelerationFactor = 5
            End If

            Dim tmpActionCore As ActionCore = Object_KeyDownInternal(sender, e, AccelerationFactor)
            ' Key moves pass through the same snapping and demarcation correction as mouse moves,
            ' with ActionRaisedByKey True, before being committed.
            If tmpActionCore IsNot Nothing Then CoreData.UpdateValues(GetCorrectedOutOfArreaGeometry(tmpActionCore.CoreData, tmpActionCore.Action, True))
        End If

        CheckForContextmenuShortcut(e)
    End Sub

    ''' <summary>
    ''' Measures how long a key has been held; see Object_KeyDown.
    ''' </summary>
    Private FirstKeyDown As New Stopwatch

    ''' <summary>
    ''' Berechnet die neue Geometrie des Objekts bei einem Tastendruck
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Function Object_KeyDownInternal(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal Faktor As Single) As ActionCore
        ' Only plain arrow keys are handled here. Shift plus arrow and all other keys return
        ' Nothing, so an override can add its own behavior.
        If e.Handled Then Return Nothing
        ' Keys.Left, Up, Right and Down are consecutive values in the Keys enumeration, so this
        ' range covers exactly the four arrow keys.
        If e.KeyCode >= Keys.Left AndAlso e.KeyCode <= Keys.Down Then 'Richtungstasten
            If Not e.Shift Then 'Objekt verschieben
                ' The move is computed on a clone, so CoreData stays unchanged until
                ' Object_KeyDown commits the corrected result. Screen Y grows downward, so Up
                ' decreases RotatePointY.
                Dim tmpCoreData As CoreBase = DirectCast(CoreData.Clone, CoreBase)
                Select Case e.KeyCode
                    Case Keys.Up
                        tmpCoreData.RotatePointY -= Faktor
                    Case Keys.Right
                        tmpCoreData.RotatePointX += Faktor
                    Case Keys.Down
                        tmpCoreData.RotatePointY += Faktor
                    Case Keys.Left
                        tmpCoreData.RotatePointX -= Faktor
                End Select
                Return New ActionCore(Action.MoveAll, tmpCoreData)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Überwacht Eingaben einer Tastatur und ermöglicht dadurch das Wechseln von einem zum Aktive Objekt
    ''' </summary>
    Protected Overridable Sub CheckNavigateByKey(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Only a selected object reacts to Tab. Modifiers must equal Shift exactly to go
        ' backwards; any other combination navigates forward.
        Select Case e.KeyCode
            Case Keys.Tab
                If Selected Then
                    If e.Modifiers = Keys.Shift Then
                        NavigateObjBeforeMe()
                    Else
                        NavigateObjAfterMe()
                    End If
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn eine Taste losgelassen wird
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements ISelectableObject.Object_KeyUp
        ' Releasing any key ends the acceleration period.
        FirstKeyDown.Reset()
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn dem Objekt eine Nachricht zugeteilt wird. Sender in diesem Fall das Objekt/ Owner, welches der File ausgelöst hat.
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_Message(ByVal sender As Object, ByVal e As ObjMessageArgs) Implements ISelectableObject.Object_Message
        ' Messages are string-keyed broadcasts from other objects; unknown keys are ignored here
        ' so overrides can handle them.
        Select Case e.MsgKey
            Case ObjectMessage_HandleDelete
                HandleDeleteFlagMessage()
            Case ObjectMessage_InitializeMouseMove
                InitializeMouseMove(DirectCast(e.Message, CooperatedObjMouseEventArgs))
        End Select
    End Sub

    ''' <summary>
    ''' Mouse position and geometry captured at MouseDown. GetNewCoreBase measures every drag from
    ''' these, so the result depends only on the distance from the press point, not on intermediate
    ''' moves.
    ''' </summary>
    Protected MouseDownMouseLoc As ObjMouseEventArgs
    Protected MouseDownCoreData As CoreBase
    ''' <summary>
    ''' Wird ausgelöst, wenn die Maus sich über dem Steuerelement befindet und die Maustaste gedrückt wird
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_MouseDown(ByVal sender As Object, ByVal e As CooperatedObjMouseEventArgs) Implements ISelectableObject.Object_MouseDown
        ' Without Ctrl held alone, a selected object stays selected only if the hit result reports
        ' the mouse over an object that was selected at the request. An unselected object becomes
        ' selected only if it is the event's commander and under the mouse.
        If Control.ModifierKeys <> Keys.Control Then
            If Selected Then
                Selected = e.ObjAction IsNot Nothing AndAlso e.ObjAction.MouseOverObj AndAlso e.ObjAction.SelectedAtRequest
            Else
                Selected = e.CommanderObj Is Me AndAlso MouseOverObj(e)
            End If
        Else
            ' With Ctrl, the commanding object under the mouse toggles its selection while other
            ' objects keep theirs.
            If e.CommanderObj Is Me AndAlso MouseOverObj(e) Then
                Selected = Not Selected
            End If
        End If
        MouseDownMouseLoc = e
        ' Stored even when the object did not become selected; InitializeMouseMove and
        ' Object_MouseMove act only on selected objects.
        MouseDownCoreData = DirectCast(CoreData.Clone(), CoreBase)
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn die Maus sich über dem Steuerelement befindet
    ''' </summary>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_MouseEnter(ByVal e As ObjMouseEventArgs)
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn die Maus dieses Steuerelement verlässt
    ''' </summary>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_MouseLeave(ByVal e As ObjMouseEventArgs)
    End Sub

    ''' <summary>
    ''' Last known hover state, compared on each move so that MouseEnter and MouseLeave fire once
    ''' per transition.
    ''' </summary>
    Protected LastRecordMouseOverObj As Boolean = False

    ''' <summary>
    ''' Wird ausgelöst, wenn die Maus bewegt wird
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Private Sub ISelectableObject_Object_MouseMove(ByVal sender As Object, ByVal e As CooperatedObjMouseEventArgs) Implements ISelectableObject.Object_MouseMove
        Try
            ' When the hover state has flipped, toggling the stored value and then branching
            ' raises enter on the move that reaches the object and leave on the move that exits
            ' it.
            If LastRecordMouseOverObj <> MouseOverObj(e) Then
                LastRecordMouseOverObj = Not LastRecordMouseOverObj
                If LastRecordMouseOverObj Then
                    Object_MouseEnter(e)
                Else
                    Object_MouseLeave(e)
                End If
            End If

            ' The first object to see an unhandled move starts a cooperative round. It clears the
            ' shared diff table and broadcasts InitializeMouseMove to its page so each object
            ' computes and records its correction. Marking the event handled makes later objects
            ' skip this step and go straight to Object_MouseMove.
            If Not e.Handled Then
                CooperatedDiffInfo.Clear()
                Owner.RaiseObjectMessage(Me, New ObjMessageArgs(Me, ObjectMessage_InitializeMouseMove, e), True)
                e.Handled = True
            End If

            ' Runs for every object after the broadcast, so TmpCoreData and the shared diff table
            ' are already filled when it reads them.
            Object_MouseMove(sender, e)
        Catch ex As Exception
            ' Rethrows with zoom, location and action in the message; the original exception is
            ' kept as the inner exception.
            Throw New InvalidOperationException(String.Format("Fehler bei MouseMove. ScaleFactor: {0}, RotatedScaledLocation: {1}, Action:{2}", ScaleFactor, e.RotatedScaledLocation, e.ObjAction.RotatedAction.ToString), ex)
        End Try
    End Sub

    Protected Overridable Sub InitializeMouseMove(ByVal e As CooperatedObjMouseEventArgs)
        ' Each selected object under a left-button drag with an action computes its proposal and
        ' the corrected version. It records their difference in the shared table without
        ' committing anything yet.
        If Selected AndAlso e.Button = Windows.Forms.MouseButtons.Left AndAlso e.ObjAction IsNot Nothing AndAlso e.ObjAction.RotatedAction <> 0 Then
            TmpCoreData = GetNewCoreBase(e)
            Dim CorrectedCoreData As CoreBase = GetCorrectedOutOfArreaGeometry(TmpCoreData, e.ObjAction.RotatedAction)
            SetCooperatedDiffInfo(TmpCoreData, CorrectedCoreData)
        End If
    End Sub

    ''' <summary>
    ''' Filled by InitializeMouseMove during the same mouse move and cleared at the end of
    ''' Object_MouseMove.
    ''' </summary>
    Protected TmpCoreData As CoreBase 'Wird nur bei MouseMoveInitialState gesetzt
    Protected Overridable Sub Object_MouseMove(ByVal sender As Object, ByVal e As CooperatedObjMouseEventArgs)
        If Selected AndAlso e.Button = Windows.Forms.MouseButtons.Left AndAlso e.ObjAction IsNot Nothing AndAlso e.ObjAction.RotatedAction <> 0 Then
            ' The proposal here is uncorrected. For a move the shared largest correction is added,
            ' so every selected object shifts by the same amount and the group keeps its
            ' arrangement even if only one object hit the canvas edge.
            Dim newCoreData As CoreBase = TmpCoreData
            Select Case e.ObjAction.RotatedAction
                Case Action.MoveAll
                    Dim RotatePointDiff As PointF = DirectCast(CooperatedDiffInfo(DiffInfoKey_RotatePoint), PointF)
                    newCoreData.RotatePointX += RotatePointDiff.X
                    newCoreData.RotatePointY += RotatePointDiff.Y
                ' Rotation is corrected per object instead, since each object snaps its own angle.
                Case Action.Rotate
                    newCoreData = GetCorrectedOutOfArreaGeometry(newCoreData, e.ObjAction.RotatedAction)
            End Select
            ' Committing through UpdateValues raises one start/finish pair, and with it one redraw
            ' of the old and the new area.
            CoreData.UpdateValues(newCoreData)
        End If
        ' Cleared even when no action ran, so a proposal is never reused on a later move.
        TmpCoreData = Nothing
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn die Maus sich über dem Steuerelement befindet und die Maustaste losgelassen wird
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_MouseUp(ByVal sender As Object, ByVal e As CooperatedObjMouseEventArgs) Implements ISelectableObject.Object_MouseUp

    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn die Maustaste doppelgeklickt wird
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_DoubleClick(ByVal sender As Object, ByVal e As ObjMouseEventArgs) Implements ISelectableObject.Object_DoubleClick
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn das Mausrad betätigt wird
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_MouseWheel(ByVal sender As Object, ByVal e As ObjMouseEventArgs) Implements ISelectableObject.Object_MouseWheel

    End Sub

    ''' <summary>
    ''' Wird ausgelöst wenn die Maustaste auf dem WorkspaceControl gedrückt ist und die Maus bewegt wird
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Event Argumente</param>
    Protected Overridable Sub Object_RubberBand(ByVal sender As Object, ByVal e As RubberBandEventArgs) Implements ISelectableObject.Object_RubberBand
        ' The rubber band's coverage test decides selection outright, so objects outside the band
        ' become unselected.
        Selected = CBool(e.RubberBandCoverObj(Me, RotatedOutlineObjPath, e.RubberBandModus))
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn sich der Wert von scaleFactor durch zoom ändert
    ''' </summary>
    ''' <param name="sender">Das Event auslösende Objekt</param>
    ''' <param name="e">Das Event auslösende Objekt</param>
    Protected Overridable Sub Object_ScaleFactorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements ISelectableObject.Object_ScaleFactorChanged
    End Sub

    ''' <summary>
    ''' Raised from CoreData's location and size events, not from angle changes.
    ''' </summary>
    Public Event BoundsChanged As EventHandler
    Protected Sub OnBoundsChanged()
        RaiseEvent BoundsChanged(Me, New EventArgs)
    End Sub

    Public Event TabIndexChanged As EventHandler
    Protected Sub OnTabIndexChanged()
        RaiseEvent TabIndexChanged(Me, New EventArgs)
    End Sub

#End Region

#Region "    Context Menu"

    Protected Const MenuDataGroup_ObjectGeneral As String = "ObjectGeneral"
    Protected Const MenuDataGroup_ObjectSpecific As String = "ObjectSpecific"

    ''' <summary>
    ''' A new menu item is created on each access, showing Delete as its shortcut key.
    ''' </summary>
    Protected ReadOnly Property ContextMenuItem_Delete() As ToolStripMenuItem
        Get
            Dim tmpItem As New ToolStripMenuItem("Löschen", My.Resources.DeleteHS, Nothing, Keys.Delete)
            Return tmpItem
        End Get
    End Property

    ''' <summary>
    ''' Only a selected object contributes, and only for the right button. Several selected objects
    ''' confirm the same Delete item under one group key, and its Click and MouseUp handlers drive
    ''' the delete flag logic below.
    ''' </summary>
    Protected Overridable Sub GenerateContextMenu(ByVal sender As Object, ByVal e As CooperatedContextMenuEventArgs) Implements ISelectableObject.Object_ContexMenu
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Selected Then
            e.ContextMenuData.ConfirmItems( _
                 MenuDataGroup_ObjectGeneral, _
                 New MenuData.MenuDataItem() _
                 {New MenuData.MenuDataItem("Delete", ContextMenuItem_Delete, _
                     Sub(obj As ToolStripItem)
                         AddHandler obj.Click, AddressOf HandleDelete
                         AddHandler obj.MouseUp, AddressOf ResetHandleDeleteFlag
                     End Sub)} _
            )
            e.ContextMenuData.MenuGroups(MenuDataGroup_ObjectGeneral).ShowSeperator = False
        End If
    End Sub

    ''' <summary>
    ''' The flag is reset after every key down, so a Delete press handled by one object does not
    ''' block the next one.
    ''' </summary>
    Protected Overridable Sub CheckForContextmenuShortcut(ByVal e As System.Windows.Forms.KeyEventArgs)
        If Selected Then
            Select Case e.KeyCode
                Case Keys.Delete
                    HandleDelete()
            End Select
        End If
        ResetHandleDeleteFlag()
    End Sub

    ''' <summary>
    ''' HandleDelete includes a selected object in the deletion only while this is True; here it
    ''' equals the selection state.
    ''' </summary>
    Public ReadOnly Property DeleteIfMenuItemClicked As Boolean
        Get
            Return Selected
        End Get
    End Property

#Region "Löschen"

    ''' <summary>
    ''' Message key broadcast during deletion; selected receivers set their flag and then skip their
    ''' own HandleDelete for the same gesture.
    ''' </summary>
    Protected Const ObjectMessage_HandleDelete As String = "Handled_HandleDelete"
    Private Handled_HandleDelete As Boolean = False
    ''' <summary>
    ''' Only selected objects set the flag, since only they would otherwise run a delete of their
    ''' own.
    ''' </summary>
    Private Sub HandleDeleteFlagMessage()
        If Selected Then Handled_HandleDelete = True
    End Sub

    ''' <summary>
    ''' Every selected object reacts to the Delete key or menu click, so the flag makes only the
    ''' first run do the work. That run collects all deletable selected objects, tells the others to
    ''' skip, and removes the whole set from the page in one call.
    ''' </summary>
    Private Sub HandleDelete()
        If Not Handled_HandleDelete Then
            Dim DeleteCollection As New Queue(Of ISelectableObject)
            For Each tmpObj As ISelectableObject In Owner.SelectedObjects
                If Not TypeOf tmpObj Is SelectableObject Then Continue For 'Wird nicht übernommen, um das Objekt zu löschen!
                If DirectCast(tmpObj, SelectableObject).DeleteIfMenuItemClicked Then DeleteCollection.Enqueue(tmpObj)
            Next
            ' The message is sent before the removal, while the other objects are still on the
            ' page and selected.
            SendMessageToObjects(ObjectMessage_HandleDelete, Nothing)
            If DeleteCollection.Count > 0 Then Owner.Objects.RemoveRange(DeleteCollection.ToArray)
        End If
    End Sub

    ''' <summary>
    ''' Called from the menu item's MouseUp and after each key down, so a set flag lasts for one
    ''' delete gesture only.
    ''' </summary>
    Private Sub ResetHandleDeleteFlag()
        Handled_HandleDelete = False
    End Sub

#End Region

#End Region

#Region "   Shared Memory"

    ''' <summary>
    ''' Key on the page's SharedMemoryBoard under which the cooperative drag corrections are kept.
    ''' </summary>
    Protected Const SharedMemoryItem_CooperatedDiffInfo As String = "CooperatedDiffInfo"
    Protected Const ObjectMessage_InitializeMouseMove As String = "InitializeMouseMove"

#End Region

#Region "   Redraw"

    ''' <summary>
    ''' Without an explicit rectangle the current DrawRect is used. Calling this before and after a
    ''' geometry change therefore repaints both the old and the new area.
    ''' </summary>
    Protected Sub Redraw(Optional ByVal redrawThumbnail As Boolean = True)
        Redraw(DrawRect, redrawThumbnail)
    End Sub

    Protected Sub Redraw(ByVal rc As RedrawRect, Optional ByVal redrawThumbnail As Boolean = True)
        ' Requests a partial repaint of the given rectangle only; nothing happens without an owner
        ' or when ImpulsRedraw is True.
        If Owner IsNot Nothing AndAlso Not ImpulsRedraw Then Owner.Redraw(rc, redrawThumbnail)
    End Sub

    Protected Sub InvalidateThumbnail()
        If Owner IsNot Nothing AndAlso Not ImpulsRedraw Then Owner.InvalidateThumbnailImage()
    End Sub

    ''' <summary>
    ''' Unlike Redraw, this ignores ImpulsRedraw and repaints the whole canvas.
    ''' </summary>
    Protected Sub RedrawCanvas(Optional ByVal redrawThumbnail As Boolean = True)
        If Owner IsNot Nothing Then Owner.RedrawCanvas(redrawThumbnail)
    End Sub

    ''' <summary>
    ''' Subclasses draw the object itself; the grab strip and grab box hooks below draw nothing by
    ''' default.
    ''' </summary>
    Public MustOverride Sub RenderObject(ByVal e As RenderEventArgs) Implements ISelectableObject.RenderObject

    Public Overridable Sub RenderSurroundingGrabStrip(ByVal e As RenderEventArgs) Implements ISelectableObject.RenderSurroundingGrabStrip
    End Sub

    Public Overridable Sub RenderGrabBox(ByVal e As RenderEventArgs) Implements ISelectableObject.RenderGrabBox

    End Sub

    Protected Shared ReadOnly StyledGrabBoxBorderPen As New Pen(Color.FromArgb(20, 20, 20), 1)

    ''' <summary>
    ''' The white interior is inset by one pixel, and the four black edges stop one pixel short of
    ''' each corner, which leaves the corners notched. For a 7x7 box at (0, 0), the top edge covers
    ''' x = 1 to 5.
    ''' </summary>
    Protected Sub DrawGrabBox(ByVal Graphics As Graphics, ByVal GrabRect As RectangleF)
        With Graphics
            .FillRectangle(Brushes.White, New RectangleF(GrabRect.Left + 1, GrabRect.Top + 1, GrabRect.Width - 2, GrabRect.Height - 2))
            ' Antialiasing is enabled only for angles that are not a multiple of 90 degrees, and
            ' the mode stays set on the Graphics after the call.
            If Angle Mod 90 <> 0 Then .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            .FillRectangle(Brushes.Black, GrabRect.X + 1, GrabRect.Y, GrabRect.Width - 2, 1)
            .FillRectangle(Brushes.Black, GrabRect.Right - 1, GrabRect.Y + 1, 1, GrabRect.Height - 2)
            .FillRectangle(Brushes.Black, GrabRect.X + 1, GrabRect.Bottom - 1, GrabRect.Width - 2, 1)
            .FillRectangle(Brushes.Black, GrabRect.Left, GrabRect.Y + 1, 1, GrabRect.Height - 2)
        End With
    End Sub

    ''' <summary>
    ''' The fill is drawn without smoothing and the outline with antialiasing; the Graphics is left
    ''' in antialias mode afterwards.
    ''' </summary>
    Protected Sub DrawStyledGrabBox(ByVal Graphics As Graphics, ByVal GrabRect As RectangleF)
        With Graphics
            .SmoothingMode = Drawing2D.SmoothingMode.Default
            .FillEllipse(Brushes.LightBlue, GrabRect)
            .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            .DrawEllipse(StyledGrabBoxBorderPen, GrabRect)
        End With
    End Sub
#End Region

#Region "   Tabulator"

    Private _TabIndex As Integer = 0
    Public Overridable Property TabIndex As Integer
        Get
            Return _TabIndex
        End Get
        Set(ByVal value As Integer)
            ' The change event is raised only when the value actually differs.
            If value <> TabIndex Then
                _TabIndex = value
                OnTabIndexChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Objects returning False are skipped by Tab navigation through TechnicalSuitability_SelectMe.
    ''' </summary>
    Public Overridable ReadOnly Property TabStop As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns whether a target was found; on success SelectMe replaces the selection with the
    ''' target alone.
    ''' </summary>
    Public Function NavigateObjAfterMe() As Boolean
        Dim tmpObj As SelectableObject = GetObjAfterMe()
        If tmpObj IsNot Nothing Then tmpObj.SelectMe()
        Return tmpObj IsNot Nothing
    End Function

    Public Function NavigateObjBeforeMe() As Boolean
        Dim tmpObj As SelectableObject = GetObjBeforeMe()
        If tmpObj IsNot Nothing Then tmpObj.SelectMe()
        Return tmpObj IsNot Nothing
    End Function

    ''' <summary>
    ''' Shared so it works without a current object; the search starts on the first page of the
    ''' list.
    ''' </summary>
    Public Shared Function NavigateToFirstObj(ByVal SourcePages As IList(Of AppWorkspacePage)) As Boolean
        Dim tmpObj As SelectableObject = GetFirstObj(SourcePages)
        If tmpObj IsNot Nothing Then tmpObj.SelectMe()
        Return tmpObj IsNot Nothing
    End Function

    ''' <summary>
    ''' Clearing the owner's selection first makes this object the only selected one.
    ''' </summary>
    Public Overridable Sub SelectMe()
        If Owner IsNot Nothing Then Owner.SelectedObjects.Clear()
        Selected = True
    End Sub

#End Region

#Region "   Cursor"

    ''' <summary>
    ''' Set as a side effect of GetCursor, so rendering can use the hover state from the last cursor
    ''' query.
    ''' </summary>
    Protected Property FlagMouseOverObj As Boolean = False

    ''' <summary>
    ''' Gibt bei Maus-Bewegung den Cursor zurück, den das Objekt darstellen soll
    ''' </summary>
    Public Function GetCursor(ByVal e As ObjMouseEventArgs) As SelObjCursor Implements ISelectableObject.GetCursor
        FlagMouseOverObj = MouseOverObj(e) 'Vordefinierter Wert zum Rendern nach Verwendung
        Return GetAction(e)
    End Function

    ''' <summary>
    ''' Gibt die Cursorart der Aktion zurück
    ''' </summary>
    Public MustOverride Function GetAction(ByVal e As ObjMouseEventArgs) As SelObjAction Implements ISelectableObject.GetAction

    ''' <summary>
    ''' The axis-aligned bounds test rejects distant points cheaply before the path hit tests. The
    ''' path tests accept a point inside either the object path or its outline path.
    ''' </summary>
    Protected Overridable Function MouseOverObj(ByVal e As ObjMouseEventBase) As Boolean
        Dim tmpLocation As PointF = e.RotatedLocation
        Return WrappedRotatedOutlineRect.Contains(tmpLocation) AndAlso (RotatedObjPath.IsVisible(tmpLocation) OrElse RotatedOutlineObjPath.IsVisible(tmpLocation))
    End Function

#End Region

#Region "    Navigation"

    ''' <summary>
    ''' Positions 1 to 8 run clockwise around the rectangle, starting at the top-left corner.
    ''' </summary>
    Public Enum GrabPosition As Integer
        ObenLinks = 1
        ObenMitte = 2
        ObenRechts = 3
        MitteRechts = 4
        UntenRechts = 5
        UntenMitte = 6
        UntenLinks = 7
        MitteLinks = 8
        Rotate = 9
        MoveOnly = 10
        Custom1 = 11
        Custom2 = 12
        Custom3 = 13
        Custom4 = 14
    End Enum

    ''' <summary>
    ''' Scrollt den Workspace zu diesem Objekt.
    ''' </summary>
    Public Overridable Sub ScrollIntoView()
        ' The 20 is passed to the page as an extra margin along with DrawRect; an owner is
        ' required.
        Owner.ScrollIntoView(DrawRect, 20)
    End Sub

    ''' <summary>
    ''' Creates the cooperative diff table once per page; objects joining the same page later find
    ''' it already present.
    ''' </summary>
    Protected Overridable Sub InitializeSharedMemoryBoard()
        If Not SharedMemoryBoard.Contains(SharedMemoryItem_CooperatedDiffInfo) Then SharedMemoryBoard.Add(SharedMemoryItem_CooperatedDiffInfo, New Hashtable)
    End Sub

    ''' <summary>
    ''' Offsets are computed relative to RefRect's top-left and then added to it. For RefRect (100,
    ''' 100, 50 x 30): ObenLinks gives x = 0 + 1 - 6 - 1 = -6, so (94, 94), MitteRechts gives (149,
    ''' 111.5), and Rotate gives (100 + 21.5, 100 - 28) = (121.5, 72). Custom positions land at
    ''' -100000 unless an override places them.
    ''' </summary>
    Protected Overridable Function GetGrabBoxRec(ByVal RefRect As RectangleF, ByVal GrabBox As GrabPosition) As RectangleF
        Dim tmpPoint As PointF

        Select Case GrabBox
            Case GrabPosition.ObenLinks, GrabPosition.UntenLinks, GrabPosition.MitteLinks
                tmpPoint.X = 0 - GrabPadding - GrabSize - 1
            Case GrabPosition.ObenMitte, GrabPosition.UntenMitte
                tmpPoint.X = (RefRect.Width - GrabRecSize) / 2
            Case GrabPosition.MitteRechts, GrabPosition.ObenRechts, GrabPosition.UntenRechts
                tmpPoint.X = RefRect.Width + GrabPadding
            Case GrabPosition.Rotate
                tmpPoint.X = (RefRect.Width - RotateGrabRectSize) / 2
            Case GrabPosition.MoveOnly
                tmpPoint.X = 0 - MoveOnlyGrabRectPadding - MoveOnlyGrabRectSize
            Case GrabPosition.Custom1, GrabPosition.Custom2, GrabPosition.Custom3, GrabPosition.Custom4
                tmpPoint.X = -100000
        End Select


        Select Case GrabBox
            Case GrabPosition.ObenLinks, GrabPosition.ObenMitte, GrabPosition.ObenRechts
                tmpPoint.Y = 0 - GrabPadding - GrabSize - 1
            Case GrabPosition.MitteRechts, GrabPosition.MitteLinks
                tmpPoint.Y = (RefRect.Height - GrabRecSize) / 2
            Case GrabPosition.UntenRechts, GrabPosition.UntenMitte, GrabPosition.UntenLinks
                tmpPoint.Y = RefRect.Height + GrabPadding
            Case GrabPosition.Rotate
                tmpPoint.Y = 0 - RotateGrabPaddingTop - RotateGrabRectSize - 1
            Case GrabPosition.MoveOnly
                tmpPoint.Y = 0 - MoveOnlyGrabRectPadding - MoveOnlyGrabRectSize
            Case GrabPosition.Custom1, GrabPosition.Custom2, GrabPosition.Custom3, GrabPosition.Custom4
                tmpPoint.Y = -100000
        End Select


        Dim tmpRect As RectangleF
        tmpRect.Location = New PointF(RefRect.X + tmpPoint.X, RefRect.Y + tmpPoint.Y)
        If GrabBox = GrabPosition.Rotate Then
            tmpRect.Size = New SizeF(RotateGrabRectSize, RotateGrabRectSize)
        ElseIf GrabBox = GrabPosition.MoveOnly Then
            tmpRect.Size = New SizeF(MoveOnlyGrabRectSize, MoveOnlyGrabRectSize)
        Else
            tmpRect.Size = New SizeF(GrabRecSize, GrabRecSize)
        End If
        Return tmpRect
    End Function

    ''' <summary>
    ''' Erweitert den Workspace, wenn das Objekt außerhalb des sichtbaren Bereichs liegt.
    ''' </summary>
    Protected Sub CheckForAutoExpand()
        ' Expansion applies only to pages whose collision behavior is AutoExpand, and it uses the
        ' padded DrawRect so the handles fit as well.
        If Owner IsNot Nothing AndAlso Owner.CollisionBehavior = CollisionBehaviors.AutoExpand Then
            Owner.CheckForAutoExpand(DrawRect)
        End If
    End Sub

    ''' <summary>
    ''' Gibt den größten X- und Y-Wert der Punkte zurück
    ''' </summary>
    Protected Shared Function Max(ByVal values() As PointF) As PointF
        ' Maxima are taken per coordinate, so the result need not be one of the inputs: {(0, 5),
        ' (3, 1)} gives (3, 5).
        If values.Count = 0 Then Throw New ArgumentException("mindestens ein Element muss übergeben werden")
        Dim tmpMax As PointF
        Dim XMax As Single = values(0).X
        Dim YMax As Single = values(0).Y

        For Index As Integer = 1 To values.Count - 1
            XMax = Math.Max(XMax, values(Index).X)
            YMax = Math.Max(YMax, values(Index).Y)
        Next
        tmpMax = New PointF(XMax, YMax)

        Return tmpMax
    End Function

    ''' <summary>
    ''' Gibt den kleinsten X- und Y-Wert der Punkte zurück
    ''' </summary>
    Protected Shared Function Min(ByVal values() As PointF) As PointF
        ' Minima are taken per coordinate in the same way: {(0, 5), (3, 1)} gives (0, 1).
        If values.Count = 0 Then Throw New ArgumentException("mindestens ein Element muss übergeben werden")
        Dim tmpmin As PointF
        Dim Xmin As Single = values(0).X
        Dim YMin As Single = values(0).Y

        For Index As Integer = 1 To values.Count - 1
            Xmin = Math.Min(Xmin, values(Index).X)
            YMin = Math.Min(YMin, values(Index).Y)
        Next
        tmpmin = New PointF(Xmin, YMin)

        Return tmpmin
    End Function

    ''' <summary>
    ''' Gibt die Aktion bei einem unrotierten Objekts zurück.
    ''' </summary>
    Protected Function GetDerotatedAction(ByVal RotatedAction As Action) As Action
        ' Action values 1 to 8 are shifted down by two for each full quarter turn of Angle360,
        ' then wrapped back into 1 to 8. At 100 degrees Truncate(100 / 90) = 1, so 1 becomes -1
        ' and then 7. At 270 degrees, 2 becomes 2 - 6 = -4 and then 4. Other values pass through
        ' unchanged.
        If RotatedAction >= 1 AndAlso RotatedAction <= 8 Then
            GetDerotatedAction = CType(CInt(RotatedAction - Math.Truncate(Angle360 / 90) * 2), Action)
            If GetDerotatedAction < 1 Then GetDerotatedAction = CType(GetDerotatedAction + 8, Action)
        Else
            GetDerotatedAction = RotatedAction
        End If
    End Function

    ''' <summary>
    ''' Rotates RefPoint about RotatePoint by converting to polar form and adding the angle in
    ''' radians. With y pointing down, a positive angle turns clockwise on screen: (10, 0) about (0,
    ''' 0) by 90 gives about (0, 10).
    ''' </summary>
    Protected Shared Function TransformedPoint(ByVal RefPoint As PointF, ByVal RotatePoint As PointF, ByVal Angle As Double) As PointF
        Dim tmpRotatedPoint As PointF = New PointF(RefPoint.X - RotatePoint.X, RefPoint.Y - RotatePoint.Y)
        Dim tmpWinkel As Double = Math.Atan2(tmpRotatedPoint.Y, tmpRotatedPoint.X)
        Dim tmpAbstand As Double = Math.Sqrt(Math.Pow(tmpRotatedPoint.X, 2) + Math.Pow(tmpRotatedPoint.Y, 2))
        tmpWinkel += Math.PI / 180 * Angle
        Return New PointF(RotatePoint.X + CSng(Math.Cos(tmpWinkel) * tmpAbstand), RotatePoint.Y + CSng(Math.Sin(tmpWinkel) * tmpAbstand))
    End Function

    ''' <summary>
    ''' Rotates all four corners and returns their axis-aligned bounds. Rectangle (0, 0, 10 x 20)
    ''' rotated 90 about (0, 0) maps the corners to (0, 0), (0, 10), (-20, 10) and (-20, 0), giving
    ''' (-20, 0, 20 x 10).
    ''' </summary>
    Protected Shared Function GetWrappedRotatedRect(ByVal RefRect As RectangleF, ByVal Angle As Single, ByVal RotatePoint As PointF) As RectangleF
        Dim SnapPoints(3) As PointF
        SnapPoints(0) = TransformedPoint(RefRect.Location, RotatePoint, Angle)
        SnapPoints(1) = TransformedPoint(New PointF(RefRect.Right, RefRect.Top), RotatePoint, Angle)
        SnapPoints(2) = TransformedPoint(New PointF(RefRect.Right, RefRect.Bottom), RotatePoint, Angle)
        SnapPoints(3) = TransformedPoint(New PointF(RefRect.Left, RefRect.Bottom), RotatePoint, Angle)
        Dim XMin As PointF = Min(SnapPoints)
        Dim XMax As PointF = Max(SnapPoints)

        'Bei RefRect.Width handelt es sich um einen exklusiven Wert
        Return New RectangleF(XMin.X, XMin.Y, XMax.X - XMin.X, XMax.Y - XMin.Y)

    End Function

    ''' <summary>
    ''' Computes R(d/2) - d/2 for the rotation R by Angle and d = Diff, that is, how far the
    ''' midpoint of a size change moves under rotation. For Angle 90 and Diff (10, 20): x = (0 - 1)
    ''' * 5 - 1 * 10 = -15 and y = 1 * 5 + (0 - 1) * 10 = -5.
    ''' </summary>
    Protected Shared Function GetCompensatedMiddelPointDiff(ByVal Angle As Single, ByVal Diff As PointF) As PointF
        GetCompensatedMiddelPointDiff = New PointF( _
            CSng(((Math.Cos(DEG_to_RAD(Angle)) - 1) * (Diff.X / 2)) + -Math.Sin(DEG_to_RAD(Angle)) * (Diff.Y / 2)), _
            CSng((Math.Sin(DEG_to_RAD(Angle)) * (Diff.X / 2)) + ((Math.Cos(DEG_to_RAD(Angle)) - 1) * (Diff.Y / 2))))
    End Function

    ''' <summary>
    ''' Maps a size and offset change given in object coordinates into a rotated frame. The quadrant
    ''' of the angle decides whether width and height are swapped (the 90 and 270 quadrants) and
    ''' which rotated edge absorbs the growth. The X/Y offset is then rotated by the angle's
    ''' deviation from that quadrant, and the midpoint compensation is added.
    ''' </summary>
    Protected Shared Function GetRotatedDiffRect(ByVal DiffRect As RectangleF, ByVal Angle As Single) As RectangleF
        Dim NewRectObj As New RectangleF
        ' Mod keeps the sign, so negative angles fall into the first case whenever they are below
        ' 45.
        Dim Winkel360 As Single = Angle Mod 360
        Dim rOrt As Single

        Select Case True
            Case Winkel360 < 45 OrElse Winkel360 >= 315
                NewRectObj.Width += DiffRect.Width
                NewRectObj.Height += DiffRect.Height
            Case Winkel360 < 135
                NewRectObj.Width += DiffRect.Height
                NewRectObj.Height += DiffRect.Width
                NewRectObj.X = CSng(NewRectObj.X + DiffRect.Width * Math.Sin(DEG_to_RAD(Angle)))
                NewRectObj.Y = CSng(NewRectObj.Y - DiffRect.Width * Math.Cos(DEG_to_RAD(Angle)))
            Case Winkel360 < 225
                NewRectObj.Width += DiffRect.Width
                NewRectObj.Height += DiffRect.Height
                NewRectObj.X = CSng(NewRectObj.X - (DiffRect.Width * Math.Cos(DEG_to_RAD(Angle)) - DiffRect.Height * Math.Sin(DEG_to_RAD(Angle))))
                NewRectObj.Y = CSng(NewRectObj.Y - (DiffRect.Width * Math.Sin(DEG_to_RAD(Angle)) + DiffRect.Height * Math.Cos(DEG_to_RAD(Angle))))
            Case Winkel360 < 315
                NewRectObj.Width += DiffRect.Height
                NewRectObj.Height += DiffRect.Width
                NewRectObj.X = CSng(NewRectObj.X - DiffRect.Height * Math.Cos(DEG_to_RAD(Angle)))
                NewRectObj.Y = CSng(NewRectObj.Y - DiffRect.Height * Math.Sin(DEG_to_RAD(Angle)))
        End Select

        'Verschiebebetrag rotieren
        rOrt = CSng(DEG_to_RAD(Winkel360 - Math.Truncate((Winkel360 + 45) / 90) * 90))
        ' rOrt is the deviation from the nearest multiple of 90: 100 degrees gives 100 - 90 = 10,
        ' and 350 gives 350 - 360 = -10.
        NewRectObj.X = CSng(NewRectObj.X + (DiffRect.X * Math.Cos(rOrt) - DiffRect.Y * Math.Sin(rOrt)))
        NewRectObj.Y = CSng(NewRectObj.Y + (DiffRect.Y * Math.Cos(rOrt) + DiffRect.X * Math.Sin(rOrt)))

        NewRectObj.X += GetCompensatedMiddelPointDiff(Angle, New PointF(NewRectObj.Width, NewRectObj.Height)).X
        NewRectObj.Y += GetCompensatedMiddelPointDiff(Angle, New PointF(NewRectObj.Width, NewRectObj.Height)).Y

        Return NewRectObj
    End Function

    ''' <summary>
    ''' By default only objects on the same page receive the message; nothing is sent without an
    ''' owner.
    ''' </summary>
    Protected Sub SendMessageToObjects(ByVal MsgKey As String, ByVal Message As Object, Optional ByVal SendOnlyToOwnPageObjects As Boolean = True)
        If Owner IsNot Nothing Then Owner.RaiseObjectMessage(Me, New ObjMessageArgs(Me, MsgKey, Message), SendOnlyToOwnPageObjects)
    End Sub

#End Region

#Region "   Zeichnen"

#Region "   Konstanten"

    ''' <summary>
    ''' Single and Double overloads let callers keep their precision; the Single versions round
    ''' through CSng.
    ''' </summary>
    Protected Shared Function DEG_to_RAD(ByVal DegValue As Single) As Single
        Return CSng(DegValue * Math.PI / 180)
    End Function

    Protected Shared Function Rad_To_Deg(ByVal RadValue As Single) As Single
        Return CSng(RadValue * 180 / Math.PI)
    End Function

    Protected Shared Function DEG_to_RAD(ByVal DegValue As Double) As Double
        Return DegValue * Math.PI / 180
    End Function

    Protected Shared Function Rad_To_Deg(ByVal RadValue As Double) As Double
        Return RadValue * 180 / Math.PI
    End Function

#End Region

#End Region

#Region "   Objekt suit functions"

    ''' <summary>
    ''' Scans Source once and keeps the candidate judged best. For each candidate passing
    ''' necessaryCond, levels are tried from SearchLevels down to the current best level, and every
    ''' level where IsBetter returns True makes the candidate the best at that level. The loop end
    ''' is fixed when the loop starts, so after a win at a higher level, later candidates are tested
    ''' only at or above that level. Returns Nothing when no candidate passes.
    ''' </summary>
    Protected Shared Function GetBestObj(ByVal Source As IEnumerable(Of ISelectableObject), ByVal necessaryCond As TechnicalSuitability, ByVal IsBetter As IsBetterFunction, ByVal SearchLevels As Integer) As ISelectableObject
        If SearchLevels < 1 Then Throw New ArgumentException("Es muss mindestens ein Searchlevel gegeben sein.")
        Dim BestLevel As Integer = 1
        Dim BestObj As ISelectableObject = Nothing
        For Each tmpObj As ISelectableObject In Source
            If necessaryCond.Invoke(tmpObj) Then
                ' With IsBetter_LastObjBy_TI_ZI and objects A and B of equal TabIndex, A wins at
                ' level 1 against Nothing. B then wins at level 2 because the indices are equal,
                ' so the later of equal objects is chosen.
                For Level As Integer = SearchLevels To BestLevel Step -1
                    If IsBetter.Invoke(CByte(Level), tmpObj, BestObj) Then
                        BestObj = tmpObj
                        BestLevel = Level
                    End If
                Next
            End If
        Next
        Return BestObj
    End Function

#Region "   Größten Searchlevel ermitteln, der vom Suit erfüllt wird"

    Protected Delegate Function TechnicalSuitability(ByVal ObjToCheck As ISelectableObject) As Boolean

    ''' <summary>
    ''' Only SelectableObject instances that are tab stops and not yet selected qualify, which also
    ''' excludes the selected object from its own search.
    ''' </summary>
    Protected Shared Function TechnicalSuitability_SelectObj(ByVal ObjToCheck As ISelectableObject) As Boolean
        Dim tmpObj As SelectableObject = TryCast(ObjToCheck, SelectableObject)
        If tmpObj Is Nothing Then Return False
        Return tmpObj.TechnicalSuitability_SelectMe()
    End Function

    Protected Overridable Function TechnicalSuitability_SelectMe() As Boolean
        Return TabStop AndAlso Not Selected
    End Function

    ''' <summary>
    ''' Qualifies objects before this one in tab order: a lower TabIndex, or an equal TabIndex with
    ''' an earlier position in the page's Objects list as tie-breaker.
    ''' </summary>
    Protected Function TechnicalSuitability_LowerTI_ZI_thanMe(ByVal ObjToCheck As ISelectableObject) As Boolean
        Dim tmpObj As SelectableObject = TryCast(ObjToCheck, SelectableObject)
        Return TechnicalSuitability_SelectObj(ObjToCheck) AndAlso tmpObj IsNot Nothing AndAlso ( _
            tmpObj.TabIndex < TabIndex OrElse ( _
            tmpObj.TabIndex = TabIndex AndAlso ( _
            Owner.Objects.IndexOf(ObjToCheck) < Owner.Objects.IndexOf(Me))))
    End Function

    ''' <summary>
    ''' Mirror of the lower check: a higher TabIndex, or an equal TabIndex with a later list
    ''' position.
    ''' </summary>
    Protected Function TechnicalSuitability_HigherTI_ZI_thanMe(ByVal ObjToCheck As ISelectableObject) As Boolean
        Dim tmpObj As SelectableObject = TryCast(ObjToCheck, SelectableObject)
        Return TechnicalSuitability_SelectObj(ObjToCheck) AndAlso tmpObj IsNot Nothing AndAlso ( _
            tmpObj.TabIndex > TabIndex OrElse ( _
            tmpObj.TabIndex = TabIndex AndAlso ( _
            Owner.Objects.IndexOf(ObjToCheck) > Owner.Objects.IndexOf(Me))))
    End Function

#End Region

#Region "   Ist Objekt besser als Objekt?"

    ''' <summary>
    ''' The level lets one function express several tie-breaking stages; GetBestObj asks the highest
    ''' level first.
    ''' </summary>
    Protected Delegate Function IsBetterFunction(ByVal Level As Byte, ByVal ObjToCheck As ISelectableObject, ByVal ActualBestObj As ISelectableObject) As Boolean

    ''' <summary>
    ''' Gibt True zurück, wenn der Tabulator-index des Prüfobjekts geringer als der des Vergleichsobjekts ist
    ''' </summary>
    ''' <param name="Level">0 = TabStop nicht besser als ButtonsLikeObjj | ab Level 1 nur Haupt-Tabulort berücksichtigen, Nebentabulatoren werden ignoriert</param>
    Protected Shared Function IsBetter_FirstObjBy_TI_ZI(ByVal Level As Byte, ByVal ObjToCheck As ISelectableObject, ByVal ActualBestObj As ISelectableObject) As Boolean
        ' Level 1 prefers the lowest TabIndex, and because the comparison is strict the earlier
        ' candidate keeps a tie; level 2 never wins.
        Dim ObjToCheckTmp As SelectableObject = TryCast(ObjToCheck, SelectableObject)
        Dim ActualBestObjTmp As SelectableObject = TryCast(ActualBestObj, SelectableObject)
        If ObjToCheckTmp Is Nothing Then Return False

        Select Case Level
            Case 1
                Return ActualBestObjTmp Is Nothing OrElse ObjToCheckTmp.TabIndex < ActualBestObjTmp.TabIndex
            Case 2
                Return False
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Gibt True zurück, wenn der Tabulator-index des Prüfobjekts höher als der des Vergleichsobjekts ist
    ''' </summary>
    ''' <param name="Level">0 = TabStop nicht besser als ButtonsLikeObjj | ab Level 1 nur Haupt-Tabulort berücksichtigen, Nebentabulatoren werden ignoriert</param>
    Protected Shared Function IsBetter_LastObjBy_TI_ZI(ByVal Level As Byte, ByVal ObjToCheck As ISelectableObject, ByVal ActualBestObj As ISelectableObject) As Boolean
        ' Only SelectableFigure instances count here. Level 1 prefers the highest TabIndex, and
        ' level 2 lets a later candidate with an equal TabIndex replace the best.
        Dim ObjToCheckTmp As SelectableFigure = TryCast(ObjToCheck, SelectableFigure)
        Dim ActualBestObjTmp As SelectableFigure = TryCast(ActualBestObj, SelectableFigure)
        If ObjToCheckTmp Is Nothing Then Return False

        Select Case Level
            Case 1
                Return ActualBestObjTmp Is Nothing OrElse ObjToCheckTmp.TabIndex > ActualBestObjTmp.TabIndex
            Case 2
                Return ActualBestObjTmp IsNot Nothing AndAlso ObjToCheckTmp.TabIndex = ActualBestObjTmp.TabIndex
            Case Else
                Return False
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Without a workspace only the owner's page is searched, as index 0. Otherwise all workspace
    ''' pages are searched, starting from the owner's index. Returns Nothing without an owner.
    ''' </summary>
    Protected Function EachPage_FindBestObj(ByVal NecessaryCond As TechnicalSuitability, ByVal IsBetter As IsBetterFunction, ByVal StartPageIndexFunc As SelPageIndexFunction, ByVal IncrementPageIndexFunc As SelPageIndexFunction, ByVal NeededSearchLevels As Integer) As SelectableObject
        If Owner IsNot Nothing Then
            Dim SourcePages As IList(Of AppWorkspacePage)
            Dim AktSelPageIndex As Integer = 0
            If Owner.AppWorkspace Is Nothing Then
                SourcePages = New AppWorkspacePage() {Owner}
            Else
                SourcePages = Owner.AppWorkspace.Pages
                AktSelPageIndex = Owner.AppWorkspace.Pages.IndexOf(Owner)
            End If
            Return EachPage_FindBestObj(SourcePages, AktSelPageIndex, NecessaryCond, IsBetter, StartPageIndexFunc, IncrementPageIndexFunc, NeededSearchLevels)
        Else
            Return Nothing
        End If
    End Function

    Protected Shared Function EachPage_FindBestObj(ByVal SourcePages As IList(Of AppWorkspacePage), ByVal OwnPageIndex As Integer, ByVal NecessaryCond As TechnicalSuitability, ByVal IsBetter As IsBetterFunction, ByVal StartPageIndexFunc As SelPageIndexFunction, ByVal IncrementPageIndexFunc As SelPageIndexFunction, ByVal NeededSearchLevels As Integer) As SelectableObject
        Try
            ' Visits at most Count pages, starting at StartPageIndexFunc's page and stepping with
            ' IncrementPageIndexFunc, and returns the first page's best match. Any exception, such
            ' as a NoLoop step function passing the end, ends the search with Nothing.
            Dim AktPageIndex As Integer = StartPageIndexFunc.Invoke(OwnPageIndex, SourcePages.Count)
            For Index As Integer = 0 To SourcePages.Count - 1 'So viele Seiten wie im Stapel liegen
                Dim NextObj As ISelectableObject = GetBestObj(SourcePages(AktPageIndex).Objects.ToArray, NecessaryCond, IsBetter, NeededSearchLevels)
                If NextObj IsNot Nothing Then Return DirectCast(NextObj, SelectableObject)
                AktPageIndex = IncrementPageIndexFunc.Invoke(AktPageIndex, SourcePages.Count)
            Next
        Catch ex As Exception
        End Try
        ' Reached when no visited page holds a candidate or an exception ended the search.
        Return Nothing
    End Function

#Region "   Ein Objekt finden"

    ''' <summary>
    ''' The identity start function makes the search begin at page 0 and move forward with
    ''' wraparound, picking the lowest TabIndex on the first page that has a candidate.
    ''' </summary>
    Protected Shared Function GetFirstObj(ByVal SourcePages As IList(Of AppWorkspacePage)) As SelectableObject
        Return EachPage_FindBestObj(SourcePages, 0, AddressOf TechnicalSuitability_SelectObj, AddressOf IsBetter_FirstObjBy_TI_ZI, Function(AktSelIndex, PageCount) AktSelIndex, AddressOf LoopIncrement, 2)
    End Function

#End Region

#Region "   Sonstige Suit Funktionen"

    ''' <summary>
    ''' Sucht das Objekt, was diesem Objekt nach TabIndex vorausgeht
    ''' </summary>
    Protected Overridable Function GetObjBeforeMe() As SelectableObject
        If Owner Is Nothing Then Return Nothing
        ' The own page is searched first for the nearest predecessor: the highest TabIndex among
        ' the objects before this one.
        Dim tmpObj As ISelectableObject = GetBestObj(Owner.Objects.ToArray, AddressOf TechnicalSuitability_LowerTI_ZI_thanMe, AddressOf IsBetter_LastObjBy_TI_ZI, 2)
        If tmpObj IsNot Nothing Then Return DirectCast(tmpObj, SelectableObject)

        ' Otherwise pages are searched backwards from the previous one, taking each page's last
        ' object in tab order. The own page comes last, so with a single page LoopDecrement(0, 1)
        ' = 0 and the search wraps to that page's last object.
        Return EachPage_FindBestObj(AddressOf TechnicalSuitability_SelectObj, _
                                   AddressOf IsBetter_LastObjBy_TI_ZI, _
                                   AddressOf LoopDecrement, _
                                   AddressOf LoopDecrement, 2)

    End Function


    ''' <summary>
    ''' Sucht das Objekt, was diesem Objekt folgt nach TabIndex
    ''' </summary>
    Protected Overridable Function GetObjAfterMe() As SelectableObject
        If Owner Is Nothing Then Return Nothing
        ' The own page is searched first: among objects after this one, the lowest TabIndex wins,
        ' and on ties the first in list order.
        Dim tmpObj As ISelectableObject = GetBestObj(Owner.Objects.ToArray, AddressOf TechnicalSuitability_HigherTI_ZI_thanMe, AddressOf IsBetter_FirstObjBy_TI_ZI, 2)
        If tmpObj IsNot Nothing Then Return DirectCast(tmpObj, SelectableObject)

        ' Otherwise pages are searched forward from the next one, taking each page's first object;
        ' the own page is visited last, which wraps to its first object.
        Return EachPage_FindBestObj(AddressOf TechnicalSuitability_SelectObj, _
                                   AddressOf IsBetter_FirstObjBy_TI_ZI, _
                                   AddressOf LoopIncrement, _
                                   AddressOf LoopIncrement, 2)

    End Function

#End Region

#Region "   Select Page Index functions"

    Public Delegate Function SelPageIndexFunction(ByVal AktSelPageIndex As Integer, ByVal PageCount As Integer) As Integer

    ''' <summary>
    ''' Steps backwards with wraparound: index 0 of 3 pages gives (0 - 1 + 3) Mod 3 = 2.
    ''' </summary>
    Protected Shared Function LoopDecrement(ByVal AktSelPageIndex As Integer, ByVal PageCount As Integer) As Integer
        Return (AktSelPageIndex - 1 + PageCount) Mod PageCount
    End Function

    ''' <summary>
    ''' Steps forward with wraparound: index 2 of 3 pages gives 3 Mod 3 = 0.
    ''' </summary>
    Protected Shared Function LoopIncrement(ByVal AktSelPageIndex As Integer, ByVal PageCount As Integer) As Integer
        Return (AktSelPageIndex + 1) Mod PageCount
    End Function

    ''' <summary>
    ''' The NoLoop variants throw at the ends instead of wrapping, and EachPage_FindBestObj treats
    ''' that as the end of the search.
    ''' </summary>
    Protected Shared Function NoLoopDecrement(ByVal AktSelPageIndex As Integer, ByVal PageCount As Integer) As Integer
        If AktSelPageIndex <= 0 Then Throw New ArgumentOutOfRangeException
        Return (AktSelPageIndex - 1)
    End Function

    Protected Shared Function NoLoopIncrement(ByVal AktSelPageIndex As Integer, ByVal PageCount As Integer) As Integer
        If AktSelPageIndex >= PageCount - 1 Then Throw New ArgumentOutOfRangeException
        Return (AktSelPageIndex + 1)
    End Function

#End Region

#End Region

#Region "   Suit Ordered DrawLevel"

    ''' <summary>
    ''' Three-way comparison that treats values within the tolerance as equal: (10.2, 10, 0.5) gives
    ''' 0, (9, 10, 0.5) gives -1, and (11, 10, 0.5) gives 1.
    ''' </summary>
    Protected Shared Function ToleranzRel(ByVal a As Single, ByVal b As Single, ByVal Toleranz As Single) As Integer
        If Math.Abs(a - b) <= Toleranz Then
            Return 0
        ElseIf a < b Then
            Return -1
        Else
            Return 1
        End If
    End Function

    Protected Shared Function ToleranzRel(ByVal a As Integer, ByVal b As Integer, ByVal Toleranz As Integer) As Integer
        If Math.Abs(a - b) <= Toleranz Then
            Return 0
        ElseIf a < b Then
            Return -1
        Else
            Return 1
        End If
    End Function

#End Region

#Region "    Objekte anordnen"

    ''' <summary>
    ''' Gibt den Index relativ zum Rest des DrawLevel-Layers zurück
    ''' </summary>
    Protected ReadOnly Property ZIndex As Integer
        Get
            ' Nothing converts to 0 for an Integer, so an object without an owner reports index 0.
            If Owner Is Nothing Then Return Nothing
            Return Owner.Objects.ZIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Index 0 is the back of the object's DrawLevel layer.
    ''' </summary>
    Public Sub BringToBack()
        If Owner Is Nothing Then Exit Sub
        Owner.Objects.MoveZIndex(Me, 0)
    End Sub

    ''' <summary>
    ''' Moves one step toward the back, clamped at 0.
    ''' </summary>
    Public Sub BringOneStepToBack()
        If Owner Is Nothing Then Exit Sub
        Owner.Objects.MoveZIndex(Me, Math.Max(ZIndex - 1, 0))
    End Sub

    Public Sub BringOneStepBehindOther(ByVal Other As ISelectableObject)
        If Owner Is Nothing OrElse Other Is Nothing Then Exit Sub
        ' Z-order is kept per DrawLevel layer, so objects of different layers cannot be placed
        ' relative to each other.
        If Other.DrawLevel <> DrawLevel Then Throw New InvalidOperationException("Das Objekt hat einen anderen DrawLevel")
        Owner.Objects.MoveZIndex(Me, Math.Max(Owner.Objects.ZIndex(Other) - 1, 0))
    End Sub

    Public Sub BringToFront()
        If Owner Is Nothing Then Exit Sub
        ' The target index is clamped to Owner.Objects.Count(DrawLevel) - 1.
        Owner.Objects.MoveZIndex(Me, Owner.Objects.Count(DrawLevel) - 1)
    End Sub

    Public Sub BringOneStepToFront()
        If Owner Is Nothing Then Exit Sub
        ' Clamped to the last index of this object's DrawLevel layer.
        Owner.Objects.MoveZIndex(Me, Math.Min((ZIndex + 1), Owner.Objects.Count(DrawLevel) - 1))
    End Sub

    Public Sub BringOneStepBeforeOther(ByVal Other As ISelectableObject)
        If Owner Is Nothing OrElse Other Is Nothing Then Exit Sub
        If Other.DrawLevel <> DrawLevel Then Throw New InvalidOperationException("Das Objekt hat einen anderen DrawLevel")
        ' The target is one past the other object's index, clamped to the end of the layer.
        Owner.Objects.MoveZIndex(Me, Math.Min((Owner.Objects.ZIndex(Other) + 1), Owner.Objects.Count(DrawLevel) - 1))
    End Sub

#End Region

#Region "   Snaping"

#Region "   Bewegungs und Wachstumsdifferenzen"

    ''' <summary>
    ''' Keys in the shared diff table for the largest corrections of the rotate point and of the
    ''' angle.
    ''' </summary>
    Protected Const DiffInfoKey_Angle As String = "Angle"
    Protected Const DiffInfoKey_RotatePoint As String = "RotatePoint"

    ''' <summary>
    ''' Casts the page-shared table, which exists only after InitializeSharedMemoryBoard has run for
    ''' this page.
    ''' </summary>
    Protected ReadOnly Property CooperatedDiffInfo() As Hashtable
        Get
            Return DirectCast(SharedMemoryBoard(SharedMemoryItem_CooperatedDiffInfo), Hashtable)
        End Get
    End Property

    ''' <summary>
    ''' Without a MouseDown snapshot the current geometry is cloned. Otherwise the rotated mouse
    ''' offset since MouseDown drives the result, and rotation is measured around the commander
    ''' object's rotate point, so all selected objects turn about the same center.
    ''' </summary>
    Protected Function GetNewCoreBase(ByVal e As CooperatedObjMouseEventArgs) As CoreBase
        If MouseDownMouseLoc Is Nothing Then Return DirectCast(CoreData.Clone(), CoreBase)
        Dim LastLoc As PointF = MouseDownMouseLoc.RotatedLocation
        Dim CurLoc As PointF = e.RotatedLocation
        Dim RotatedDiff As New PointF(CurLoc.X - LastLoc.X, CurLoc.Y - LastLoc.Y)
        Return GetNewCoreBase(RotatedDiff, e.ObjAction.RotatedAction, e.CommanderObj.RotatePoint)
    End Function

    Protected Overridable Function GetNewCoreBase(ByVal RotatedDiff As PointF, ByVal RotatedAction As Action, ByVal ComanderObjRotatePoint As PointF) As CoreBase
        If MouseDownMouseLoc Is Nothing Then Return DirectCast(CoreData.Clone(), CoreBase)
        ' Starts from the MouseDown snapshot rather than the current geometry, so repeated moves
        ' do not accumulate.
        Dim NewCoreData As CoreBase = DirectCast(MouseDownCoreData.Clone, CoreBase)

        'Den Winkel berechnen
        Select Case RotatedAction
            Case Action.MoveAll
                NewCoreData.RotatePoint = New PointF(NewCoreData.RotatePoint.X + RotatedDiff.X, NewCoreData.RotatePoint.Y + RotatedDiff.Y)
            Case Action.Rotate
                If AllowRotation Then
                    ' Both angles are measured around the commander's rotate point with the same
                    ' +π/2 offset, which cancels in the difference. Mouse down at (0, -10) and now
                    ' at (10, 0) around (0, 0): before = -π/2 + π/2 = 0 and after = 0 + π/2, so
                    ' Angle grows by 90 degrees.
                    Dim VorWinkel As Single = CSng(Math.Atan2(MouseDownMouseLoc.RotatedLocation.Y - ComanderObjRotatePoint.Y, MouseDownMouseLoc.RotatedLocation.X - ComanderObjRotatePoint.X) + Math.PI / 2)
                    Dim NachWinkel As Single = CSng(Math.Atan2(MouseDownMouseLoc.RotatedLocation.Y + RotatedDiff.Y - ComanderObjRotatePoint.Y, MouseDownMouseLoc.RotatedLocation.X + RotatedDiff.X - ComanderObjRotatePoint.X) + Math.PI / 2)
                    NewCoreData.Angle += Rad_To_Deg(NachWinkel - VorWinkel)
                End If
        End Select
        Return NewCoreData
    End Function

    Protected Overridable Function GetCorrectedOutOfArreaGeometry(ByVal Idea As CoreBase, ByVal RotatedAction As Action, Optional ByVal ActionRaisedByKey As Boolean = False) As CoreBase
        ' Snapping works on a clone, so the Idea passed in is left unchanged.
        Dim ObjectAndSnapped As CoreBase = GetSnaping(DirectCast(Idea.Clone, CoreBase), RotatedAction, ActionRaisedByKey)

        ' Demarcation keeps the outline bounds inside the canvas, whose rectangle starts at the
        ' negated ZeroPoint; only moves and rotations are corrected.
        If Owner IsNot Nothing AndAlso Owner.CollisionBehavior = CollisionBehaviors.Demarcation Then
            If RotatedAction = Action.MoveAll OrElse RotatedAction = Action.Rotate Then
                Dim OutOfArreaDiff As PointF
                Dim rcAppWorkspace As New Rectangle(New Point(0 - Owner.ZeroPoint.X, 0 - Owner.ZeroPoint.Y), Owner.CanvasSize)

                ' The shift is the push needed to clear the left or top edge, then limited by the
                ' room left before the right or bottom edge, so the right or bottom edge wins a
                ' conflict. For canvas x 0 to 500: outline -10 to 40 gives Min(10, 460) = 10,
                ' outline 480 to 520 gives Min(0, -20) = -20, and outline -10 to 510 gives Min(10,
                ' -10) = -10.
                OutOfArreaDiff.X += Math.Max(0, rcAppWorkspace.Left - ObjectAndSnapped.WrappedRotatedOutlineRect.Left)
                OutOfArreaDiff.Y += Math.Max(0, rcAppWorkspace.Top - ObjectAndSnapped.WrappedRotatedOutlineRect.Top)
                OutOfArreaDiff.X = Math.Min(OutOfArreaDiff.X, rcAppWorkspace.Right - ObjectAndSnapped.WrappedRotatedOutlineRect.Right)
                OutOfArreaDiff.Y = Math.Min(OutOfArreaDiff.Y, rcAppWorkspace.Bottom - ObjectAndSnapped.WrappedRotatedOutlineRect.Bottom)

                ' The correction moves the rotate point, which shifts the whole object without
                ' changing its angle.
                If OutOfArreaDiff <> PointF.Empty Then ObjectAndSnapped.RotatePoint = New PointF(ObjectAndSnapped.RotatePoint.X + OutOfArreaDiff.X, ObjectAndSnapped.RotatePoint.Y + OutOfArreaDiff.Y)
            End If
        End If

        Return ObjectAndSnapped
    End Function

    ''' <summary>
    ''' For actions other than Rotate, or with an empty SnapingAngles list, the proposal is returned
    ''' unchanged.
    ''' </summary>
    Protected Overridable Function GetSnaping(ByVal idea As CoreBase, ByVal rotatedAction As Action, Optional ByVal actionRaisedByKey As Boolean = False) As CoreBase
        If rotatedAction = Action.Rotate AndAlso SnapingAngles.Count > 0 Then
            ' Tolerance in degrees: a normalized angle within 5 of a snap angle is set to that
            ' angle.
            Dim SnapDiff As Single = 5
            Dim NewNormalizedAngle As Single = idea.Angle Mod 360
            If NewNormalizedAngle < 0 Then NewNormalizedAngle += 360

            For Each Snap As Single In SnapingAngles
                ' The second test handles snapping across 0/360. Normalized 358 with snap 0 gives
                ' Abs((358 - 0 - 360) Mod 360) = 2, so Angle is reduced by 358. An angle of 92
                ' with snap 90 is reduced by 2.
                If Math.Abs(NewNormalizedAngle - Snap) <= SnapDiff OrElse Math.Abs((NewNormalizedAngle - Snap - 360) Mod 360) <= SnapDiff Then
                    ' Adjusting by the difference keeps full turns: an Angle of 718 (normalized
                    ' 358) snapped to 0 becomes 360.
                    idea.Angle += Snap - NewNormalizedAngle
                End If
            Next
        End If
        Return idea
    End Function

    ''' <summary>
    ''' Merges one object's correction into the shared table, keeping per component the value with
    ''' the largest magnitude. If object A needs X +10 and object B needs X -3, the X entry stays
    ''' 10. Entries are created on first use with zero values.
    ''' </summary>
    Protected Overridable Sub SetCooperatedDiffInfo(ByVal NewCore As CoreBase, ByVal CorrectedCore As CoreBase)
        With CooperatedDiffInfo
            If Not .Contains(DiffInfoKey_RotatePoint) Then .Add(DiffInfoKey_RotatePoint, PointF.Empty)
            Dim AktLargestRotDiff As PointF
            If Not .Contains(DiffInfoKey_Angle) Then .Add(DiffInfoKey_Angle, New Single)

            AktLargestRotDiff = DirectCast(.Item(DiffInfoKey_RotatePoint), PointF)


            If Math.Abs(CorrectedCore.RotatePointX - NewCore.RotatePointX) > Math.Abs(AktLargestRotDiff.X) Then AktLargestRotDiff.X = (CorrectedCore.RotatePointX - NewCore.RotatePointX)
            If Math.Abs(CorrectedCore.RotatePointY - NewCore.RotatePointY) > Math.Abs(AktLargestRotDiff.Y) Then AktLargestRotDiff.Y = (CorrectedCore.RotatePointY - NewCore.RotatePointY)

            .Item(DiffInfoKey_RotatePoint) = AktLargestRotDiff

            If Math.Abs(CorrectedCore.Angle - NewCore.Angle) > Math.Abs(CSng(.Item(DiffInfoKey_Angle))) Then .Item(DiffInfoKey_Angle) = (CorrectedCore.Angle - NewCore.Angle)

        End With
    End Sub

#End Region

    ''' <summary>
    ''' Wenn der Owner des Objekts nicht zulässig angeordnet ist, wird dies korrigiert
    ''' </summary>
    Private Sub CorrectPositionIfInvalidCollision()

        ' Used when the object joins a workspace. In demarcation mode the current geometry is
        ' corrected as a key-triggered move and committed, which pulls the object inside the
        ' canvas.
        If Owner IsNot Nothing AndAlso Owner.CollisionBehavior = CollisionBehaviors.Demarcation Then
            Dim CorrectCoreData As CoreBase = GetCorrectedOutOfArreaGeometry(DirectCast(CoreData.Clone(), CoreBase), Action.MoveAll, True)
            CoreData.UpdateValues(CorrectCoreData)
        End If

    End Sub

#End Region

#Region " IDisposable Support "
    Private _disposedValue As Boolean ' Für Erkennung redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the disposed flag is recorded; later calls find it set and do nothing further.
        If Not Me.DisposedValue Then
            Me._disposedValue = True
        End If
    End Sub

    Protected ReadOnly Property DisposedValue As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie unten in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this instance after disposal.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Geometry model shared by an object and its proposals. It holds the angle, leaves the rotate
    ''' point and paths to subclasses, and caches derived paths and bounds in numbered slots until a
    ''' change flushes them. Changes are signalled through start/finish events plus angle, location
    ''' and size events.
    ''' </summary>
    Public MustInherit Class CoreBase
        Implements ICloneable

        Private _Angle As Single
        ''' <summary>
        ''' Bit mask in which bit n set means slot n of CachedValueArray holds a valid value.
        ''' </summary>
        Private ValidCache As Integer
        ''' <summary>
        ''' A fixed set of 32 slots, whose indices are handed out per type by ReserveCacheItem.
        ''' </summary>
        Private CachedValueArray(31) As Object
        ''' <summary>
        ''' While False, start and finish events are suppressed; angle, location and size events
        ''' still fire.
        ''' </summary>
        Private RaisePropertyChangedEvent As Boolean = True

        Public MustOverride ReadOnly Property RotatedOutlineObjPath As Drawing2D.GraphicsPath
        Public MustOverride Property RotatePoint As PointF
        Protected MustOverride Function GetObjPathInternal() As Drawing2D.GraphicsPath

        ''' <summary>
        ''' Holds, per type, the number of cache slots that type itself reserved, excluding its base
        ''' types.
        ''' </summary>
        Protected Shared CacheItemCount As New ListDictionary
        ''' <summary>
        ''' The base type reserves the first slots in declaration order: 0, 1 and 2.
        ''' </summary>
        Protected Shared ReadOnly CacheItemWrappedRotatedOutlineRect As Integer = ReserveCacheItem(GetType(CoreBase))
        Protected Shared ReadOnly CacheItemRotatedObjPath As Integer = ReserveCacheItem(GetType(CoreBase))
        Protected Shared ReadOnly CacheItemRotatedOutlineObjPath As Integer = ReserveCacheItem(GetType(CoreBase))

        Public Overridable Property Angle As Single
            Get
                Return _Angle
            End Get
            Set(ByVal value As Single)
                ' Setting the current value has no effect and raises no events.
                If value <> Angle Then
                    ' NaN and infinity are rejected before any event fires, so the stored angle
                    ' stays finite.
                    If IsInvalidSingle(value) Then Throw New OverflowException("Ungültige Single-Wert für Angle: " & value.ToString() & " Aktueller Wert: " & Angle)
                    ' The start event fires before the change so listeners can still act on the
                    ' old geometry, for example redraw its old area. The finish call flushes the
                    ' cache because every rotated path depends on the angle.
                    RaiseStartPropertyChanged()
                    _Angle = value
                    OnFinishPropertyChanged(True)
                    OnAngleChanged()
                End If
            End Set
        End Property

        Public ReadOnly Property RotatedObjPath As Drawing2D.GraphicsPath
            Get
                ' Built from the subclass's unrotated path, rotated by Angle degrees around
                ' RotatePoint, then cached. The same GraphicsPath instance is returned on each
                ' call until the cache is flushed.
                If Not IsValidCachedVal(CacheItemRotatedObjPath) Then
                    Dim tmpPath As Drawing2D.GraphicsPath = GetObjPathInternal()
                    Dim tmpMatrix As New Drawing2D.Matrix
                    tmpMatrix.RotateAt(Angle, RotatePoint)
                    tmpPath.Transform(tmpMatrix)
                    CachedValue(CacheItemRotatedObjPath) = tmpPath
                End If
                Return DirectCast(CachedValue(CacheItemRotatedObjPath), Drawing2D.GraphicsPath)
            End Get
        End Property

        Public ReadOnly Property WrappedRotatedOutlineRect As RectangleF
            Get
                ' The outline path's bounds, cached in their own slot.
                If Not IsValidCachedVal(CacheItemWrappedRotatedOutlineRect) Then CachedValue(CacheItemWrappedRotatedOutlineRect) = RotatedOutlineObjPath.GetBounds()
                Return DirectCast(CachedValue(CacheItemWrappedRotatedOutlineRect), RectangleF)
            End Get
        End Property

        ''' <summary>
        ''' Setting one coordinate replaces RotatePoint as a whole through the subclass setter, so
        ''' any events that setter raises fire once per coordinate.
        ''' </summary>
        Public Property RotatePointX As Single
            Get
                Return RotatePoint.X
            End Get
            Set(ByVal value As Single)
                RotatePoint = New PointF(value, RotatePoint.Y)
            End Set
        End Property

        Public Property RotatePointY As Single
            Get
                Return RotatePoint.Y
            End Get
            Set(ByVal value As Single)
                RotatePoint = New PointF(RotatePoint.X, value)
            End Set
        End Property

        ''' <summary>
        ''' A type's slots follow all slots reserved by its base types. With CoreBase holding 3, a
        ''' direct subclass's first reservation returns 3 + 0 = 3 and its next one 4. Sibling
        ''' subclasses receive the same numbers, and each instance uses only the slots of its own
        ''' type chain.
        ''' </summary>
        Protected Shared Function ReserveCacheItem(ByVal Type As Type) As Integer
            Dim tmpResult As Integer = GetResevervedCacheItems(Type)
            If Not CacheItemCount.Contains(Type) Then
                CacheItemCount.Add(Type, 1)
            Else
                CacheItemCount(Type) += 1
            End If
            Return tmpResult
        End Function

        Private Shared Function GetResevervedCacheItems(ByVal Type As Type) As Integer
            If Type Is Nothing Then
                Return 0
            Else
                ' Sums the reserved counts of the type and each of its base types, stopping at
                ' Nothing above Object.
                Return CInt(If(CacheItemCount.Contains(Type), CacheItemCount(Type), 0) + GetResevervedCacheItems(Type.BaseType))
            End If
        End Function

        ''' <summary>
        ''' Clears both the validity mask and the stored objects, so each cached value is rebuilt on
        ''' its next access.
        ''' </summary>
        Public Sub FlushCache()
            ValidCache = 0
            Array.Clear(CachedValueArray, 0, CachedValueArray.Length)
        End Sub

        Public Function IsValidCachedVal(ByVal CacheItem As Integer) As Boolean
            ' Slot n corresponds to bit 2^n; slot 2, for example, tests the value 4.
            Return (ValidCache And CLng(2 ^ CacheItem)) <> 0
        End Function

        Protected Default Property CachedValue(ByVal CacheItem As Integer) As Object
            Get
                Return CachedValueArray(CacheItem)
            End Get
            Set(ByVal value As Object)
                ' CByte throws for indices outside 0 to 255, and the array further limits usable
                ' indices to 0 to 31.
                Dim tmpItem As Byte = CByte(CacheItem)
                CachedValueArray(tmpItem) = value
                ValidCache = CInt(ValidCache Or CLng(2 ^ tmpItem))
            End Set
        End Property

        Public Event AngleChanged As EventHandler
        Public Event LocationChanged As EventHandler
        Public Event SizeChanged As EventHandler
        Public Event StartPropertyChanged As EventHandler
        Public Event FinishPropertyChanged As EventHandler

        Protected Sub OnAngleChanged()
            RaiseEvent AngleChanged(Me, New EventArgs)
        End Sub

        Protected Sub OnLocationChanged()
            RaiseEvent LocationChanged(Me, New EventArgs)
        End Sub

        Protected Sub OnSizeChanged()
            RaiseEvent SizeChanged(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' Both start and finish are gated by RaisePropertyChangedEvent, which lets UpdateValues
        ''' bundle many property changes into one pair.
        ''' </summary>
        Protected Sub RaiseStartPropertyChanged()
            If RaisePropertyChangedEvent Then
                RaiseEvent StartPropertyChanged(Me, New EventArgs)
            End If
        End Sub

        ''' <summary>
        ''' UpdateValues passes False because it has just copied a valid cache that must survive the
        ''' finish call.
        ''' </summary>
        Protected Sub OnFinishPropertyChanged(Optional ByVal FlushCache As Boolean = True)
            If FlushCache Then Me.FlushCache()
            If RaisePropertyChangedEvent Then
                RaiseEvent FinishPropertyChanged(Me, New EventArgs)
            End If
        End Sub

        Public Sub DisanableRaisePropertyChanged()
            RaisePropertyChangedEvent = False
        End Sub

        Public Sub EnableRaisePropertyChanged()
            RaisePropertyChangedEvent = True
        End Sub

        ''' <summary>
        ''' Copies another instance's values into this one as a single change: one start event, a
        ''' per-property copy with start and finish suppressed, then one finish event. The runtime
        ''' types must match exactly, and when other.Equals(Me) is True nothing happens.
        ''' </summary>
        Public Overridable Sub UpdateValues(ByVal other As CoreBase)
            If Not other.Equals(Me) Then
                If Me.GetType IsNot other.GetType Then Throw New ArgumentException("Das Element kann nur mit anderen Werten versehen werden, wenn die Elemente vom gleichem Typ sind")
                RaiseStartPropertyChanged()
                DisanableRaisePropertyChanged()
                CloneValuesInternal(other)
                ' The cache is copied after CloneValuesInternal because each setter it calls
                ' flushes the cache. Array.Clone copies shallowly, so both instances then share
                ' the same cached path objects.
                ValidCache = other.ValidCache
                CachedValueArray = DirectCast(other.CachedValueArray.Clone(), Object())
                EnableRaisePropertyChanged()
                OnFinishPropertyChanged(False)
            End If
        End Sub

        ''' <summary>
        ''' Subclasses copy their own fields here and must call the base to copy Angle.
        ''' </summary>
        Protected Overridable Sub CloneValuesInternal(ByVal Other As CoreBase)
            Angle = Other.Angle
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Requires a public parameterless constructor on the runtime type. The clone gets
            ' values and cache through UpdateValues, and no handlers are attached to its events.
            Dim tmpClone As CoreBase = DirectCast(Activator.CreateInstance(Me.GetType), CoreBase)
            tmpClone.UpdateValues(Me)
            Return tmpClone
        End Function

        ''' <summary>
        ''' Performs the same polar rotation as SelectableObject.TransformedPoint, with a Single
        ''' angle, and is accessible throughout the assembly.
        ''' </summary>
        Protected Friend Shared Function TransformedPoint(ByVal RefPoint As PointF, ByVal RotatePoint As PointF, ByVal Angle As Single) As PointF
            Dim tmpRotatedPoint As PointF = New PointF(RefPoint.X - RotatePoint.X, RefPoint.Y - RotatePoint.Y)
            Dim tmpWinkel As Double = Math.Atan2(tmpRotatedPoint.Y, tmpRotatedPoint.X)
            Dim tmpAbstand As Double = Math.Sqrt(Math.Pow(tmpRotatedPoint.X, 2) + Math.Pow(tmpRotatedPoint.Y, 2))
            tmpWinkel += Math.PI / 180 * Angle
            Return New PointF(RotatePoint.X + CSng(Math.Cos(tmpWinkel) * tmpAbstand), RotatePoint.Y + CSng(Math.Sin(tmpWinkel) * tmpAbstand))
        End Function

        Protected Shared Function IsInvalidSingle(ByVal Val As Single) As Boolean
            Return Single.IsNaN(Val) OrElse Single.IsInfinity(Val)
        End Function
    End Class

    ''' <summary>
    ''' Pairs a proposed geometry with the action that produced it, so Object_KeyDown can correct
    ''' the proposal for that action before committing it.
    ''' </summary>
    Protected Class ActionCore
        Private _Action As Action
        Private _CoreData As CoreBase

        Public ReadOnly Property Action As Action
            Get
                Return _Action
            End Get
        End Property

        Public ReadOnly Property CoreData As CoreBase
            Get
                Return _CoreData
            End Get
        End Property

        Public Sub New(ByVal Action As Action, ByVal CoreData As CoreBase)
            _Action = Action
            _CoreData = CoreData
        End Sub
    End Class
End Class
End Namespace
