' Defines the selection collection and the event-argument and helper types nested in the workspace
' control. Mouse and drag arguments turn a pointer position into canvas coordinates by adding a
' transformation offset and dividing by the scale factor. They can then rotate that point into the
' unrotated frame of a given object. The selection collection keeps the selected objects, redraws
' the area of each object that changes, refreshes the workspace cursor and raises
' SelectedObjectsChanged, holding that event back while the owner has visual tasks suspended.
' RenderEventArgs prepares a Graphics with translation, scale, rotation and clip, RedrawRect
' computes pixel redraw areas, and RubberBandEventArgs tests object paths against a selection
' rectangle.
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class AppWorkspace
    Inherits ScrollableControl

#Region "EventArgs"


    ''' <summary>
    ''' Read-only record of a cursor request: the requesting object, whether the pointer is over it,
    ''' the cursor and its priority, all fixed by the constructor.
    ''' </summary>
    Public Class SelObjCursor
        Private _mouseCursor As Cursor
        Private _mouseOverObj As Boolean
        Private _ownerObj As ISelectableObject
        Private _priority As CursorPriority

        Public ReadOnly Property MouseCursor As Cursor
            Get
                Return _mouseCursor
            End Get
        End Property

        Public ReadOnly Property MouseOverObj As Boolean
            Get
                Return _mouseOverObj
            End Get
        End Property

        Public ReadOnly Property OwnerObj As ISelectableObject
            Get
                Return _ownerObj
            End Get
        End Property

        Public ReadOnly Property Priority As CursorPriority
            Get
                Return _priority
            End Get
        End Property

        Public Sub New(OwnerObj As ISelectableObject, MouseOverObj As Boolean, MouseCursor As Cursor, Priority As CursorPriority)

            Me._mouseCursor = MouseCursor
            Me._mouseOverObj = MouseOverObj
            Me._priority = Priority
            Me._ownerObj = OwnerObj
        End Sub
    End Class

    ''' <summary>
    ''' Extends a cursor request with an Action to run and a flag for whether the object was
    ''' selected when the request was made.
    ''' </summary>
    Public Class SelObjAction
        Inherits SelObjCursor

        Private _rotatedAction As Action
        Private _selectedAtRequest As Boolean

        Public ReadOnly Property RotatedAction As Action
            Get
                Return _rotatedAction
            End Get
        End Property

        Public ReadOnly Property SelectedAtRequest As Boolean
            Get
                Return _selectedAtRequest
            End Get
        End Property

        ''' <summary>
        ''' The parameter order differs from the base constructor because MouseOverObj moves to the
        ''' end as an optional parameter. Both optional flags default to True, so a four-argument
        ''' call means the pointer is over the object and the object is selected.
        ''' </summary>
        Public Sub New(OwnerObj As ISelectableObject,
                       RotatedAction As Action, MouseCursor As Cursor, Priority As CursorPriority,
                       Optional MouseOverObj As Boolean = True,
                       Optional SelectedAtRequest As Boolean = True)

            MyBase.New(OwnerObj, MouseOverObj, MouseCursor, Priority)

            Me._rotatedAction = RotatedAction
            Me._selectedAtRequest = SelectedAtRequest
        End Sub
    End Class
#End Region


    Partial Public Class SelectedSelectableObjectCollection
        Implements ICollection(Of ISelectableObject)

#Region "EventArgs"

#End Region

#Region "Standard - CollectionImplementierungen"
        ''' <summary>
        ''' An item that is already selected is ignored, with no redraw, event or cursor update.
        ''' AddInternal raises the change event, so the cursor update here comes after listeners
        ''' have run (or after the event has been deferred).
        ''' </summary>
        Public Overridable Sub Add(Item As ISelectableObject) Implements ICollection(Of ISelectableObject).Add
            If Not Contains(Item) Then
                AddInternal(Item)
                UpdateWorkspaceMouseCursor()
            End If
        End Sub

        Public Overridable Sub AddRange(Items As IEnumerable(Of ISelectableObject))
            ' Items.Count is the LINQ extension, so a lazy sequence is enumerated once here and
            ' again in the loop. An empty sequence returns without suspending the owner or raising
            ' anything.
            If Items.Count > 0 Then
                ' While visual tasks are suspended, each AddInternal call only sets the
                ' deferred-event flag, because RaiseSelectedObjectsChanged raises only when
                ' HandleVisualTasks is True.
                Owner.SuspendVisualTasks()
                For Each Item In Items
                    If Not Contains(Item) Then
                        AddInternal(Item)
                    End If
                Next
                Owner.ResumeVisualTasks(True)
                UpdateWorkspaceMouseCursor()
                ' This is raised after the resume even when every item was already selected and
                ' nothing changed.
                RaiseSelectedObjectsChanged()
            End If
        End Sub

        Public Sub Clear() Implements ICollection(Of ISelectableObject).Clear
            If Count > 0 Then
                ' Removes the current first element on each pass instead of using For Each, so the
                ' set is never changed while it is being enumerated. Each removal shrinks the set,
                ' so the loop ends. Each pass redraws that object's area but suppresses the
                ' per-item event, and one event follows after the loop.
                While InnerHash.Count > 0
                    RemoveInternal(InnerHash.First, False)
                End While
                RaiseSelectedObjectsChanged()
                UpdateWorkspaceMouseCursor()
            End If
        End Sub

        Public Function Contains(Item As ISelectableObject) As Boolean Implements ICollection(Of ISelectableObject).Contains
            Return InnerHash.Contains(Item)
        End Function

        Public Sub CopyTo(array() As ISelectableObject, arrayIndex As Integer) Implements ICollection(Of ISelectableObject).CopyTo
            InnerHash.CopyTo(array, arrayIndex)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ISelectableObject) Implements IEnumerable(Of ISelectableObject).GetEnumerator
            Return InnerHash.GetEnumerator
        End Function

        Public Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return InnerHash.GetEnumerator
        End Function

        ''' <summary>
        ''' Returns False with no redraw, event or cursor change when the item is not selected.
        ''' </summary>
        Public Overridable Function Remove(item As ISelectableObject) As Boolean Implements ICollection(Of ISelectableObject).Remove
            If Contains(item) Then
                RemoveInternal(item, True)
                UpdateWorkspaceMouseCursor()
                Return True
            End If

            Return False
        End Function

        Public Overridable Sub RemoveRange(items As IEnumerable(Of ISelectableObject))
            If items.Count > 0 Then
                ' HandleVisualTasks is False when visual tasks are already suspended, so the
                ' suspension belongs to the caller. In that case this method neither suspends nor
                ' resumes, and the event on the following lines is only recorded as deferred.
                Dim ExternalHandleVisualTasks As Boolean = Not Owner.HandleVisualTasks
                If Not ExternalHandleVisualTasks Then Owner.SuspendVisualTasks()
                For Each item In items
                    ' There is no Contains check, so items that are not selected still reach
                    ' RemoveInternal and have their DrawRect redrawn.
                    RemoveInternal(item, False)
                Next
                If Not ExternalHandleVisualTasks Then Owner.ResumeVisualTasks(True)
                RaiseSelectedObjectsChanged()
                UpdateWorkspaceMouseCursor()
            End If
        End Sub

        Public Function ToArray() As ISelectableObject()
            Return InnerHash.ToArray
        End Function

        ''' <summary>
        ''' Called after every membership change so that the workspace can choose a cursor that
        ''' matches the new selection.
        ''' </summary>
        Private Sub UpdateWorkspaceMouseCursor()
            Owner.UpdateMouseCursor()

        End Sub


        ''' <summary>
        ''' Does not check for duplicates; the public callers test Contains first. The item's area
        ''' is redrawn before listeners are notified.
        ''' </summary>
        Protected Sub AddInternal(Item As ISelectableObject)
            InnerHash.Add(Item)
            Owner.Redraw(Item.DrawRect)
            RaiseSelectedObjectsChanged()
        End Sub


        ''' <summary>
        ''' Bulk callers pass False and raise a single event themselves after all removals.
        ''' </summary>
        Protected Sub RemoveInternal(Item As ISelectableObject, Optional RaiseSelObjChanged As Boolean = True)
            InnerHash.Remove(Item)
            Owner.Redraw(Item.DrawRect)
            If RaiseSelObjChanged Then RaiseSelectedObjectsChanged()
        End Sub
