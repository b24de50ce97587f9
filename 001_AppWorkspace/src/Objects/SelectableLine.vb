' Defines an abstract two-point line object whose geometry lives in the nested CoreLineBase, which
' stores unrotated start and end points and derives the rotated endpoints, length, endpoint angles
' and curvature radii through a value cache. The outer class turns Shift+arrow keys and drags of
' the two grab boxes into new core copies, lets the base class correct them, then clamps the
' dragged endpoint to the owner canvas and snaps the line direction to configured angles. While
' cooperating objects are dragged together, SetCooperatedDiffInfo records per-endpoint offsets
' that Object_MouseMove later adds to the temporary core. Undo/redo tracks the endpoints, packed
' into one RectangleF, and the pen; it is fed by core change events that are hooked up in
' InitializeUndoRedoInternal.
Imports System.Drawing.Drawing2D
Imports Action = AppWorkspace.AppWorkspace.Action

Namespace Objects
    Public MustInherit Class SelectableLine
        Inherits SelectableObjUndoable
        Implements IEndContainer

#Region "Variablen"
        ''' <summary>
        ''' Target directions in degrees for GetSnaping, compared with the line direction after the
        ''' object's Angle is subtracted; while the list is empty, endpoint drags are not snapped at
        ''' all.
        ''' </summary>
        Private _SnapingStartEndPointAngles As New List(Of Single)
#End Region

#Region "Konstanten"
        ''' <summary>
        ''' Keys into CooperatedDiffInfo under which SetCooperatedDiffInfo stores one PointF offset
        ''' per endpoint and Object_MouseMove reads it back.
        ''' </summary>
        Protected Const DiffInfoKey_StartsidePoint As String = "StartsidePoint"
        Protected Const DiffInfoKey_EndsidePoint As String = "EndsidePoint"
        Protected Const MouseOverObjTolleranz As Single = 3
#End Region

#Region "Undo/Redo-Items"
        ''' <summary>
        ''' Endpoint undo item that misuses RectangleF as a container: Location holds the unrotated
        ''' start point and Width/Height hold the unrotated end point's X/Y, not a size (see
        ''' GetCoreDataObjectDimensions).
        ''' </summary>
        Protected URItemLinePen As UndoRedo.IUndoItem(Of Pen)
        Protected URItemEndpoints As UndoRedo.IUndoItem(Of RectangleF)
#End Region

