' Draws a selectable circular-arc line with a round rotate handle. CoreCurve derives the radius,
' centre and sweep angle from the two unrotated endpoints, caches each one, and builds the arc
' path from them. The arc is tangent to the horizontal at the start point, and its centre lies
' straight above or below the start on the end point's side. GetGrabBoxRec positions the handle
' that RenderGrabBox draws and that GetAction and MouseOverObj hit-test. A sweep of about 0.01° or
' less is treated as a straight segment.
Option Explicit On
Option Infer Off

Imports System.Drawing.Drawing2D
Imports AppWorkspace.Objects.IEndContainer.Side

Namespace Objects

    <DebuggerDisplay("SelCurve StartPoint={StartPoint}; EndPoint={EndPoint} ")>
    Public Class SelCurve
        Inherits SelectableLine
        Const DrawLevelInternal As DrawPriority = DrawPriority.Level2 ' DrawLevel Swichter

#Region " Konstruktor "
        Public Sub New()
            Me.New(Nothing, Nothing, Nothing, DrawPriority.Level2)
        End Sub
        Public Sub New(ByVal StartPoint As PointF, ByVal EndPoint As PointF, ByVal DrawLevel As DrawPriority)
            Me.New(Nothing, StartPoint, EndPoint, DrawLevel)
        End Sub
        Public Sub New(ByVal Owner As AppWorkspacePage, ByVal StartPoint As PointF, ByVal EndPoint As PointF)
            Me.New(Owner, StartPoint, EndPoint, DrawPriority.Level2)
        End Sub
        ''' <summary>
        ''' Every public constructor ends here, so each SelCurve gets a fresh CoreCurve built from
        ''' its two points before InitializeComponents adds the 45° snapping angles and calls the
        ''' base.
        ''' </summary>
        Private Sub New(Owner As AppWorkspacePage, StartPoint As PointF, EndPoint As PointF, DrawLevel As DrawPriority)
            MyBase.New()
            InitializeComponents(Owner, New CoreCurve(StartPoint, EndPoint), DrawLevel)
        End Sub
        ''' <summary>
        ''' Lets a derived type pass False to skip InitializeComponents and supply its own core
        ''' data. True uses a CoreCurve with both points at (0,0) and the current DrawLevel.
        ''' </summary>
        Protected Sub New(InitializeCompoents As Boolean)
            If InitializeCompoents Then InitializeComponents(Nothing, New CoreCurve(Nothing, Nothing), Me.DrawLevel)
        End Sub

#End Region ' Konstruktor

#Region " Eigenschaften "
        Protected Overloads ReadOnly Property CoreData As CoreCurve
            Get
                Return DirectCast(MyBase.CoreData, CoreCurve)
            End Get
        End Property
        Protected ReadOnly Property ArcAngle As Single
            Get
                Return CoreData.ArcAngle
            End Get
        End Property
        Protected ReadOnly Property ArcMiddlePoint As PointF
            Get
                Return CoreData.ArcMiddlePoint
            End Get
        End Property
#End Region ' Eigenschaften

#Region " Dokumentation "
#End Region ' Dokumentation 

#Region " Subs / Funktionen "

        Protected Overrides Sub InitializeComponents(Owner As AppWorkspacePage, CoreData As SelectableObject.CoreBase, DrawLevel As DrawPriority)
            ' Snapingangles init
            Me.SnapingAngles.AddRange({0, 45, 90, 135, 180, 225, 270, 315})
            Me.SnapingStartEndPointAngles.AddRange({0, 45, 90, 135, 180, 225, 270, 315})
            MyBase.InitializeComponents(Owner, CoreData, DrawLevel)
        End Sub

        ''' <summary>
        ''' Draws the handle as a light green circle, plus a grey line from the handle's centre to
        ''' the arc's midpoint. The midpoint is computed exactly as in GetGrabBoxRec, so both must
        ''' change together or the line will miss the handle.
        ''' </summary>
        Public Overrides Sub RenderGrabBox(ByVal e As RenderEventArgs)
            e.AutoRotate = True
            Dim GrapCenterPt As PointF
            Dim GrapBoxRec As RectangleF = GetGrabBoxRec(Nothing, SelectableObject.GrabPosition.Rotate)
            'X Antialiasing (Weiche Kanten) für Linien und Texte mit normaler Drehung erstellen / Bei gedrehten Dingen verursacht es Verwischungen
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

            ' Center am Bogenmittelpunkt
            If (Math.Abs(ArcAngle) <= 0.01) Then
                GrapCenterPt = New PointF((CoreData.UnrotatedEndpoint(Startside).X + (CoreData.UnrotatedEndpoint(Endside).X - CoreData.UnrotatedEndpoint(Startside).X) / 2) * ScaleFactor, CoreData.UnrotatedEndpoint(Startside).Y * ScaleFactor)
            Else
                ' For a curved arc, the start point is passed to TransformedPoint with the arc
                ' centre and half the sweep angle. The sign of the half angle is flipped when the
                ' centre lies above the start point.
                GrapCenterPt = TransformedPoint(New PointF(CoreData.UnrotatedEndpoint(Startside).X * ScaleFactor, CoreData.UnrotatedEndpoint(Startside).Y * ScaleFactor), New PointF(ArcMiddlePoint.X * ScaleFactor, ArcMiddlePoint.Y * ScaleFactor), ArcAngle / 2 * If(ArcMiddlePoint.Y >= CoreData.UnrotatedEndpoint(Startside).Y, 1, -1))
            End If

            ' Linie zoischen Center und Bogenmittelpunkt zeichnen
            e.Graphics.DrawLine(Pens.LightSlateGray, GrapBoxRec.Left + GrapBoxRec.Width / 2, GrapBoxRec.Top + GrapBoxRec.Height / 2, GrapCenterPt.X, GrapCenterPt.Y)
            ' GrafikObjekt holen
            With e.Graphics
                ' Angabe der Füllfarbe
                .FillEllipse(Brushes.LightGreen, GrapBoxRec)
                ' Antialiasing
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                ' Rahmen des GrapBoxRec zeichnen
                .DrawEllipse(StyledGrabBoxBorderPen, GrapBoxRec)
            End With
            MyBase.RenderGrabBox(e)
        End Sub

        ''' <summary>
        ''' Calculates the GrabBox
        ''' </summary>
        ''' <param name="RefRect">Reference rectangle</param>
        ''' <param name="GrabBox">Grabbox to calculate rectangle for</param>
        ''' <returns>GrabBox Rectangle</returns>
        Protected Overrides Function GetGrabBoxRec(ByVal RefRect As RectangleF, ByVal GrabBox As SelectableObject.GrabPosition) As RectangleF
            ' Only the rotate handle is computed here, and RefRect is ignored for it; every other
            ' grab position is left to the base.
            If GrabBox = GrabPosition.Rotate Then
                ' Bogenachse ' 
                Dim GrabCenterPt As PointF
                Dim GrabBoxCenter As PointF = Nothing
                ' For a straight or nearly straight curve, the handle sits above the midpoint of
                ' the segment, raised by RotateGrabPaddingTop plus half the handle size.
                If Math.Abs(ArcAngle) <= 0.01 Then
                    ' Center am Bogenmittelpunkt
                    GrabCenterPt = New PointF(CoreData.UnrotatedEndpoint(Startside).X + (CoreData.UnrotatedEndpoint(Endside).X - CoreData.UnrotatedEndpoint(Startside).X) / 2, CoreData.UnrotatedEndpoint(Startside).Y)
                    GrabBoxCenter.X = GrabCenterPt.X * ScaleFactor
                    GrabBoxCenter.Y = GrabCenterPt.Y * ScaleFactor - RotateGrabPaddingTop - RotateGrabRectSize / 2
                Else
                    ' Center am Bogenmittelpunkt
                    Dim ArcMiddlePointVisible As New PointF(ArcMiddlePoint.X * ScaleFactor, ArcMiddlePoint.Y * ScaleFactor)
                    GrabCenterPt = TransformedPoint(New PointF(CoreData.UnrotatedEndpoint(Startside).X * ScaleFactor, CoreData.UnrotatedEndpoint(Startside).Y * ScaleFactor), ArcMiddlePointVisible, ArcAngle / 2 * If(ArcMiddlePoint.Y >= CoreData.UnrotatedEndpoint(Startside).Y, 1, -1))
                    ' Gives the direction from the arc centre out through the arc midpoint, so
                    ' moving along it places the handle outside the curve. Example: centre (0,100)
                    ' and midpoint (71,29) give -45°; with a distance of 20, the handle centre
                    ' moves to about (85,15).
                    Dim vectorAngle As Single = Math.Atan2(GrabCenterPt.Y - ArcMiddlePointVisible.Y, GrabCenterPt.X - ArcMiddlePointVisible.X) 'in Radian
                    Dim vectorDistance As Single = RotateGrabPaddingTop + RotateGrabRectSize / 2
                    GrabBoxCenter.X = GrabCenterPt.X + Math.Cos(vectorAngle) * vectorDistance
                    GrabBoxCenter.Y = GrabCenterPt.Y + Math.Sin(vectorAngle) * vectorDistance
                End If
                Return New Rectangle(CInt(GrabBoxCenter.X - RotateGrabRectSize / 2), CInt(GrabBoxCenter.Y - RotateGrabRectSize / 2), RotateGrabRectSize, RotateGrabRectSize)
            Else
                Return MyBase.GetGrabBoxRec(RefRect, GrabBox)
            End If

        End Function

        ''' <summary>
        ''' Checks which GrabBox has been clicked and selects the correct mouse pointer for it.
        ''' </summary>
        ''' <param name="e">MouseEventargs</param>
        ''' <returns>Cursor to use</returns>
        Public Overrides Function GetAction(ByVal e As ObjMouseEventArgs) As SelObjAction
            ' The rotate handle reacts only while the curve is selected, and it then wins over the
            ' base actions through high cursor priority.
            If Selected AndAlso GetGrabBoxRec(Nothing, SelectableObject.GrabPosition.Rotate).Contains(e.ScaledLocation(Me)) Then
                Return New SelObjAction(Me, AppWorkspace.Action.Rotate, System.Windows.Forms.Cursors.Hand, CursorPriority.High, MouseOverObj(e), Selected)
            Else
                Return MyBase.GetAction(e)
            End If
        End Function

        ''' <summary>
        ''' Überprüft ob die Maus den aktiven Bereich des Objektes berührt
        ''' </summary>
        ''' <param name="e">MouseEventArgs</param>
        ''' <returns></returns>
        Protected Overrides Function MouseOverObj(ByVal e As ObjMouseEventBase) As Boolean
            ' The rotate-handle square counts as part of the object, in addition to the base hit
            ' area.
            If MyBase.MouseOverObj(e) OrElse GetGrabBoxRec(Nothing, SelectableObject.GrabPosition.Rotate).Contains(e.ScaledLocation(Me)) Then
                Return True
            End If
            Return False
        End Function

