' Implements IRenderable on a GDI+ Graphics, mostly by forwarding each call to it. The constructor
' applies the requested scale to that Graphics, so the caller's object is changed. Transforms are
' copied in both directions, so no Matrix is shared with callers. The fixed-pitch DrawString lays
' text on a grid of equal cells: it truncates and aligns by whole cells, then draws each character
' centered in its own cell.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace App.Core.Rendering
    Public Class RenderGraphics
        Implements IRenderable
        Private ReadOnly _scaleX As Single, _scaleY As Single

        Private ReadOnly _RefGraphics As Graphics
        Public ReadOnly Property RefGraphics() As Graphics
            Get
                Return _RefGraphics
            End Get
        End Property

        ''' <summary>
        ''' Resolution comes from the wrapped Graphics, so it reflects the device being drawn to.
        ''' </summary>
        Public ReadOnly Property DpiX As Single Implements IRenderable.DpiX
            Get
                Return RefGraphics.DpiX
            End Get
        End Property

        Public ReadOnly Property DpiY As Single Implements IRenderable.DpiY
            Get
                Return RefGraphics.DpiY
            End Get
        End Property

        Public Sub New(ByVal refGraphics As Graphics)
            Me.New(refGraphics, 1.0F, 1.0F)
        End Sub

        Public Sub New(ByVal refGraphics As Graphics, ByVal sx As Single, ByVal sy As Single)
            _RefGraphics = refGraphics
            ' ScaleTransform combines with any transform refGraphics already has.
            _RefGraphics.ScaleTransform(sx, sy)
            _scaleX = sx
            _scaleY = sy
        End Sub

        ''' <summary>
        ''' see: ClipBounds in Graphics
        ''' </summary>
        Public ReadOnly Property ClipBounds As RectangleF
            Get
                Return _RefGraphics.ClipBounds
            End Get
        End Property

        ''' <summary>
        ''' see: SetClip in Graphics
        ''' </summary>
        Public Sub SetClipBounds(ByVal newClipBounds As RectangleF) Implements IRenderable.SetClipBounds
            RefGraphics.SetClip(newClipBounds)
        End Sub

        ''' <summary>
        ''' see: Transform in Graphics
        ''' </summary>
        Public Function GetTransform() As Matrix Implements IRenderable.GetTransform
            ' Graphics.Transform returns a copy, which is disposed here once cloned; the caller
            ' owns the returned clone.
            Using current As Matrix = RefGraphics.Transform
                Return current.Clone
            End Using
        End Function

        ''' <summary>
        ''' see: Transform in Graphics
        ''' </summary>
        Public Sub SetTransform(ByVal newMatrix As Matrix) Implements IRenderable.SetTransform
            ' Because of the clone, the caller can dispose newMatrix afterwards without affecting
            ' this Graphics.
            RefGraphics.Transform = newMatrix.Clone
        End Sub

        Public Sub DrawString(ByVal s As String, ByVal font As Font, ByVal brush As Brush, ByVal layoutRectangle As RectangleF, Optional ByVal TextAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString

            ' The StringFormat carries only the horizontal alignment and is disposed after the
            ' single draw.
            Using sInfo As New StringFormat()
            With sInfo
                Select Case TextAlign
                    Case HorizontalAlignment.Left
                        .Alignment = StringAlignment.Near
                    Case HorizontalAlignment.Center
                        .Alignment = StringAlignment.Center
                    Case HorizontalAlignment.Right
                        .Alignment = StringAlignment.Far
                    Case Else
                        .Alignment = StringAlignment.Near
                End Select
            End With

            RefGraphics.DrawString(s, font, brush, layoutRectangle, sInfo)
            End Using
        End Sub

        Public Sub DrawString(ByVal s As String, ByVal font As Font, ByVal foreColor As Color, ByVal rect As RectangleF, ByVal charWidth As Single, Optional ByVal TextAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
            ' This is the number of whole cells that fit; for example, width 100 and charWidth 10
            ' give 10 cells. Longer text is cut to that count. A charWidth of zero makes the
            ' quotient infinite, and the conversion to Integer throws.
            Dim maxChars As Integer = CInt(Math.Truncate(rect.Width / charWidth))

            If s.Length > maxChars Then
                s = s.Substring(0, maxChars)
            End If

            ' Alignment shifts the whole rectangle by whole cells. For "abc" in 10 cells, 7 are
            ' empty, so Center moves it by 7 \ 2 = 3 cells (30 units) and Right moves it by 7
            ' cells (70 units).
            Dim emptySpace As Integer = maxChars - s.Length
            If TextAlign = HorizontalAlignment.Center Then
                rect.Offset((emptySpace \ 2) * charWidth, 0)
            ElseIf TextAlign = HorizontalAlignment.Right Then
                rect.Offset(emptySpace * charWidth, 0)
            End If

            Dim x As Single = rect.Left
            Using sf As New StringFormat()
            sf.Alignment = StringAlignment.Center

            Using b As New SolidBrush(foreColor)
                For Each c As Char In s
                    ' Each cell is charWidth wide and the StringFormat centers the character in
                    ' it, which gives fixed spacing whatever the glyph widths.
                    Dim rectChar As New RectangleF(x, rect.Y, charWidth, rect.Height)
                    _RefGraphics.DrawString(c, font, b, rectChar, sf)
                    x += charWidth
                Next
            End Using
            End Using
        End Sub

        Public Function MeasureString(ByVal text As String, ByVal font As Font) As SizeF Implements IRenderable.MeasureString
            Return RefGraphics.MeasureString(text, font)
        End Function


        Public Sub DrawImage(ByVal image As Image, ByVal Rect As RectangleF) Implements IRenderable.DrawImage
            RefGraphics.DrawImage(image, Rect)
        End Sub

        Public Sub DrawLine(ByVal pen As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) Implements IRenderable.DrawLine
            RefGraphics.DrawLine(pen, x1, y1, x2, y2)
        End Sub

        Public Sub DrawElipse(ByVal pen As Pen, ByVal rect As RectangleF) Implements IRenderable.DrawElipse
            RefGraphics.DrawEllipse(pen, rect)
        End Sub

        Public Sub FillElipse(ByVal brush As Brush, ByVal rect As RectangleF) Implements IRenderable.FillElipse
            RefGraphics.FillEllipse(brush, rect)
        End Sub


        Public Sub DrawRect(ByVal pen As Pen, ByVal rect As RectangleF) Implements IRenderable.DrawRect
            RefGraphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
        End Sub
        Public Sub FillRect(ByVal brush As Brush, ByVal rect As RectangleF) Implements IRenderable.FillRect
            RefGraphics.FillRectangle(brush, rect)
        End Sub

    End Class
End Namespace