#Region "Konstruktor"
        Protected Sub New()
            MyBase.New(False)
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Narrows the base CoreData to CoreLineBase through an implicit conversion, so every core
        ''' handed to this class must be a CoreLineBase or the getter fails.
        ''' </summary>
        Public Shadows ReadOnly Property CoreData As CoreLineBase
            Get
                Return MyBase.CoreData
            End Get
        End Property

        ''' <summary>
        ''' Works on rotated coordinates; setting one side also moves the rotate point, see
        ''' CoreLineBase.Endpoint.
        ''' </summary>
        Public Property Endpoint(Side As Objects.IEndContainer.Side) As PointF Implements IEndContainer.Endpoint
            Get
                Return CoreData.Endpoint(Side)
            End Get
            Set(value As PointF)
                CoreData.Endpoint(Side) = value
            End Set
        End Property

        Private ReadOnly Property EndpointAngle(Side As Objects.IEndContainer.Side) As Single Implements IEndContainer.EndpointAngle
            Get
                Return CoreData.EndpointsAngle(Side)
            End Get
        End Property

        Private ReadOnly Property EndpointRadiusOfCurvature(Side As Objects.IEndContainer.Side) As Single Implements IEndContainer.EndpointRadiusOfCurvature
            Get
                Return CoreData.EndpointsRadiusOfCurvature(Side)
            End Get
        End Property

        Public Property LinePen As Pen
            Get
                Return CoreData.LinePen
            End Get
            Set(value As Pen)
                CoreData.LinePen = value
            End Set
        End Property

        ''' <summary>
        ''' Box centred on the unrotated start point in scaled coordinates, e.g. start (10,20),
        ''' ScaleFactor 2, GrabRecSize 8 gives (16,36,8,8); because it is unrotated, RenderGrabBox
        ''' must enable AutoRotate.
        ''' </summary>
        Protected ReadOnly Property StartPointGrabBoxRect() As RectangleF
            Get
                Dim ret As New RectangleF(CoreData.UnrotatedEndpoint(IEndContainer.Side.Startside).X * ScaleFactor - GrabRecSize / 2,
                                          CoreData.UnrotatedEndpoint(IEndContainer.Side.Startside).Y * ScaleFactor - GrabRecSize / 2,
                                          GrabRecSize,
                                          GrabRecSize)
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' Same construction as StartPointGrabBoxRect, centred on the unrotated end point.
        ''' </summary>
        Protected ReadOnly Property EndPointGrabBoxRect() As RectangleF
            Get
                Dim ret As New RectangleF(CoreData.UnrotatedEndpoint(IEndContainer.Side.Endside).X * ScaleFactor - GrabRecSize / 2,
                                          CoreData.UnrotatedEndpoint(IEndContainer.Side.Endside).Y * ScaleFactor - GrabRecSize / 2,
                                          GrabRecSize,
                                          GrabRecSize)
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' Only the list instance is fixed; subclasses fill it to enable snapping.
        ''' </summary>
        Protected ReadOnly Property SnapingStartEndPointAngles As List(Of Single)
            Get
                Return _SnapingStartEndPointAngles
            End Get
        End Property

#End Region

#Region "Methoden"

#Region "überschriebene Methoden"

        ''' <summary>
        ''' Keys.Left..Keys.Down is the contiguous arrow-key range, so the test catches exactly the
        ''' four arrows; with Shift only the end point moves by Faktor, e.g. end (50,50), Faktor 1,
        ''' Shift+Up gives (50,49). Arrows without Shift and every other key go to the base handler.
        ''' </summary>
        Protected Overrides Function Object_KeyDownInternal(sender As Object, e As KeyEventArgs, Faktor As Single) As ActionCore
            If e.KeyCode >= Keys.Left AndAlso e.KeyCode <= Keys.Down Then
                If e.Shift Then
                    ' Works on a clone so the live core stays unchanged until the returned action
                    ' is applied.
                    Dim NewCoreData As CoreLineBase = CoreData.Clone
                    Select Case e.KeyCode
                        Case Keys.Up
                            NewCoreData.Endpoint(IEndContainer.Side.Endside) = New PointF(NewCoreData.Endpoint(IEndContainer.Side.Endside).X, NewCoreData.Endpoint(IEndContainer.Side.Endside).Y - Faktor)
                        Case Keys.Right
                            NewCoreData.Endpoint(IEndContainer.Side.Endside) = New PointF(NewCoreData.Endpoint(IEndContainer.Side.Endside).X + Faktor, NewCoreData.Endpoint(IEndContainer.Side.Endside).Y)
                        Case Keys.Down
                            NewCoreData.Endpoint(IEndContainer.Side.Endside) = New PointF(NewCoreData.Endpoint(IEndContainer.Side.Endside).X, NewCoreData.Endpoint(IEndContainer.Side.Endside).Y + Faktor)
                        Case Keys.Left
                            NewCoreData.Endpoint(IEndContainer.Side.Endside) = New PointF(NewCoreData.Endpoint(IEndContainer.Side.Endside).X - Faktor, NewCoreData.Endpoint(IEndContainer.Side.Endside).Y)
                    End Select
                    Return New ActionCore(Action.EndPoint, NewCoreData)
                End If
            End If
            Return MyBase.Object_KeyDownInternal(sender, e, Faktor)
        End Function

        Protected Overrides Sub Object_MouseMove(sender As Object, e As CooperatedObjMouseEventArgs)
            ' Only a selected object dragged with the left button and a real action takes part;
            ' for endpoint drags the offsets accumulated by SetCooperatedDiffInfo are added here
            ' before the base handles the move.
            If Selected AndAlso e.Button = Windows.Forms.MouseButtons.Left AndAlso e.ObjAction IsNot Nothing AndAlso e.ObjAction.RotatedAction <> Action.None Then
                Dim Core As CoreLineBase = TmpCoreData
                If e.ObjAction.RotatedAction = Action.StartPoint OrElse e.ObjAction.RotatedAction = Action.EndPoint Then
                    Dim DiffStartside As PointF = CooperatedDiffInfo(DiffInfoKey_StartsidePoint)
                    Dim DiffEndside As PointF = CooperatedDiffInfo(DiffInfoKey_EndsidePoint)

                    ' Each Endpoint setter recomputes the rotate point and both unrotated points,
                    ' so the start side is shifted first and the end side is then read with the
                    ' already updated geometry.
                    Core.Endpoint(IEndContainer.Side.Startside) = New PointF(Core.Endpoint(IEndContainer.Side.Startside).X + DiffStartside.X, Core.Endpoint(IEndContainer.Side.Startside).Y + DiffStartside.Y)
                    Core.Endpoint(IEndContainer.Side.Endside) = New PointF(Core.Endpoint(IEndContainer.Side.Endside).X + DiffEndside.X, Core.Endpoint(IEndContainer.Side.Endside).Y + DiffEndside.Y)
                    ' The angle offset is stored under the base class key DiffInfoKey_Angle, not
                    ' under this class's endpoint keys.
                    Core.Angle += DirectCast(CooperatedDiffInfo(DiffInfoKey_Angle), Single)
                    ' Written back explicitly so the changed core becomes the temporary state the
                    ' base MouseMove continues with.
                    TmpCoreData = Core
                End If
            End If
            MyBase.Object_MouseMove(sender, e)
        End Sub

        ''' <summary>
        ''' Base state loads first; both endpoints then go through SetUnrotatedEndpoints so a load
        ''' raises at most one location or size change. Keys must match SaveToXmlInternal.
        ''' </summary>
        Public Overrides Sub LoadFromXMLInternal(XmlHelperSource As SerXMLFileFormat)
            MyBase.LoadFromXMLInternal(XmlHelperSource)
            With XmlHelperSource
                CoreData.SetUnrotatedEndpoints(.GetPointF("StartPoint"), .GetPointF("EndPoint"))
                LinePen = .GetPen("LinePen")
            End With
        End Sub

        ''' <summary>
        ''' Writes unrotated coordinates, which LoadFromXMLInternal feeds back through
        ''' SetUnrotatedEndpoints.
        ''' </summary>
        Public Overrides Sub SaveToXmlInternal(XmlHelperTarget As SerXMLFileFormat)
            MyBase.SaveToXmlInternal(XmlHelperTarget)
            With XmlHelperTarget
                .SetPointF("StartPoint", CoreData.UnrotatedEndpoint(IEndContainer.Side.Startside))
                .SetPointF("EndPoint", CoreData.UnrotatedEndpoint(IEndContainer.Side.Endside))
                .SetPen("LinePen", LinePen)
            End With
        End Sub

        Protected Overrides Sub InitializeUndoRedoInternal()
            With URHelper
                ' The setter lambda unpacks the rectangle back into two points: Location is the
                ' start and (Width, Height) is the end.
                URItemEndpoints = .CreateURProperty(Of RectangleF)(GetCoreDataObjectDimensions,
                                                                   "Objekt verschieben",
                                                                   Sub(NewVal) CoreData.SetUnrotatedEndpoints(NewVal.Location, New PointF(NewVal.Width, NewVal.Height)),
                                                                   Nothing, True, False, True)
                URItemLinePen = .CreateURProperty(Of Pen)(LinePen,
                                                          "Linienfarbe",
                                                          Sub(newVal) LinePen = newVal, Nothing,
                                                          False, False, True)
            End With
            ' SetUnrotatedEndpoints raises either LocationChanged or SizeChanged and the
            ' UnrotatedEndpoint setter raises SizeChanged, so both events route to the same
            ' handler to catch every endpoint change.
            AddHandler CoreData.LinePenChanged, AddressOf CheckForChanges_LinePen
            AddHandler CoreData.LocationChanged, AddressOf HandleEndpointsChanged
            AddHandler CoreData.SizeChanged, AddressOf HandleEndpointsChanged
            ' The undo items above exist before the base initialisation runs.
            MyBase.InitializeUndoRedoInternal()
        End Sub

        Private Sub HandleEndpointsChanged(sender As Object, e As EventArgs)
            CheckForChanges(URItemEndpoints, GetCoreDataObjectDimensions)
        End Sub

        Private Function GetCoreDataObjectDimensions() As RectangleF
            ' New SizeF(PointF) copies X and Y into Width and Height, e.g. start (1,2), end (5,7)
            ' gives X=1, Y=2, Width=5, Height=7; Width is the end X, not the line length.
            Dim tmp As New RectangleF(CoreData.UnrotatedEndpoint(IEndContainer.Side.Startside), New SizeF(CoreData.UnrotatedEndpoint(IEndContainer.Side.Endside)))
            Return tmp
        End Function

        Protected Overrides Sub CutAutoSyncMouseUp()
            MyBase.CutAutoSyncMouseUp()
            ' The endpoint undo item also receives the cut on mouse up, alongside whatever the
            ' base does for its own items.
            URItemEndpoints.CutAutoSyncValue()
        End Sub

        ''' <summary>
        ''' Intentionally empty: a line shows only its two endpoint grab boxes, no surrounding
        ''' strip.
        ''' </summary>
        Public Overrides Sub RenderSurroundingGrabStrip(e As RenderEventArgs)
        End Sub

        Public Overrides Sub RenderGrabBox(e As RenderEventArgs)
            ' The grab box rectangles are in unrotated coordinates, so the graphics must apply the
            ' object's rotation.
            e.AutoRotate = True
            DrawStyledGrabBox(e.Graphics, StartPointGrabBoxRect)
            DrawStyledGrabBox(e.Graphics, EndPointGrabBoxRect)
        End Sub

        Public Overrides Sub RenderObject(e As RenderEventArgs)
            ' RotatedObjPath already contains the rotation, so auto-rotation must stay off or the
            ' line would be rotated twice.
            e.AutoRotate = False
            e.Graphics.DrawPath(LinePen, RotatedObjPath)
        End Sub

        ''' <summary>
        ''' After the base result, only the dragged endpoint is shifted by RotatedDiff, e.g. start
        ''' (10,10) with diff (3,-2) becomes (13,8); all other actions keep the base geometry.
        ''' </summary>
        Protected Overrides Function GetNewCoreBase(RotatedDiff As PointF, RotatedAction As Action, ComanderObjRotatePoint As PointF) As CoreBase
            Dim ret As CoreLineBase = MyBase.GetNewCoreBase(RotatedDiff, RotatedAction, ComanderObjRotatePoint)
            Select Case RotatedAction
                Case Action.StartPoint
                    ret.Endpoint(IEndContainer.Side.Startside) = New PointF(ret.Endpoint(IEndContainer.Side.Startside).X + RotatedDiff.X, ret.Endpoint(IEndContainer.Side.Startside).Y + RotatedDiff.Y)
                Case Action.EndPoint
                    ret.Endpoint(IEndContainer.Side.Endside) = New PointF(ret.Endpoint(IEndContainer.Side.Endside).X + RotatedDiff.X, ret.Endpoint(IEndContainer.Side.Endside).Y + RotatedDiff.Y)
            End Select
            Return ret
        End Function

        ''' <summary>
        ''' For each endpoint, rotates the corrected core's point about its rotate point by the
        ''' angle gap between the new and corrected cores and measures how far the new core's point
        ''' lies from it; per coordinate, the offset with the largest magnitude seen so far is kept.
        ''' E.g. stored X offset 2 and a new one of -3 gives -3, because |-3| &gt; |2|.
        ''' </summary>
        Protected Overrides Sub SetCooperatedDiffInfo(NewCore As CoreBase, CorrectedCore As CoreBase)
            Dim New_Core As CoreLineBase = NewCore
            Dim Corrected_Core As CoreLineBase = CorrectedCore

            With CooperatedDiffInfo
                ' Entries start as PointF.Empty (0,0), so the first real offset always replaces
                ' them unless it is also zero.
                If Not .Contains(DiffInfoKey_StartsidePoint) Then .Add(DiffInfoKey_StartsidePoint, PointF.Empty)
                If Not .Contains(DiffInfoKey_EndsidePoint) Then .Add(DiffInfoKey_EndsidePoint, PointF.Empty)

                Dim DiffStartsidePoint As PointF = .Item(DiffInfoKey_StartsidePoint)
                Dim DiffEndsidePoint As PointF = .Item(DiffInfoKey_EndsidePoint)
                Dim TransformedPointBeforePositionCorrection As PointF = TransformedPoint(Corrected_Core.Endpoint(IEndContainer.Side.Startside), Corrected_Core.RotatePoint, New_Core.Angle - Corrected_Core.Angle)
                Dim TransformedPointBeforeMovementCorrection As PointF = TransformedPoint(Corrected_Core.Endpoint(IEndContainer.Side.Endside), Corrected_Core.RotatePoint, New_Core.Angle - Corrected_Core.Angle)

                'Teste Startpoint-Beziehung
                If Math.Abs(TransformedPointBeforePositionCorrection.X - New_Core.Endpoint(IEndContainer.Side.Startside).X) > Math.Abs(DiffStartsidePoint.X) Then DiffStartsidePoint.X = TransformedPointBeforePositionCorrection.X - New_Core.Endpoint(IEndContainer.Side.Startside).X
                If Math.Abs(TransformedPointBeforePositionCorrection.Y - New_Core.Endpoint(IEndContainer.Side.Startside).Y) > Math.Abs(DiffStartsidePoint.Y) Then DiffStartsidePoint.Y = TransformedPointBeforePositionCorrection.Y - New_Core.Endpoint(IEndContainer.Side.Startside).Y

                'Teste Endpoint-Beziehung
                If Math.Abs(TransformedPointBeforeMovementCorrection.X - New_Core.Endpoint(IEndContainer.Side.Endside).X) > Math.Abs(DiffEndsidePoint.X) Then DiffEndsidePoint.X = TransformedPointBeforeMovementCorrection.X - New_Core.Endpoint(IEndContainer.Side.Endside).X
                If Math.Abs(TransformedPointBeforeMovementCorrection.Y - New_Core.Endpoint(IEndContainer.Side.Endside).Y) > Math.Abs(DiffEndsidePoint.Y) Then DiffEndsidePoint.Y = TransformedPointBeforeMovementCorrection.Y - New_Core.Endpoint(IEndContainer.Side.Endside).Y

                .Item(DiffInfoKey_StartsidePoint) = DiffStartsidePoint
                .Item(DiffInfoKey_EndsidePoint) = DiffEndsidePoint
            End With

            MyBase.SetCooperatedDiffInfo(NewCore, CorrectedCore)
        End Sub

        ''' <summary>
        ''' The base correction runs first; then, under Demarcation, only the dragged endpoint is
        ''' clamped to the canvas. E.g. ZeroPoint (10,20) and CanvasSize 100x50 give borders -10..90
        ''' by -20..30, so a point (95,-25) becomes (90,-20).
        ''' </summary>
        Protected Overrides Function GetCorrectedOutOfArreaGeometry(ByVal Idea As CoreBase, ByVal RotatedAction As Action, Optional ByVal ActionRaisedByKey As Boolean = False) As CoreBase
            Dim Ret As CoreLineBase = MyBase.GetCorrectedOutOfArreaGeometry(Idea, RotatedAction, ActionRaisedByKey)
            With Ret
                If Owner IsNot Nothing AndAlso Owner.CollisionBehavior = CollisionBehaviors.Demarcation Then
                    ' Rectangle.Right and Bottom are X+Width and Y+Height, so points on those
                    ' edges are still accepted.
                    Dim OwnerBorders As New Rectangle(New Point(-Owner.ZeroPoint.X, -Owner.ZeroPoint.Y), Owner.CanvasSize)
                    If RotatedAction = Action.StartPoint Then
                        Dim NewLoc As PointF = .Endpoint(IEndContainer.Side.Startside)
                        If NewLoc.X < OwnerBorders.Left Then NewLoc.X = OwnerBorders.Left
                        If NewLoc.Y < OwnerBorders.Top Then NewLoc.Y = OwnerBorders.Top
                        If NewLoc.X > OwnerBorders.Right Then NewLoc.X = OwnerBorders.Right
                        If NewLoc.Y > OwnerBorders.Bottom Then NewLoc.Y = OwnerBorders.Bottom
                        .Endpoint(IEndContainer.Side.Startside) = NewLoc
                    ElseIf RotatedAction = Action.EndPoint Then
                        Dim NewLoc As PointF = .Endpoint(IEndContainer.Side.Endside)
                        If NewLoc.X < OwnerBorders.Left Then NewLoc.X = OwnerBorders.Left
                        If NewLoc.Y < OwnerBorders.Top Then NewLoc.Y = OwnerBorders.Top
                        If NewLoc.X > OwnerBorders.Right Then NewLoc.X = OwnerBorders.Right
                        If NewLoc.Y > OwnerBorders.Bottom Then NewLoc.Y = OwnerBorders.Bottom
                        .Endpoint(IEndContainer.Side.Endside) = NewLoc
                    End If
                End If
            End With
            Return Ret
        End Function

        ''' <summary>
        ''' Snaps only endpoint drags, rotating the moving endpoint about the fixed one onto a
        ''' target direction; the base snapping then runs on the result.
        ''' </summary>
        Protected Overrides Function GetSnaping(idea As CoreBase, rotatedAction As Action, Optional actionRaisedByKey As Boolean = False) As CoreBase
#Region "Fangbereich definieren und auf Fangbereich im allgemeinen testen"
            If (rotatedAction = Action.StartPoint OrElse rotatedAction = Action.EndPoint) AndAlso SnapingStartEndPointAngles.Count > 0 Then
                ' Six screen pixels expressed in model units, e.g. 3 units at ScaleFactor 2.
                Dim Radius As Single = 6 / ScaleFactor
                Dim CoreObj As CoreLineBase = idea
                ' Atan2 yields -180..180 degrees; adding 360 and subtracting the object's Angle
                ' before Mod 360 gives the direction relative to the object, e.g. raw -90 with
                ' Angle 0 gives 270.
                Dim dbl_ActualAngle As Double = (Rad_To_Deg(Math.Atan2(CoreObj.Endpoint(IEndContainer.Side.Endside).Y - CoreObj.Endpoint(IEndContainer.Side.Startside).Y, CoreObj.Endpoint(IEndContainer.Side.Endside).X - CoreObj.Endpoint(IEndContainer.Side.Startside).X)) + 360 - Angle) Mod 360
                ' Tolerance is the angle the capture radius subtends at the line length, so longer
                ' lines snap within a narrower angle, e.g. radius 6 and length 60 gives about 5.7
                ' degrees.
                Dim dbl_SnapingSensitivity As Double = Rad_To_Deg(Math.Atan2(Radius, CoreObj.Distance))
#End Region


                For Each SnapingItem As Single In SnapingStartEndPointAngles
                    ' The second test covers the wrap at 0/360: actual 359 against target 0 gives
                    ' |(359-0-360) Mod 360| = 1, which the first test would see as 359.
                    If Math.Abs(dbl_ActualAngle - SnapingItem) <= dbl_SnapingSensitivity OrElse Math.Abs((dbl_ActualAngle - SnapingItem - 360) Mod 360) <= dbl_SnapingSensitivity Then
                        If rotatedAction = Action.StartPoint Then
                            ' The end point is the pivot here, so the line length is kept while
                            ' only its direction changes.
                            CoreObj.Endpoint(IEndContainer.Side.Startside) = TransformedPoint(CoreObj.Endpoint(IEndContainer.Side.Startside), CoreObj.Endpoint(IEndContainer.Side.Endside), SnapingItem - dbl_ActualAngle)
                        Else
                            CoreObj.Endpoint(IEndContainer.Side.Endside) = TransformedPoint(CoreObj.Endpoint(IEndContainer.Side.Endside), CoreObj.Endpoint(IEndContainer.Side.Startside), SnapingItem - dbl_ActualAngle)
                        End If
                    End If
                Next
            End If
            Return MyBase.GetSnaping(idea, rotatedAction, actionRaisedByKey)
        End Function

        ''' <summary>
        ''' Precedence while selected: start box, then end box, then the body as MoveAll; an
        ''' unselected line reports only MoveAll with the default cursor and the lowest priority,
        ''' and a miss reports None.
        ''' </summary>
        Public Overrides Function GetAction(e As ObjMouseEventArgs) As SelObjAction
            Dim MouseOver As Boolean = MouseOverObj(e)
            Dim RotatedAction As Action
            Dim Cursor As Cursor = Cursors.Default
            Dim cp As CursorPriority = CursorPriority.Lowest
            Dim ScaledLoc As PointF = e.ScaledLocation(Me)
            If MouseOver Then
                If Selected Then
                    If StartPointGrabBoxRect.Contains(ScaledLoc) Then
                        RotatedAction = Action.StartPoint
                        Cursor = Cursors.Hand
                        cp = CursorPriority.High
                    ElseIf EndPointGrabBoxRect.Contains(ScaledLoc) Then
                        RotatedAction = Action.EndPoint
                        Cursor = Cursors.Hand
                        cp = CursorPriority.High
                    Else
                        RotatedAction = Action.MoveAll
                        Cursor = Cursors.SizeAll
                        cp = CursorPriority.Low
                    End If
                Else
                    RotatedAction = Action.MoveAll
                    Cursor = Cursors.Default
                End If
            Else
                RotatedAction = Action.None
                Cursor = Cursors.Default
            End If
            Return New SelObjAction(Me, RotatedAction, Cursor, cp, MouseOver, Selected)
        End Function

        ''' <summary>
        ''' A zero-length line can never be hit. A pen at least 6 screen pixels wide is hit-tested
        ''' on its own widened outline; a thinner line is widened to 6 screen pixels so it stays
        ''' clickable, e.g. at ScaleFactor 2 a 1-unit pen is tested as 3 units wide.
        ''' </summary>
        Protected Overrides Function MouseOverObj(e As ObjMouseEventBase) As Boolean
            If Endpoint(IEndContainer.Side.Startside) = Endpoint(IEndContainer.Side.Endside) Then
                Return False
            Else
                Dim ScaledPos As PointF = e.ScaledLocation(Me)
                Dim ObjPath As GraphicsPath
                If LinePen.Width >= 6 / ScaleFactor Then
                    ObjPath = CoreData.RotatedOutlineObjPath
                Else
                    ' A clone is widened so the path that is drawn stays untouched.
                    ObjPath = RotatedObjPath.Clone
                    Using WidenPen As New Pen(Brushes.Black, 6 / ScaleFactor)
                        ObjPath.Widen(WidenPen)
                    End Using
                End If
                ' The path is tested with the rotated location and the grab boxes with the scaled
                ' location, matching the coordinate spaces each is built in.
                Dim Hit As Boolean = ObjPath.IsVisible(e.RotatedLocation) OrElse StartPointGrabBoxRect.Contains(ScaledPos) OrElse EndPointGrabBoxRect.Contains(ScaledPos)
                ' Only the locally created clone is disposed; the outline path belongs to the
                ' core's cache and must stay alive.
                If LinePen.Width < 6 / ScaleFactor Then ObjPath.Dispose()
                Return Hit
            End If
        End Function

#End Region

#Region "Sonstige"
        ''' <summary>
        ''' Parameterless, yet attached to LinePenChanged through VB's relaxed delegate conversion;
        ''' pushes the current pen into the pen undo item.
        ''' </summary>
        Private Sub CheckForChanges_LinePen()
            CheckForChanges(URItemLinePen, LinePen)
        End Sub
#End Region
#End Region

#Region "Unterklassen"
        ''' <summary>
        ''' Geometry store of a line: the two unrotated endpoints and the pen are held here, while
        ''' Angle comes from CoreBase and the rotated values are computed on demand and cached.
        ''' </summary>
        Public MustInherit Class CoreLineBase
            Inherits CoreBase
            Implements IEndContainer

#Region "Variablen"
            Private _UnrotatedStartsidePoint As PointF
            Private _UnrotatedEndsidepoint As PointF
            ''' <summary>
            ''' Width 0 makes GDI+ draw a one-pixel line whatever the scaling.
            ''' </summary>
            Private _LinePen As New Pen(Brushes.Black, 0)
