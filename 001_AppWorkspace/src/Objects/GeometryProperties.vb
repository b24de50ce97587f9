' Holds an object's bounding rectangle and rotation angle, and LineGeometryProperties adds a side
' value for each end of a line. Angle360 folds any angle into [0, 360), and each ToArray packs the
' fields into an Object array in declaration order.
Imports System.Drawing.Drawing2D

Namespace Objects
    Public Class GeometryProperties

        Public Property Rect As RectangleF
        Public Property Angle As Single
        ReadOnly Property Angle360 As Single
            Get
                ' VB Mod keeps the sign of the dividend, so -30 stays -30 here and becomes 330
                ' below, while 725 gives 5.
                Dim tmpAngle As Single = Angle Mod 360
                If tmpAngle < 0 Then
                    tmpAngle = 360 + tmpAngle
                End If
                Return tmpAngle
            End Get
        End Property
        Public Sub New()
        End Sub
        Public Sub New(ByVal Rect As RectangleF, ByVal Angle As Single)
            Me.Rect = Rect
            Me.Angle = Angle
        End Sub
        Public Function ToArray() As Object()
            Return New Object() {Rect, Angle}
        End Function
    End Class
    Public Class LineGeometryProperties
        Inherits GeometryProperties

        Public Property StartPointSeite As RotateableRect.RotateableRectCollection.Seite
        Public Property EndPointSeite As RotateableRect.RotateableRectCollection.Seite
        Public Sub New()
        End Sub
        Public Sub New(ByVal StartPointSeite As RotateableRect.RotateableRectCollection.Seite, ByVal EndPointSeite As RotateableRect.RotateableRectCollection.Seite, ByVal Rect As RectangleF, ByVal Angle As Single)
            MyBase.New(Rect, Angle)
            Me.StartPointSeite = StartPointSeite
            Me.EndPointSeite = EndPointSeite
        End Sub

        ''' <summary>
        ''' This uses Shadows, not Overrides, so a call made through a GeometryProperties reference
        ''' still returns the base two-element array.
        ''' </summary>
        Public Shadows Function ToArray() As Object()
            Return New Object() {Rect, Angle, StartPointSeite, EndPointSeite}
        End Function
    End Class
End Namespace