#End Region 'Subs / Funktionen Ende

#Region " CoreCurve type "
        ''' <summary>
        ''' Arc geometry in unrotated coordinates. The radius, sweep and centre are stored in cache
        ''' slots reserved once per type and are recomputed only when IsValidCachedVal reports a
        ''' slot as stale.
        ''' </summary>
        Public Class CoreCurve
            Inherits SelectableLine.CoreLineBase

            Protected Shared CacheItemRadius As Integer = CoreBase.ReserveCacheItem(GetType(CoreCurve))
            Protected Shared CacheItemArcAngle As Integer = CoreBase.ReserveCacheItem(GetType(CoreCurve))
            Protected Shared CacheItemArcMiddlePoint As Integer = CoreBase.ReserveCacheItem(GetType(CoreCurve))

            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal StartPoint As PointF, ByVal EndPoint As PointF)
                MyBase.New()
                ' Startpunkt aufzeichnen
                Me.Endpoint(Startside) = StartPoint
                ' Endpunkt aufzeichnen
                Me.Endpoint(Endside) = EndPoint
            End Sub

            ''' <summary>
            ''' Gets the Angle between the Startpoint and the Endpoint
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property ArcAngle As Single
                Get
                    If Not IsValidCachedVal(CacheItemArcAngle) Then
                        'X Winkel aus Höhe und Seitenlänge berechnen
                        Dim ArcAngleInternal As Single
                        ' Applies the law of cosines to the triangle formed by the centre, start
                        ' and end, where chord² = 2R²(1 − cos θ). Example: start (0,0), end
                        ' (10,10) and R 10 give (200 − 200)/(−200) = 0, so θ = 90°.
                        ArcAngleInternal = Rad_To_Deg(Math.Acos((((UnrotatedEndpoint(Endside).X - UnrotatedEndpoint(Startside).X) ^ 2 + (UnrotatedEndpoint(Endside).Y - UnrotatedEndpoint(Startside).Y) ^ 2 - 2 * Radius ^ 2) / (-2 * Radius ^ 2))))
                        ' If the end lies to the right, θ is kept as it is; otherwise 360 − θ is
                        ' used, so an end at (−10,10) gives 270. If the endpoints coincide, Acos
                        ' returns NaN, and the fallback here gives 180.
                        If UnrotatedEndpoint(Startside).X - UnrotatedEndpoint(Endside).X < -0.01 Then
                            Me(CacheItemArcAngle) = If(Single.IsNaN(ArcAngleInternal), 0, ArcAngleInternal)
                        Else
                            Me(CacheItemArcAngle) = If(Single.IsNaN(ArcAngleInternal), 180, 360 - ArcAngleInternal)
                        End If
                    End If
                    Return Me(CacheItemArcAngle)
                End Get
            End Property

            ''' <summary>
            ''' Gets the Centerpoint of the arc
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property ArcMiddlePoint As PointF
                Get
                    If Not IsValidCachedVal(CacheItemArcMiddlePoint) Then
                        ' The centre is one radius below the start when the end is lower (GDI Y
                        ' grows downward) and one radius above otherwise. Example: start (0,0) and
                        ' end (10,10) give (0,10).
                        Me(CacheItemArcMiddlePoint) = New PointF(UnrotatedEndpoint(Startside).X, UnrotatedEndpoint(Startside).Y + If(UnrotatedEndpoint(Startside).Y < UnrotatedEndpoint(Endside).Y, Radius, -Radius))
                    End If
                    Return DirectCast(Me(CacheItemArcMiddlePoint), PointF)
                End Get
            End Property
            ''' <summary>
            ''' Gets the Curve Radius
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property Radius As Single
                Get
                    If Not IsValidCachedVal(CacheItemRadius) Then
                        ' Width is the signed X offset and Height is the absolute Y offset h. The
                        ' chord divided by 2·cos(atan2(w, h)) equals chord²/(2h): start (0,0) and
                        ' end (10,10) give 200/20 = 10. When h is 0 the radius becomes huge, and
                        ' when the points are equal it is 0.
                        Dim deltaSide As New SizeF(UnrotatedEndpoint(Endside).X - UnrotatedEndpoint(Startside).X, Math.Max(UnrotatedEndpoint(Startside).Y, UnrotatedEndpoint(Endside).Y) - Math.Min(UnrotatedEndpoint(Startside).Y, UnrotatedEndpoint(Endside).Y))
                        'X Formel für den Bogenradius: https://en.wikipedia.org/wiki/Circular_segment
                        Me(CacheItemRadius) = Math.Sqrt(deltaSide.Width ^ 2 + deltaSide.Height ^ 2) / (2 * Math.Cos(Math.Atan2(deltaSide.Width, deltaSide.Height)))

                    End If
                    Return Me(CacheItemRadius)
                End Get
            End Property

            ''' <summary> 
            ''' <para>Angle of Startpoint at Arc</para>
            ''' </summary>
            ''' <value>Angle within [0°,360°)</value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Protected Overrides Function GetStartPointAngleInternal() As Single
                ' Adding 360 between the two Mod operations lifts negative remainders, so −30
                ' becomes 330 and 400 becomes 40.
                Return (Angle Mod 360 + 360) Mod 360
            End Function
            ''' <summary>
            ''' <para>Curve Radius if CounterClockwise</para>
            ''' </summary>
            ''' <value>Radius of curvature; Infinity if there's no curve;</value>
            ''' <returns></returns>
            ''' <remarks>The return value is negative if clockwise and positive if counterclockwise</remarks>
            Protected Overrides Function GetStartPointRadiusOfCurvature() As Single
                ' Returns infinity for a straight curve. Otherwise it returns ±1 divided by the
                ' distance from the start to RotatePointX/RotatePointY, positive when the start is
                ' at or above the end; a distance of 10 gives ±0.1.
                If Math.Abs(ArcAngle) < 0.01 Then
                    Return Single.PositiveInfinity
                Else
                    Return (If(UnrotatedEndpoint(Startside).Y <= UnrotatedEndpoint(Endside).Y, 1, -1) / Math.Sqrt((UnrotatedEndpoint(Startside).X - RotatePointX) ^ 2 + (UnrotatedEndpoint(Startside).Y - RotatePointY) ^ 2))
                End If
            End Function

            ''' <summary>
            ''' <para>Side Angle at specified side</para>
            ''' </summary>
            ''' <value>Angle within [0°,360°)</value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Protected Overrides Function GetEndPointAngleInternal() As Single
                ' The start angle is turned forward by the sweep when the end lies more than 0.01
                ' lower, and backward otherwise. For example, Angle 0 with a sweep of 90 and a
                ' lower end gives 90.
                Return ((Angle + ArcAngle * If(UnrotatedEndpoint(Startside).Y - UnrotatedEndpoint(Endside).Y < -0.01, 1, -1)) Mod 360 + 360) Mod 360
            End Function

            ''' <summary>
            ''' <para>Curve Radius if CounterClockwise</para>
            ''' </summary>
            ''' <value>Radius of curvature; Infinity if there's no curve;</value>
            ''' <returns></returns>
            ''' <remarks>The return value is negative if clockwise and positive if counterclockwise</remarks>
            Protected Overrides Function GetEndPointRadiusOfCurvature() As Single
                ' A circular arc has the same curvature at both ends, so the start value is
                ' reused.
                Return GetStartPointRadiusOfCurvature()
            End Function

            Protected Overrides Function GetObjPathInternal() As GraphicsPath
                Dim ReturnPath As New GraphicsPath
                ' This is the bounding square of the full circle. Its top is at the start when the
                ' end is lower, or two radii higher otherwise. Example: start (0,0), R 10 and a
                ' lower end give (−10, 0, 20, 20).
                Dim Rec As New RectangleF(UnrotatedEndpoint(Startside).X - Radius, UnrotatedEndpoint(Startside).Y - If(UnrotatedEndpoint(Startside).Y > UnrotatedEndpoint(Endside).Y, 2 * Radius, 0), Radius * 2, Radius * 2)
                ' A zero-size square, as when the endpoints coincide, produces an empty path.
                If Rec.Size <> Drawing.Size.Empty Then
                    If Math.Abs(ArcAngle) > 0.01 Then
                        ' GDI+ measures angles clockwise, so −90 is the top of the square and 90
                        ' its bottom. Sweeping 90 from −90 ends at (10,10) in the example above,
                        ' and the sign of EndpointsRadiusOfCurvature(Startside) picks the form.
                        If EndpointsRadiusOfCurvature(Startside) > 0 Then
                            ReturnPath.AddArc(Rec, -90, ArcAngle)
                        Else
                            ReturnPath.AddArc(Rec, 90, -ArcAngle)
                        End If
                    Else
                        ReturnPath.AddLine(UnrotatedEndpoint(Startside), UnrotatedEndpoint(Endside))
                    End If
                End If
                Return ReturnPath
            End Function
        End Class
#End Region ' CoreCurve type
    End Class

End Namespace