#End Region

#Region "Konstanten"
            ''' <summary>
            ''' Shared slot indices for values this class caches through IsValidCachedVal and the
            ''' Me(...) indexer.
            ''' </summary>
            Protected Shared CacheItemRotatePoint As Integer = ReserveCacheItem(GetType(CoreLineBase))
            Protected Shared CacheItemStartPoint As Integer = ReserveCacheItem(GetType(CoreLineBase))
            Protected Shared CacheItemStartPointAngle As Integer = ReserveCacheItem(GetType(CoreLineBase))
            Protected Shared CacheItemStartPointRadiusOfCurvature As Integer = ReserveCacheItem(GetType(CoreLineBase))
            Protected Shared CacheItemEndPoint As Integer = ReserveCacheItem(GetType(CoreLineBase))
            Protected Shared CacheItemEndPointAngle As Integer = ReserveCacheItem(GetType(CoreLineBase))
            Protected Shared CacheItemEndPointRadiusOfCurvature As Integer = ReserveCacheItem(GetType(CoreLineBase))
            Protected Shared CacheItemDistance As Integer = ReserveCacheItem(GetType(CoreLineBase))
#End Region

#Region "Properties"
            ''' <summary>
            ''' Getter: rotates the unrotated point about RotatePoint by Angle and caches it per
            ''' side.
            ''' </summary>
            Public Property Endpoint(Side As Objects.IEndContainer.Side) As PointF Implements IEndContainer.Endpoint
                Get
                    If Side = IEndContainer.Side.Startside Then
                        If Not IsValidCachedVal(CacheItemStartPoint) Then
                            Me(CacheItemStartPoint) = CoreBase.TransformedPoint(UnrotatedEndpoint(IEndContainer.Side.Startside), RotatePoint, Angle)
                        End If
                        Return Me(CacheItemStartPoint)
                    Else
                        If Not IsValidCachedVal(CacheItemEndPoint) Then
                            Me(CacheItemEndPoint) = CoreBase.TransformedPoint(UnrotatedEndpoint(IEndContainer.Side.Endside), RotatePoint, Angle)
                        End If
                        Return Me(CacheItemEndPoint)
                    End If
                End Get
                Set(value As PointF)
                    ' Despite its name, StartSide holds the side opposite to the one being set.
                    Dim StartSide As IEndContainer.Side
                    If Side = IEndContainer.Side.Startside Then
                        StartSide = IEndContainer.Side.Endside
                    Else
                        StartSide = IEndContainer.Side.Startside
                    End If
                    ' The new rotate point is computed from the new rotated endpoints (the
                    ' midpoint by default), because moving one end shifts the pivot; the opposite
                    ' point is then re-unrotated about it so it stays where it is on screen. With
                    ' Angle 0, start (0,0) and a new end (10,0), the pivot becomes (5,0) and the
                    ' unrotated points equal the rotated ones.
                    Dim RotatePoint As PointF
                    If Side = IEndContainer.Side.Startside Then
                        RotatePoint = GetRotatePointInternal(value, Endpoint(IEndContainer.Side.Endside))
                    Else
                        RotatePoint = GetRotatePointInternal(Endpoint(IEndContainer.Side.Startside), value)
                    End If
                    ' Reads the opposite rotated endpoint before any unrotated point changes, so
                    ' it still reflects the old geometry.
                    UnrotatedEndpoint(StartSide) = CoreBase.TransformedPoint(Endpoint(StartSide), RotatePoint, -Angle)
                    UnrotatedEndpoint(Side) = CoreBase.TransformedPoint(value, RotatePoint, -Angle)
                End Set
            End Property

            ''' <summary>
            ''' Nothing is rejected, and every set raises the change notifications and
            ''' LinePenChanged even when the same pen is assigned again; the outer class relies on
            ''' the latter for pen undo.
            ''' </summary>
            Public Property LinePen As Pen
                Get
                    Return _LinePen
                End Get
                Set(value As Pen)
                    If value Is Nothing Then Throw New ArgumentException("Der Pen darf nicht nothing sein")
                    RaiseStartPropertyChanged()
                    _LinePen = value
                    OnFinishPropertyChanged(True)
                    RaiseLinePenChanged()
                End Set
            End Property

            ''' <summary>
            ''' Computed from the unrotated points, which gives the same length because rotation
            ''' keeps distances, e.g. (0,0)-(3,4) gives 5.
            ''' </summary>
            Public ReadOnly Property Distance As Single
                Get
                    If Not IsValidCachedVal(CacheItemDistance) Then
                        Me(CacheItemDistance) = Math.Sqrt(Math.Pow(UnrotatedEndpoint(IEndContainer.Side.Endside).X - UnrotatedEndpoint(IEndContainer.Side.Startside).X, 2) +
                                                          Math.Pow(UnrotatedEndpoint(IEndContainer.Side.Endside).Y - UnrotatedEndpoint(IEndContainer.Side.Startside).Y, 2))
                    End If
                    Return Me(CacheItemDistance)
                End Get
            End Property

            ''' <summary>
            ''' Raw storage. Setting an equal value does nothing; any other value raises the change
            ''' notifications and always counts as a size change, even if it only translates the
            ''' line.
            ''' </summary>
            Public Property UnrotatedEndpoint(Side As Objects.IEndContainer.Side) As PointF
                Get
                    If Side = IEndContainer.Side.Startside Then
                        Return _UnrotatedStartsidePoint
                    Else
                        Return _UnrotatedEndsidepoint
                    End If
                End Get
                Set(value As PointF)
                    If value <> UnrotatedEndpoint(Side) Then
                        RaiseStartPropertyChanged()
                        If Side = IEndContainer.Side.Startside Then
                            _UnrotatedStartsidePoint = value
                        Else
                            _UnrotatedEndsidepoint = value
                        End If
                        OnFinishPropertyChanged(True)
                        OnSizeChanged()
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Computed once per side by the subclass and then served from the cache.
            ''' </summary>
            Public ReadOnly Property EndpointsAngle(Side As Objects.IEndContainer.Side) As Single Implements IEndContainer.EndpointAngle
                Get
                    If Side = IEndContainer.Side.Startside Then
                        If Not IsValidCachedVal(CacheItemStartPointAngle) Then
                            Me(CacheItemStartPointAngle) = GetStartPointAngleInternal()
                        End If
                        Return Me(CacheItemStartPointAngle)
                    Else
                        If Not IsValidCachedVal(CacheItemEndPointAngle) Then
                            Me(CacheItemEndPointAngle) = GetEndPointAngleInternal()
                        End If
                        Return Me(CacheItemEndPointAngle)
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Same caching pattern as EndpointsAngle, using the subclass's curvature functions.
            ''' </summary>
            Public ReadOnly Property EndpointsRadiusOfCurvature(Side As Objects.IEndContainer.Side) As Single Implements IEndContainer.EndpointRadiusOfCurvature
                Get
                    If Side = IEndContainer.Side.Startside Then
                        If Not IsValidCachedVal(CacheItemStartPointRadiusOfCurvature) Then
                            Me(CacheItemStartPointRadiusOfCurvature) = GetStartPointRadiusOfCurvature()
                        End If
                        Return Me(CacheItemStartPointRadiusOfCurvature)
                    Else
                        If Not IsValidCachedVal(CacheItemEndPointRadiusOfCurvature) Then
                            Me(CacheItemEndPointRadiusOfCurvature) = GetEndPointRadiusOfCurvature()
                        End If
                        Return Me(CacheItemEndPointRadiusOfCurvature)
                    End If
                End Get
            End Property