#End Region

#Region "Sonderanpassungen Suspend..."
        ''' <summary>
        ''' Mirrors the owner's state: False means visual tasks are suspended and change events are
        ''' deferred.
        ''' </summary>
        Protected ReadOnly Property HandleVisualTasks As Boolean
            Get
                Return Owner.HandleVisualTasks
            End Get
        End Property

        ''' <summary>
        ''' Raises at most one deferred event, however many changes were suppressed. The flag is
        ''' cleared in both cases, so resuming with False drops a pending notification.
        ''' </summary>
        Protected Friend Sub ResumeVisualTasks(PerformVisualTasks As Boolean)
            If PerformVisualTasks Then
                If FlagSuspendedRaiseSelObjChanged Then RaiseSelectedObjectsChanged()
            End If
            FlagSuspendedRaiseSelObjChanged = False
        End Sub


#End Region


        Public Delegate Sub SelectedObjectsChangedEventHandler(sender As Object, e As EventArgs)

        Public Event SelectedObjectsChanged As SelectedObjectsChangedEventHandler

        ''' <summary>
        ''' While suspended, any number of changes collapse into the single flag that
        ''' ResumeVisualTasks checks.
        ''' </summary>
        Protected Sub RaiseSelectedObjectsChanged()
            If HandleVisualTasks Then
                RaiseEvent SelectedObjectsChanged(Me, New EventArgs)
            Else
                FlagSuspendedRaiseSelObjChanged = True
            End If
        End Sub


    End Class

