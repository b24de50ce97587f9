''' <summary>
''' Draws a fixed-height strip whose background comes from an optional brush factory that receives
''' the client rectangle, with a solid BackColor fill as the fallback. Four one-pixel rows of
''' TopShadowColor are then painted over it, fading downwards from opaque. The MinimumSize and
''' MaximumSize overrides keep any assigned width but force height 4; the constructor assigns both
''' so the height is pinned through them. Setting either appearance property repaints only on an
''' actual change. OnPaintBackground is empty because OnPaint fills the whole client area.
''' </summary>
Public Class TopShadowStrip
    Inherits Control

    Private Const FixedHeight As Integer = 4

    Private _BackRenderBrush As Func(Of Rectangle, Brush) 'Ermöglicht spezielle Malroutinen
    Private _TopShadowColor As Color = Color.FromArgb(139, 160, 188) 'Schattenfarbe

    Public Property BackRenderBrush() As Func(Of Rectangle, Brush)
        Get
            Return _BackRenderBrush
        End Get
        Set(value As Func(Of Rectangle, Brush))
            If value Is BackRenderBrush Then Exit Property
            _BackRenderBrush = value
            Invalidate()
        End Set
    End Property

    Public Property TopShadowColor() As Color
        Get
            Return _TopShadowColor
        End Get
        Set(value As Color)
            If value = TopShadowColor Then Exit Property
            _TopShadowColor = value
            Invalidate()
        End Set
    End Property

    Protected ReadOnly Property BackBrush() As Brush
        Get
            Dim d As Brush
            If BackRenderBrush Is Nothing OrElse ClientRectangle.Width = 0 OrElse ClientRectangle.Height = 0 Then
                d = Nothing
            Else
                d = BackRenderBrush.Invoke(ClientRectangle)
            End If
            Return If(d, New SolidBrush(BackColor))
        End Get
    End Property

    Public Overrides Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(value As Size)
            MyBase.MaximumSize = New Size(value.Width, FixedHeight)
        End Set
    End Property

    Public Overrides Property MinimumSize As Size
        Get
            Return MyBase.MinimumSize
        End Get
        Set(value As Size)
            MyBase.MinimumSize = New Size(value.Width, FixedHeight)
        End Set
    End Property

    Public Sub New()
        ' Fixe Höhe
        MinimumSize = Size.Empty
        MaximumSize = Size.Empty
        BackColor = Color.FromArgb(163, 193, 234)
    End Sub

    Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
        ' nichts
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If ClientRectangle.Width = 0 OrElse ClientRectangle.Height = 0 Then Exit Sub
        Dim d As Brush = If(BackRenderBrush Is Nothing, Nothing, BackRenderBrush.Invoke(ClientRectangle))
        If d IsNot Nothing Then
            e.Graphics.FillRectangle(d, ClientRectangle)
        Else
            Using fallback As New SolidBrush(BackColor)
                e.Graphics.FillRectangle(fallback, ClientRectangle)
            End Using
        End If

        For n As Integer = 0 To 3
            ' Alpha is 63.75 * (4 - n): 255, 191.25, 127.5 and 63.75, converted to Integer with
            ' round-to-even as 255, 191, 128 and 64.
            Using shadow As New SolidBrush(Color.FromArgb(63.75 * (4 - n), TopShadowColor))
                e.Graphics.FillRectangle(shadow, 0, n, Width, 1)
            End Using
        Next
    End Sub

End Class