#Region "überschriebene Member"
            ''' <summary>
            ''' Defaults to the midpoint of the unrotated endpoints through the overridable
            ''' GetRotatePointInternal.
            ''' </summary>
            Public Overrides Property RotatePoint() As PointF
                Get
                    If Not IsValidCachedVal(CacheItemRotatePoint) Then
                        Me(CacheItemRotatePoint) = GetRotatePointInternal(UnrotatedEndpoint(IEndContainer.Side.Startside), UnrotatedEndpoint(IEndContainer.Side.Endside))
                    End If
                    Return Me(CacheItemRotatePoint)
                End Get
                Set(value As PointF)
                    ' Setting it translates both unrotated endpoints by the offset instead of
                    ' re-pivoting the line; with the midpoint default the new rotate point then
                    ' equals the value, and SetUnrotatedEndpoints reports only a location change.
                    Dim Diff As PointF = New PointF(value.X - RotatePoint.X, value.Y - RotatePoint.Y)
                    SetUnrotatedEndpoints(New PointF(UnrotatedEndpoint(IEndContainer.Side.Startside).X + Diff.X, UnrotatedEndpoint(IEndContainer.Side.Startside).Y + Diff.Y),
                                          New PointF(UnrotatedEndpoint(IEndContainer.Side.Endside).X + Diff.X, UnrotatedEndpoint(IEndContainer.Side.Endside).Y + Diff.Y))
                End Set
            End Property

            Public Overrides ReadOnly Property RotatedOutlineObjPath As GraphicsPath
                Get
                    ' Widens a clone of the rotated path with the line pen so hit tests cover the
                    ' drawn stroke; without a pen the plain path is used.
                    If Not IsValidCachedVal(CacheItemWrappedRotatedOutlineRect) Then
                        If LinePen Is Nothing Then
                            Me(CacheItemRotatedOutlineObjPath) = RotatedObjPath
                        Else
                            Dim NewPath As GraphicsPath = RotatedObjPath.Clone
                            ' If Widen fails, the unwidened clone is cached instead.
                            Try
                                NewPath.Widen(LinePen)
                            Catch ex As Exception
                            End Try
                            Me(CacheItemRotatedOutlineObjPath) = NewPath
                        End If
                    End If
                    Return Me(CacheItemRotatedOutlineObjPath)
                End Get
            End Property