#Region "EventArgs"


#Region "MouseBasic"

#Region "MouseBase"
    ''' <summary>
    ''' die Locationenigenschaft enthält die Location umgerechnet auf eine 'ReferenzObj'
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class ObjMouseEventBase
        Inherits EventArgs

        ''' <summary>
        ''' Pointer position in scaled canvas space, still in the canvas's rotated frame and not yet
        ''' turned into any object's frame.
        ''' </summary>
        Private _rotatedScaledLocation As PointF
        ''' <summary>
        ''' The same position divided by the scale factor, giving unscaled canvas units.
        ''' </summary>
        Private _rotatedLocation As PointF
        Private _scaleFactor As Single

        ''' <summary>
        ''' Gibt die umgerechnete Location des Clickdialogs zurück
        ''' </summary>
        ''' <param name="RelObj"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public ReadOnly Property Location(RelObj As ISelectableObject) As PointF
            Get
                ' Rotates the unscaled point by the object's negative angle around its
                ' RotatePoint, which undoes the object's rotation. Example: with angle 90 and
                ' rotate point (0,0), the stored point (0,10) becomes (10,0).
                Return TransformedPoint(_rotatedLocation, RelObj.RotatePoint, -RelObj.Angle)
            End Get
        End Property

        ''' <summary>
        ''' Handlers set this to mark the event as processed.
        ''' </summary>
        Public Property Handled As Boolean = False

        ''' <summary>
        ''' Gibt die umgerechnete skalierte Location des Mouseclickdialogs zurück
        ''' </summary>
        ''' <param name="RelObj"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ScaledLocation(RelObj As ISelectableObject) As PointF
            Get
                ' RotatePoint is in unscaled units, so it is multiplied by ScaleFactor to place it
                ' in the same scaled space as the stored point. Example: factor 2 and rotate point
                ' (10,10) give a centre of (20,20).
                Dim rp = RelObj.RotatePoint
                Return TransformedPoint(_rotatedScaledLocation, New PointF(rp.X * ScaleFactor, rp.Y * ScaleFactor), -RelObj.Angle)
            End Get
        End Property


        Public ReadOnly Property ScaleFactor As Single
            Get
                Return _scaleFactor
            End Get
        End Property

        Public ReadOnly Property RotatedLocation As PointF
            Get
                Return _rotatedLocation
            End Get
        End Property


        Public ReadOnly Property RotatedScaledLocation As PointF
            Get
                Return _rotatedScaledLocation
            End Get
        End Property


        ''' <summary>
        ''' Example: Location (100,50), Transformation (20,10) and ScaleFactor 2 store (120,60) as
        ''' the scaled point and (60,30) as the unscaled point. A ScaleFactor of 0 makes the Single
        ''' division give infinite or NaN components.
        ''' </summary>
        Public Sub New(Location As Point, ScaleFactor As Single, Transformation As PointF)
            MyBase.New()

            Me._scaleFactor = ScaleFactor

            Me._rotatedScaledLocation = New PointF(Location.X + Transformation.X, Location.Y + Transformation.Y)

            Me._rotatedLocation = New PointF(RotatedScaledLocation.X / ScaleFactor, RotatedScaledLocation.Y / ScaleFactor)
        End Sub

        ''' <summary>
        ''' Copy constructor for derived argument types, so they can be rebuilt from an existing
        ''' event without recomputing the coordinates.
        ''' </summary>
        Protected Sub New(Other As ObjMouseEventBase)
            MyBase.New()
            Me._scaleFactor = Other.ScaleFactor
            Me._rotatedScaledLocation = Other.RotatedScaledLocation
            Me._rotatedLocation = Other.RotatedLocation
        End Sub

        ''' <summary>
        ''' arbeitet sozusagen gegenläufig zu TranslateTransformation der Paint-Methode
        ''' </summary>
        ''' <param name="RefPoint"></param>
        ''' <param name="RotatePoint"></param>
        ''' <param name="Angle"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function TransformedPoint(RefPoint As PointF, RotatePoint As PointF, Angle As Single) As PointF
            ' Converts the offset from the rotate point to polar form, adds Angle in degrees, and
            ' converts back. Example: RefPoint (10,0), RotatePoint (0,0) and Angle 90 give radius
            ' 10 and angle pi/2, so the result is about (0,10). A point equal to the rotate point
            ' has radius 0 and comes back unchanged.
            Dim _relRefPoint As New PointF(RefPoint.X - RotatePoint.X,
                                              RefPoint.Y - RotatePoint.Y)
            '       wie groß ist der Radius?
            Dim aRadiant = Math.Atan2(_relRefPoint.Y, _relRefPoint.X)
            Dim aRadius = Math.Sqrt(_relRefPoint.X ^ 2 + _relRefPoint.Y ^ 2)

            ' Converts degrees to radians. With the Y axis pointing down, a positive angle turns
            ' clockwise on screen.
            aRadiant += Math.PI / 180 * Angle

            Dim aResultPoint As New PointF(RotatePoint.X + CSng(Math.Cos(aRadiant) * aRadius),
                                                 RotatePoint.Y + CSng(Math.Sin(aRadiant) * aRadius))
            Return aResultPoint
        End Function
    End Class
#End Region


    ''' <summary>
    ''' die mouse-basierten EventArts bieten  angepasste Munspot- und Scaled-Location an
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ObjMouseEventArgs
        Inherits ObjMouseEventBase

        Private _button As MouseButtons
        Private _clicks As Integer
        Private _delta As Integer

        Public ReadOnly Property Button As MouseButtons
            Get
                Return _button
            End Get
        End Property

        Public ReadOnly Property Clicks As Integer
            Get
                Return _clicks
            End Get
        End Property

        Public ReadOnly Property Delta As Integer
            Get
                Return _delta
            End Get
        End Property

        ''' <summary>
        ''' Copies the button, click count and wheel delta from the WinForms event. The position
        ''' goes through the base conversion.
        ''' </summary>
        Public Sub New(e As MouseEventArgs, ScaleFactor As Single, Transformation As PointF)
            MyBase.New(e.Location, ScaleFactor, Transformation)
            Me._button = e.Button
            Me._clicks = e.Clicks
            Me._delta = e.Delta
        End Sub

        Protected Sub New(Other As ObjMouseEventArgs)
            MyBase.New(Other)
            Me._button = Other.Button
            Me._clicks = Other.Clicks
            Me._delta = Other.Delta
        End Sub
    End Class
#End Region

#Region "MouseCooperatedAction"
    Public Class CooperatedObjMouseEventArgs
        Inherits ObjMouseEventArgs

        Private _mouseOverObj As Boolean
        Private _mouseOverSelObj As Boolean
        Private _objAction As SelObjAction

        ''' <summary>
        ''' ObjAction is never Nothing, because the public constructors reject it and the copy
        ''' constructor takes it from an instance that has already been checked. OwnerObj inside it
        ''' can still be Nothing.
        ''' </summary>
        Public ReadOnly Property CommanderObj As ISelectableObject
            Get
                Return ObjAction.OwnerObj
            End Get
        End Property
        Public ReadOnly Property ObjAction As SelObjAction
            Get
                Return _objAction
            End Get
        End Property


        ''' <summary>
        ''' für Movinginfos eines Objs nach außerhalb der Appworkspace-Klasse
        ''' </summary>
        ''' <param name="e"></param>
        ''' <param name="ScaleFactor"></param>
        ''' <param name="Transformation"></param>
        ''' <param name="ObjAction"></param>
        ''' <remarks></remarks>
        Public Sub New(e As MouseEventArgs, ScaleFactor As Single, Transformation As PointF,
                       ObjAction As SelObjAction)
            MyBase.New(e, ScaleFactor, Transformation)

            ' The check runs after the base constructor has already converted the coordinates, so
            ' a Nothing action still throws before the object is returned.
            If ObjAction Is Nothing Then
                Throw New ArgumentException("ObjAction darf nicht null sein. Stattdessen bitte Standardinformationen übergeben.")
            End If

            Me._objAction = ObjAction
        End Sub

        Public Sub New(e As ObjMouseEventArgs,
                       ObjAction As SelObjAction)
            MyBase.New(e)
            If ObjAction Is Nothing Then
                Throw New ArgumentException("ObjAction darf nicht null sein. Stattdessen bitte Standardinformationen übergeben.")
            End If

            Me._objAction = ObjAction

        End Sub


        ''' <summary>
        ''' Copies the action reference along with the location data, so derived arguments keep the
        ''' same commander.
        ''' </summary>
        Protected Sub New(other As CooperatedObjMouseEventArgs)
            MyBase.New(other)

            Me._objAction = other.ObjAction
        End Sub

    End Class

    Public Class CooperatedContextMenuEventArgs
        Inherits CooperatedObjMouseEventArgs

        ''' <summary>
        ''' Starts as an empty MenuData, so ContextMenuData is never Nothing even when no data is
        ''' passed in.
        ''' </summary>
        Private _ContextMenuData As MenuData = New MenuData

        Public ReadOnly Property ContextMenuData As MenuData
            Get
                Return _ContextMenuData
            End Get
        End Property

        Public Sub New(e As MouseEventArgs, ScaleFactor As Single, Transformation As PointF,
                       ObjAction As SelObjAction, Optional ContextMenuData As MenuData = Nothing)
            MyBase.New(e, ScaleFactor, Transformation, ObjAction)
            SetContextMenuItems(ContextMenuData)
        End Sub

        ''' <summary>
        ''' Goes through the protected copy constructor, keeping the coordinates and ObjAction of
        ''' the cooperated event it wraps.
        ''' </summary>
        Public Sub New(e As CooperatedObjMouseEventArgs, Optional ContextMenuData As MenuData = Nothing)
            MyBase.New(e)
            SetContextMenuItems(ContextMenuData)
        End Sub

        ''' <summary>
        ''' A Nothing argument keeps the default empty menu data instead of clearing it.
        ''' </summary>
        Private Sub SetContextMenuItems(Data As MenuData)
            If Data IsNot Nothing Then _ContextMenuData = Data
        End Sub
    End Class


#End Region

#Region "MouseMessages"
    Public Class AppWorkspaceMouseEventArgs
        Inherits MouseEventArgs

        Private _ObjUnderMouse As ISelectableObject

        Public ReadOnly Property ObjUnderMouse As ISelectableObject
            Get
                Return _ObjUnderMouse
            End Get
        End Property

        ''' <summary>
        ''' MouseEventArgs has no copy constructor, so the base is rebuilt from its parts and the
        ''' object under the mouse is attached to it.
        ''' </summary>
        Public Sub New(Other As MouseEventArgs, ObjUnderMouse As ISelectableObject)
            MyBase.New(Other.Button, Other.Clicks, Other.X, Other.Y, Other.Delta)
            Me._ObjUnderMouse = ObjUnderMouse
        End Sub


    End Class

    Public Class ContextMenuEventArgs
        Inherits MouseEventArgs

        Private _MenuData As MenuData

        Public ReadOnly Property MenuData As MenuData
            Get
                Return _MenuData
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the mouse data in the same way and attaches the menu data passed in, which is
        ''' stored as given.
        ''' </summary>
        Public Sub New(MouseEventArgs As MouseEventArgs, MenuData As MenuData)
            MyBase.New(MouseEventArgs.Button, MouseEventArgs.Clicks, MouseEventArgs.X, MouseEventArgs.Y, MouseEventArgs.Delta)
            Me._MenuData = MenuData
        End Sub
    End Class


#End Region

#Region "MouseDrag"

    ''' <summary>
    ''' Drag counterpart of the mouse arguments: the same coordinate conversion plus the WinForms
    ''' drag data.
    ''' </summary>
    Public Class ObjDragEventArgs
        Inherits ObjMouseEventBase
        Private ReadOnly _allowedEffect As DragDropEffects
        Private ReadOnly _data As IDataObject
        Private _effect As DragDropEffects
        Private ReadOnly _keyState As Integer


        Public ReadOnly Property AllowedEffect As DragDropEffects
            Get
                Return _allowedEffect
            End Get
        End Property


        Public ReadOnly Property Data As IDataObject
            Get
                Return _data
            End Get
        End Property


        ''' <summary>
        ''' The only settable drag value, so handlers can report which drop effect they accept.
        ''' </summary>
        Public Property Effect As DragDropEffects
            Get
                Return _effect
            End Get
            Set(value As DragDropEffects)
                _effect = value
            End Set
        End Property


        Public ReadOnly Property KeyState As Integer
            Get
                Return _keyState
            End Get
        End Property


        Public Sub New(e As DragEventArgs, ScaleFactor As Single, Transformation As PointF)
            ' DragEventArgs reports X and Y in screen coordinates, and they are passed into the
            ' conversion unchanged.
            Me.New(New Point(e.X, e.Y), ScaleFactor, Transformation, e.Data, e.KeyState, e.AllowedEffect, e.Effect)

        End Sub

        Public Sub New(Location As Point, ScaleFactor As Single, Transformation As PointF,
                       data As IDataObject, keyState As Integer, allowedEffect As DragDropEffects, effect As DragDropEffects)
            MyBase.New(Location, ScaleFactor, Transformation)
            Me._data = data
            Me._keyState = keyState
            Me._allowedEffect = allowedEffect
            Me._effect = effect
        End Sub


        Protected Sub New(ByVal Other As ObjDragEventArgs)
            MyBase.New(Other)
            Me._data = Other.Data
            Me._keyState = Other.KeyState
            Me._allowedEffect = Other.AllowedEffect
            Me._effect = Other.Effect
        End Sub
    End Class
