' Models a straight, selectable line segment on a workspace page. Every public constructor passes
' its points to the private constructor, which wraps them in a CoreLine and calls
' InitializeComponents. That override registers snapping angles at 45-degree steps before the base
' setup runs. CoreLine derives the line's direction, curvature and drawing path from its two
' unrotated endpoints.
Imports System.Drawing.Drawing2D

Namespace Objects
    <System.Diagnostics.DebuggerDisplay("SelLine StartPoint={StartPoint}; EndPoint={EndPoint}; LineColor={LinePen.Color.name}")>
    Public Class SelLine
        Inherits SelectableLine

        Private Const DrawLevelInternal As AppWorkspace.DrawPriority = AppWorkspace.DrawPriority.Level2

        Public Sub New()
            ' Nothing for a PointF gives its default value, so both endpoints start at the origin
            ' and no owner page is set.
            Me.New(Nothing, Nothing, Nothing, DrawPriority.Level2)
        End Sub

        Public Sub New(ByVal StartPoint As PointF, ByVal EndPoint As PointF, ByVal DrawLevel As DrawPriority)
            Me.New(Nothing, StartPoint, EndPoint, DrawLevel)
        End Sub

        Public Sub New(ByVal Owner As AppWorkspacePage, ByVal StartPoint As PointF, ByVal EndPoint As PointF)
            Me.New(Owner, StartPoint, EndPoint, DrawPriority.Level2)
        End Sub

        Private Sub New(ByVal Owner As AppWorkspacePage, ByVal StartPoint As PointF, ByVal EndPoint As PointF, ByVal DrawLevel As DrawPriority)
            MyBase.New()
            Me.InitializeComponents(Owner, New CoreLine(StartPoint, EndPoint), DrawLevel)
        End Sub

        Protected Sub New(ByVal InitializeCompoents As Boolean)
            MyBase.New()
            ' Passing False skips InitializeComponents entirely, so no core line data is created
            ' by this constructor.
            If InitializeCompoents Then Me.InitializeComponents(Nothing, New CoreLine(Nothing, Nothing), Me.DrawLevel)
        End Sub

        Protected Overrides Sub InitializeComponents(ByVal Owner As AppWorkspacePage, ByVal CoreData As CoreBase, ByVal DrawLevel As DrawPriority)
            Me.SnapingStartEndPointAngles.AddRange(New Single() {0, 45, 90, 135, 180, 225, 270, 315})
            MyBase.InitializeComponents(Owner, CoreData, DrawLevel)
        End Sub

        Public Class CoreLine
            Inherits CoreLineBase

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal StartPoint As PointF, ByVal EndPoint As PointF)
                Me.Endpoint(IEndContainer.Side.Startside) = StartPoint
                Me.Endpoint(IEndContainer.Side.Endside) = EndPoint
            End Sub

            Protected Overrides Function GetStartPointAngleInternal() As Single
                Dim dx As Double = Me.UnrotatedEndpoint(IEndContainer.Side.Endside).X - Me.UnrotatedEndpoint(IEndContainer.Side.Startside).X
                Dim dy As Double = Me.UnrotatedEndpoint(IEndContainer.Side.Endside).Y - Me.UnrotatedEndpoint(IEndContainer.Side.Startside).Y
                ' Atan2 of the end-minus-start offset gives the direction in degrees, from -180 to
                ' 180. For example, start (0,0) and end (1,1) gives atan2(1,1) = π/4, which is 45
                ' degrees.
                Return CSng(SelectableObject.Rad_To_Deg(Math.Atan2(dy, dx)))
            End Function

            Protected Overrides Function GetStartPointRadiusOfCurvature() As Single
                ' A straight segment has no curvature, which is represented as an infinite radius.
                Return Single.PositiveInfinity
            End Function

            Protected Overrides Function GetEndPointAngleInternal() As Single
                ' A straight line has the same direction at both ends, so the end angle reuses the
                ' start angle.
                Return Me.GetStartPointAngleInternal()
            End Function

            Protected Overrides Function GetEndPointRadiusOfCurvature() As Single
                Return Single.PositiveInfinity
            End Function

            Protected Overrides Function GetObjPathInternal() As GraphicsPath
                Dim newPath As New GraphicsPath
                ' The path is a single segment between the unrotated endpoints.
                newPath.AddLine(Me.UnrotatedEndpoint(IEndContainer.Side.Startside), Me.UnrotatedEndpoint(IEndContainer.Side.Endside))
                Return newPath
            End Function

        End Class

    End Class

End Namespace