#End Region

#End Region

#Region "Methoden"

#Region "Initialisierung"
            ''' <summary>
            ''' Sets both points under a single change notification; if the vector end minus start
            ''' stays the same it is a pure move (LocationChanged), otherwise SizeChanged. E.g.
            ''' (0,0)-(4,3) to (2,2)-(6,5) keeps (4,3) and counts as a move.
            ''' </summary>
            Public Sub SetUnrotatedEndpoints(StartsidePoint As PointF, EndsidePoint As PointF)
                If StartsidePoint <> UnrotatedEndpoint(IEndContainer.Side.Startside) OrElse EndsidePoint <> UnrotatedEndpoint(IEndContainer.Side.Endside) Then
                    Dim SizeChanged As Boolean = (EndsidePoint.X - StartsidePoint.X <> UnrotatedEndpoint(IEndContainer.Side.Endside).X - UnrotatedEndpoint(IEndContainer.Side.Startside).X) OrElse
                                                 (EndsidePoint.Y - StartsidePoint.Y <> UnrotatedEndpoint(IEndContainer.Side.Endside).Y - UnrotatedEndpoint(IEndContainer.Side.Startside).Y)
                    RaiseStartPropertyChanged()
                    _UnrotatedStartsidePoint = StartsidePoint
                    _UnrotatedEndsidepoint = EndsidePoint
                    OnFinishPropertyChanged(True)
                    If SizeChanged Then
                        OnSizeChanged()
                    Else
                        OnLocationChanged()
                    End If
                End If
            End Sub
            ''' <summary>
            ''' Midpoint of the two points, e.g. (0,0) and (10,4) give (5,2); subclasses may choose
            ''' another pivot.
            ''' </summary>
            Protected Overridable Function GetRotatePointInternal(StartsidePoint As PointF, EndsidePoint As PointF) As PointF
                Dim ret As New PointF(StartsidePoint.X + (EndsidePoint.X - StartsidePoint.X) / 2, StartsidePoint.Y + (EndsidePoint.Y - StartsidePoint.Y) / 2)
                Return ret
            End Function
#End Region

#Region "Events"
            Public Event LinePenChanged(sender As Object, e As System.EventArgs)
            Protected Sub RaiseLinePenChanged()
                RaiseEvent LinePenChanged(Me, New EventArgs)
            End Sub
#End Region

#Region "Überschreibbare Methoden"
            Protected MustOverride Function GetStartPointAngleInternal() As Single

            Protected MustOverride Function GetStartPointRadiusOfCurvature() As Single

            Protected MustOverride Function GetEndPointAngleInternal() As Single

            Protected MustOverride Function GetEndPointRadiusOfCurvature() As Single

            ''' <summary>
            ''' The pen is cloned so the two cores never share one Pen instance; LinePenChanged
            ''' fires only when ARGB colour, width or dash style differ, so changes to other pen
            ''' properties pass silently. The endpoints are copied last and raise location or size
            ''' events only if they actually changed.
            ''' </summary>
            Protected Overrides Sub CloneValuesInternal(Other As CoreBase)
                MyBase.CloneValuesInternal(Other)
                Dim Other_ As CoreLineBase = Other
                If Other_.LinePen Is Nothing Then
                    _LinePen = Nothing
                Else
                    Dim LinePenChanged As Boolean = LinePen.Color.ToArgb <> Other_.LinePen.Color.ToArgb OrElse
                                               LinePen.Width <> Other_.LinePen.Width OrElse
                                               LinePen.DashStyle <> Other_.LinePen.DashStyle
                    _LinePen = Other_.LinePen.Clone
                    If LinePenChanged Then
                        RaiseLinePenChanged()
                    End If
                End If
                SetUnrotatedEndpoints(Other_.UnrotatedEndpoint(IEndContainer.Side.Startside), Other_.UnrotatedEndpoint(IEndContainer.Side.Endside))
            End Sub
#End Region

#End Region

        End Class
#End Region

    End Class
End Namespace