#End Region

#Region "MessageHandling"
    ''' <summary>
    ''' Nachrichten mit doppelten oder speziellen Charakteren
    ''' die gar nicht für Assemblies, welche die Workspace-componente zur Anzeigefläche nutzen,
    ''' an ausserassemblish registrierte events etc. veröffentlicht werden sollen
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ObjMessageArgs
        Private _Message As Object
        Private _MsgKey As String
        Private _Sender As Object
        Public Property Handled As Boolean = False
        Public ReadOnly Property Message As Object
            Get
                Return _Message
            End Get
        End Property

        Public ReadOnly Property MsgKey As String
            Get
                Return _MsgKey
            End Get
        End Property

        Public ReadOnly Property Sender As Object
            Get
                Return _Sender
            End Get
        End Property

        ''' <summary>
        ''' Messageobject, die für Workspace gedacht sind
        ''' </summary>
        ''' <param name="Sender"></param>
        ''' <param name="MsgKey"></param>
        ''' <param name="Message"></param>
        ''' <remarks></remarks>
        Public Sub New(Sender As Object, MsgKey As String, Message As Object)

            ' A key that is Nothing, empty or only whitespace is rejected. Sender and Message may
            ' be Nothing.
            If MsgKey Is Nothing OrElse MsgKey.Trim = "" Then Throw New ArgumentException("MsgKey darf nicht leer sein")

            Me._Sender = Sender
            Me._MsgKey = MsgKey
            Me._Message = Message

        End Sub
    End Class

#End Region

    Public Class CanvasLocationChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _ChangeByScaleFactorChanged As Boolean

        Public ReadOnly Property ChangeByScaleFactorChanged As Boolean
            Get
                Return _ChangeByScaleFactorChanged
            End Get
        End Property

        ''' <summary>
        ''' True when the canvas location change came from a change of scale factor.
        ''' </summary>
        Public Sub New(ChangeByScaleFactorChanged As Boolean)
            Me._ChangeByScaleFactorChanged = ChangeByScaleFactorChanged
        End Sub
    End Class

    Public Class FontChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _OldFont As Font
        Private ReadOnly _NewFont As Font

        ''' <summary>
        ''' DebuggerNonUserCode makes the debugger step over these trivial members.
        ''' </summary>
        <DebuggerNonUserCode>
        Public ReadOnly Property OldFont As Font
            Get
                Return _OldFont
            End Get
        End Property

        <DebuggerNonUserCode>
        Public ReadOnly Property NewFont As Font
            Get
                Return _NewFont
            End Get
        End Property

        <DebuggerNonUserCode>
        Public Sub New(OldFont As Font, NewFont As Font)
            Me._OldFont = OldFont
            Me._NewFont = NewFont
        End Sub
    End Class

    ''' <summary>
    ''' Carries the exception that occurred during rendering together with the Graphics that was in
    ''' use.
    ''' </summary>
    Public Class RenderErrorEventArgs
        Inherits EventArgs

        Private ReadOnly _Exception As Exception
        Private ReadOnly _Graphics As Graphics

        <DebuggerNonUserCode>
        Public ReadOnly Property Exception As Exception
            Get
                Return _Exception
            End Get
        End Property

        <DebuggerNonUserCode>
        Public ReadOnly Property Graphics As Graphics
            Get
                Return _Graphics
            End Get
        End Property

        <DebuggerNonUserCode>
        Public Sub New(Exception As Exception, Graphics As Graphics)
            Me._Exception = Exception
            Me._Graphics = Graphics
        End Sub
    End Class

    Public Class RubberBandEventArgs
        Implements IDisposable

        Private _rubberBandModus As RubberBandModie
        Private RotatedRubberBand As RectangleF
        Private canvasBitmap As Bitmap
        Private g As Graphics

        Public Property Handled As Boolean = False

        Public ReadOnly Property RubberBandModus As RubberBandModie
            Get
                Return _rubberBandModus
            End Get
        End Property

        Public Sub New(RubberBand As RectangleF, CanvasRectScaled As Rectangle, RubberBandModus As RubberBandModie)
            RotatedRubberBand = RubberBand
            ' The bitmap has the scaled canvas size and exists only to back a Graphics. A zero
            ' width or height makes the Bitmap constructor throw ArgumentException.
            canvasBitmap = New Bitmap(CanvasRectScaled.Width, CanvasRectScaled.Height)
            ' Region.IsEmpty needs a Graphics, which is why this one is kept for the lifetime of
            ' the arguments.
            g = Graphics.FromImage(canvasBitmap)
            _rubberBandModus = RubberBandModus
        End Sub

        ''' <summary>
        ''' Releases the Graphics before the bitmap it draws on.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            g.Dispose()
            canvasBitmap.Dispose()
        End Sub

        ''' <summary>
        ''' The result is a boxed Boolean. The test uses the Modus argument, not the stored
        ''' RubberBandModus.
        ''' </summary>
        Public Function RubberBandCoverObj(obj As ISelectableObject, RotatedobjPath As GraphicsPath, Modus As RubberBandModie) As Object
            ' In Intersect mode any overlap between the band and the object's path counts as a
            ' hit.
            If Modus = RubberBandModie.Intersect Then
                Using bandRegion As New Region(RotatedRubberBand)
                    bandRegion.Intersect(RotatedobjPath)
                    Return Not bandRegion.IsEmpty(g)
                End Using
            Else
                ' In the other modes the whole bounding box of the path must lie inside the band.
                ' A rotated object can fail this test even when its visible shape would fit
                ' inside.
                Return RotatedRubberBand.Contains(RotatedobjPath.GetBounds())
            End If
        End Function
    End Class

    Public Class RenderEventArgs
        Inherits EventArgs

        Private _autoRotate As Boolean = True
        Private _autoScale As Boolean = True
        Private _graphics As Graphics
        Private _IsThumbnail As Boolean
        Private _scaleFactor As PointF
        Private Angle As Single
        Private CanvasClip As RectangleF
        Private RotatePoint As PointF
        Private Translatation As PointF

        ''' <summary>
        ''' Setting either Auto flag rebuilds the whole transform, replacing any transform a handler
        ''' applied to Graphics.
        ''' </summary>
        Public Property AutoRotate As Boolean
            Get
                Return _autoRotate
            End Get
            Set(value As Boolean)
                _autoRotate = value
                SetTransformation()
            End Set
        End Property

        Public Property AutoScale As Boolean
            Get
                Return _autoScale
            End Get
            Set(value As Boolean)
                _autoScale = value
                SetTransformation()
            End Set
        End Property

        Public Property ClipCanvas As Boolean
            Get
                ' Graphics.Clip is reported in the current world space, so the transform is
                ' removed to compare device-space bounds with CanvasClip and then restored. The
                ' comparison is exact equality.
                Dim currentTransform As Matrix = Graphics.Transform
                Graphics.ResetTransform()
                Dim result As Boolean = Graphics.Clip.GetBounds(Graphics).Equals(CanvasClip)
                Graphics.Transform = currentTransform
                Return result
            End Get
            Set(value As Boolean)
                If value Then
                    ' SetClip applies the current transform to its rectangle, so it is cleared
                    ' first to keep the clip in device space. The restore keeps the matrix built
                    ' by SetTransformation.
                    Dim currentTransform As Matrix = Graphics.Transform
                    Graphics.ResetTransform()
                    Graphics.SetClip(CanvasClip)
                    Graphics.Transform = currentTransform
                Else
                    Graphics.ResetClip()
                End If
            End Set
        End Property

        Public ReadOnly Property Graphics As Graphics
            Get
                Return _graphics
            End Get
        End Property

        Public ReadOnly Property IsThumbnail As Boolean
            Get
                Return _IsThumbnail
            End Get
        End Property

        Public ReadOnly Property ScaleFactor As PointF
            Get
                Return _scaleFactor
            End Get
        End Property

        ''' <summary>
        ''' ScaleFacor holds X and Y factors separately.
        ''' </summary>
        Public Sub New(graphics As Graphics, ScaleFacor As PointF, Translatation As PointF, Angle As Single,
                       RotatePoint As PointF, CanvasClip As RectangleF, IsThumbnail As Boolean,
                       Optional AutoScale As Boolean = True, Optional AutoRotate As Boolean = True,
                       Optional ClipCanvas As Boolean = True)
            Me._graphics = graphics
            Me._scaleFactor = ScaleFacor
            Me._IsThumbnail = IsThumbnail
            Me.Angle = Angle
            Me.CanvasClip = CanvasClip
            Me.RotatePoint = RotatePoint
            Me.Translatation = Translatation
            Me._autoScale = AutoScale
            Me._autoRotate = AutoRotate
            ' The matrix is built first. The clip step saves and restores it, so the clip does not
            ' disturb it.
            SetTransformation()
            Me.ClipCanvas = ClipCanvas
        End Sub

        Private Sub SetTransformation()
            Dim transformMatrix As New Matrix
            ' Matrix operations prepend by default, so a point is rotated first, then scaled, then
            ' translated. Example: translation (10,20), scale 2, no rotation: the point (5,5) maps
            ' to (20,30).
            transformMatrix.Translate(Translatation.X, Translatation.Y)
            If AutoScale Then transformMatrix.Scale(ScaleFactor.X, ScaleFactor.Y)
            ' With scaling on, the rotation works in unscaled units around RotatePoint. Without
            ' scaling, the centre is multiplied by the scale factors so the rotation still turns
            ' around the same spot on screen.
            If AutoRotate Then transformMatrix.RotateAt(Angle, If(AutoScale, RotatePoint, New PointF(RotatePoint.X * ScaleFactor.X, RotatePoint.Y * ScaleFactor.Y)))
            Graphics.Transform = transformMatrix
        End Sub
    End Class

    Public Class ThumbnailImageChangeEventArgs
        Inherits EventArgs

        Private ReadOnly _Pages As AppWorkspacePage()

        Public ReadOnly Property Pages As AppWorkspacePage()
            Get
                Return _Pages
            End Get
        End Property

        Public Sub New(Pages As AppWorkspacePage())
            Me._Pages = Pages
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Describes a redraw area as a rectangle in canvas units plus a padding in pixels that does
    ''' not scale and a minimum pixel size.
    ''' </summary>
    Public Class RedrawRect
        Public Property ScaleableRect As RectangleF
        Public Property FixedPadding As Padding
        Public Property MinSize As SizeF

        Public Sub New(ScaleableRect As RectangleF)
            Me.New(ScaleableRect, New Padding(0))
        End Sub

        Public Sub New(ScaleableRect As RectangleF, FixedPadding As Padding)
            Me.New(ScaleableRect, FixedPadding, New SizeF(0, 0))
        End Sub

        Public Sub New(ScaleableRect As RectangleF, FixedPadding As Padding, MinSize As SizeF)
            Me.ScaleableRect = ScaleableRect
            Me.FixedPadding = FixedPadding
            Me.MinSize = MinSize
        End Sub

        ''' <summary>
        ''' Padding is added after scaling, so it stays the same in pixels at any zoom. Example:
        ''' rect (10,10,4,4), factor 2, padding 1 on each side give (19,19,10,10). CInt throws
        ''' OverflowException for values outside the Integer range.
        ''' </summary>
        Public Overridable Function GetScaledRect(Scalefactor As Single) As RectangleF
            Dim scaledRect As New Rectangle(CInt(ScaleableRect.Left * Scalefactor - FixedPadding.Left),
                                            CInt(ScaleableRect.Top * Scalefactor - FixedPadding.Top),
                                            CInt(ScaleableRect.Width * Scalefactor + FixedPadding.Horizontal),
                                            CInt(ScaleableRect.Height * Scalefactor + FixedPadding.Vertical))
            ' A rectangle that is too small grows around its centre. Example: width 10 with
            ' MinSize width 16 moves X left by 3 and sets width 16. CInt rounds half to even, so
            ' an offset of 2.5 becomes 2.
            If scaledRect.Width < MinSize.Width Then
                scaledRect.X -= CInt((MinSize.Width - scaledRect.Width) / 2)
                scaledRect.Width = CInt(MinSize.Width)
            End If
            If scaledRect.Height < MinSize.Height Then
                scaledRect.Y -= CInt((MinSize.Height - scaledRect.Height) / 2)
                scaledRect.Height = CInt(MinSize.Height)
            End If
            ' The integer Rectangle widens to RectangleF here, so callers get whole-pixel bounds.
            Return scaledRect
        End Function
    End Class

    Partial Public Class TurboImageRenderer
        Implements IDisposable

        Private Const PeanutAbsDelta As Integer = 100
        Private Const MaxCopyCount As Integer = 4

        Private _Image As Image
        Private _OriginalImgPair As ImgPair
        Private Const _MaxCacheItems As UInteger = 4

#Region "Fusel"
        Private Const UsedResolution As Integer = 220
#End Region

#Region "Construction"
        Private disposedValue As Boolean

#End Region

    End Class

End Class
