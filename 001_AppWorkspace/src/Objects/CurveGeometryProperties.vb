' Holds a curve's geometry: the inherited start and end sides, rect and angle, plus an inner
' rectangle, RectInternal, which the full constructor sets after the base constructor.
Namespace Objects

    Public Class CurveGeometryProperties : Inherits LineGeometryProperties
        Public Property RectInternal As RectangleF

        Public Sub New()
        End Sub

        Public Sub New(StartPointSeite As RotateableRect.RotateableRectCollection.Seite,
                       EndPointSeite As RotateableRect.RotateableRectCollection.Seite,
                       RectInternal As RectangleF, Rect As RectangleF, Angle As Single)
            MyBase.New(StartPointSeite, EndPointSeite, Rect, Angle)
            Me.RectInternal = RectInternal
        End Sub

        ''' <summary>
        ''' Being Shadows rather than Overrides, this version runs only through a
        ''' CurveGeometryProperties reference; its order is Rect, Angle, StartPointSeite,
        ''' EndPointSeite, RectInternal.
        ''' </summary>
        Public Shadows Function ToArray() As Object()
            Dim result(4) As Object
            result(0) = Rect
            result(1) = Angle
            result(2) = StartPointSeite
            result(3) = EndPointSeite
            result(4) = RectInternal
            Return result
        End Function


    End Class

End Namespace
