' Records text-drawing calls instead of drawing anything. Each DrawString call, through either
' overload, is counted, and its text, font, rectangle, alignment and character width are kept in
' read-only properties so they can be inspected afterwards. The other drawing, clip and transform
' calls do nothing, and both DPI values are fixed at 96. MeasureString still measures with a real
' Graphics, so text sizes stay realistic.
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.SelControls
Friend Class DrawStringRenderInterceptor
    Implements IRenderable

    Public ReadOnly Property DrawStringCallCount As Integer

    Public ReadOnly Property LastTextParameter As String

    Public ReadOnly Property LastFontParameter As Font

    Public ReadOnly Property LastRectParameter As RectangleF

    Public ReadOnly Property LastAlignParameter As HorizontalAlignment

    Public ReadOnly Property LastCharWidthParameter As Single
    ''' <summary>
    ''' The rectangle starts at half of Single.MinValue on each axis and spans Single.MaxValue, so
    ''' it runs from about -MaxValue/2 to +MaxValue/2. In effect it clips nothing. It carries no
    ''' Implements clause.
    ''' </summary>
    Public ReadOnly Property ClipBounds As RectangleF
        Get
            Return New RectangleF(Single.MinValue / 2.0F, Single.MinValue / 2.0F, Single.MaxValue, Single.MaxValue)
        End Get
    End Property

    Public ReadOnly Property DpiX As Single Implements IRenderable.DpiX
        Get
            Return 96.0F
        End Get
    End Property

    Public ReadOnly Property DpiY As Single Implements IRenderable.DpiY
        Get
            Return 96.0F
        End Get
    End Property

    Public Sub DrawElipse(pen As Pen, rect As RectangleF) Implements IRenderable.DrawElipse
    End Sub

    Public Sub DrawImage(image As Image, rect As RectangleF) Implements IRenderable.DrawImage
    End Sub

    Public Sub DrawLine(pen As Pen, x1 As Single, y1 As Single, x2 As Single, y2 As Single) Implements IRenderable.DrawLine
    End Sub

    Public Sub DrawRect(pen As Pen, rect As RectangleF) Implements IRenderable.DrawRect
    End Sub

    Public Sub DrawString(s As String, font As Font, foreColor As Color, layoutRectangle As RectangleF, Optional textAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
        ' This overload forwards a char width of -1. After such a call, LastCharWidthParameter
        ' reads -1.
        DrawString(s, font, foreColor, layoutRectangle, -1.0F, textAlign)
    End Sub

    Public Sub DrawString(s As String, font As Font, foreColor As Color, rect As RectangleF, charWidth As Single, Optional textAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
        ' Only this method changes the recorded state. After N calls the count equals N, and the
        ' Last* properties hold the most recent arguments, overwriting earlier ones.
        _DrawStringCallCount += 1
        _LastAlignParameter = textAlign
        _LastCharWidthParameter = charWidth
        _LastFontParameter = font
        _LastRectParameter = rect
        _LastTextParameter = s
    End Sub

    Public Sub FillElipse(brush As Brush, rect As RectangleF) Implements IRenderable.FillElipse
    End Sub

    Public Sub FillRect(brush As Brush, rect As RectangleF) Implements IRenderable.FillRect
    End Sub

    ''' <summary>
    ''' A new identity matrix is returned on every call. SetTransform discards its argument, so this
    ''' never reflects it.
    ''' </summary>
    Public Function GetTransform() As Matrix Implements IRenderable.GetTransform
        Return New Matrix()
    End Function

    Public Function MeasureString(text As String, font As Font) As SizeF Implements IRenderable.MeasureString
        ' The 2x2 bitmap exists only to obtain a Graphics for measuring. Both are disposed before
        ' the size is returned.
        Using bmp = New Bitmap(2, 2)
            Using g = Graphics.FromImage(bmp)
                Return g.MeasureString(text, font)
            End Using
        End Using
    End Function

    Public Sub SetClipBounds(newClipBounds As RectangleF) Implements IRenderable.SetClipBounds
    End Sub

    Public Sub SetTransform(newMatrix As Matrix) Implements IRenderable.SetTransform
    End Sub
End Class
End Namespace
