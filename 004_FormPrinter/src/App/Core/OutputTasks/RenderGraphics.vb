Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Renders to a gdi drawing context.
    ''' </summary>
    Public Class RenderGraphics
        Implements IRenderable

        ''' <summary>
        ''' Caches the solid brushes for each color. 
        ''' This is essential, because creating a brush each time is very memory intense.
        ''' </summary>
        Shared ReadOnly brushCache As New AutoDisposeCache(Of Color, SolidBrush)(300)

        Private Shared Function GetBrush(foreColor As Color) As SolidBrush
            Return brushCache.GetOrAdd(foreColor, Function(key)
                                                      Return New SolidBrush(foreColor)
                                                  End Function)
        End Function


        Public ReadOnly Property RefGraphics As Graphics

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

        Public Sub New(refGraphics As Graphics)
            Me.New(refGraphics, 1, 1)
        End Sub

        ''' <summary>
        ''' The scale is multiplied into the supplied Graphics itself, so the caller's object is
        ''' changed as well.
        ''' </summary>
        Public Sub New(refGraphics As Graphics, sx As Single, sy As Single)
            Me._RefGraphics = refGraphics
            _RefGraphics.ScaleTransform(sx, sy)
        End Sub

        Public ReadOnly Property ClipBounds() As RectangleF
            Get
                Return _RefGraphics.ClipBounds
            End Get
        End Property

        ''' <summary>
        ''' SetClip replaces the previous clip rather than intersecting it. The rectangle is
        ''' interpreted in the current transform.
        ''' </summary>
        Public Sub SetClipBounds(newClipBounds As RectangleF) Implements IRenderable.SetClipBounds
            RefGraphics.SetClip(newClipBounds)
        End Sub

        ''' <summary>
        ''' Matrices are cloned in both directions, so callers and this Graphics never share one
        ''' Matrix instance.
        ''' </summary>
        Public Function GetTransform() As Matrix Implements IRenderable.GetTransform
            Using current As Matrix = RefGraphics.Transform
                Return current.Clone()
            End Using
        End Function

        Public Sub SetTransform(newMatrix As Matrix) Implements IRenderable.SetTransform
            RefGraphics.Transform = newMatrix.Clone()
        End Sub

        ''' <summary>
        ''' Drawing a string into given rectangle. 
        ''' Chars, also if linebreaks are toggeled on, are not printed.
        ''' </summary>
        ''' <param name="layoutRectangle"></param>
        ''' <remarks></remarks>
        Public Sub DrawString(s As String, font As Font, foreColor As Color, layoutRectangle As RectangleF, Optional textAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
            Using sFormat As StringFormat = New StringFormat()
            With sFormat
                Select Case textAlign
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

            ' Unlike the PDF renderer, there is no 2-unit shift, no trimming and no zero-size
            ' fallback here. The text and rectangle are used exactly as given.
            DrawStringOnPage(s, font, GetBrush(foreColor), layoutRectangle, sFormat)
            End Using
        End Sub

        ''' <summary>
        ''' Mono's printer Graphics (libgdiplus, told by its empty visible bounds) places text in
        ''' points whatever the page unit, while shapes and the clip follow the page unit: text
        ''' lands outside its layout rectangle and is clipped away. There the text is drawn with
        ''' the page unit Point and the transform scaled to points. The font stays as it is: it is
        ''' sized as on the screen and scaled by that transform, so the text has the size that
        ''' MeasureString gives and that the PDF export draws.
        ''' </summary>
        Private Sub DrawStringOnPage(s As String, font As Font, brush As Brush, layoutRectangle As RectangleF, sFormat As StringFormat)
            If Not RefGraphics.VisibleClipBounds.IsEmpty OrElse RefGraphics.PageUnit <> GraphicsUnit.Display Then
                RefGraphics.DrawString(s, font, brush, layoutRectangle, sFormat)
                Return
            End If
            Const PointsPerDisplayUnit = 72.0F / 100.0F
            Dim transform = RefGraphics.Transform
            Dim pointTransform = transform.Clone()
            pointTransform.Scale(PointsPerDisplayUnit, PointsPerDisplayUnit, MatrixOrder.Append)
            RefGraphics.PageUnit = GraphicsUnit.Point
            RefGraphics.Transform = pointTransform
            RefGraphics.DrawString(s, font, brush, layoutRectangle, sFormat)
            RefGraphics.PageUnit = GraphicsUnit.Display
            RefGraphics.Transform = transform
        End Sub

        ''' <summary>
        ''' Drawing a string into given rectangle. 
        ''' Chars, that do not fit in the line width, are not printed. 
        ''' To print them, use a larger rect and the automatically generated linebreak.
        ''' It does not handle tabs, only spaces.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub DrawString(s As String, font As Font, foreColor As Color, rect As RectangleF, charWidth As Single, Optional textAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
            'Calculate free chars
            Dim maxChars As Integer = CInt(rect.Width / charWidth)

            'Cut to many chars off
            If s.Length > maxChars Then s = s.Substring(0, maxChars)

            'Get free chars
            Dim freeChars As Integer = maxChars - s.Length


            ' maxChars comes from CInt, which rounds to the nearest integer (banker's rounding),
            ' whereas the PDF renderer truncates. For example, 9.6 cells allow 10 characters here.
            ' A zero charWidth makes CInt throw OverflowException.
            If textAlign = HorizontalAlignment.Center Then
                rect.Offset((freeChars \ 2) * charWidth, 0)
            ElseIf textAlign = HorizontalAlignment.Right Then
                rect.Offset(freeChars * charWidth, 0)
            End If

            Dim xPos As Single = rect.Left
            Using sFormat As StringFormat = New StringFormat()
            ' Each character is centred in its own cell, so narrow and wide glyphs share the same
            ' pitch.
            sFormat.Alignment = StringAlignment.Center


            Dim brush As SolidBrush = GetBrush(foreColor)
            For Each c As Char In s
                Dim charRect = New RectangleF(xPos, rect.Y, charWidth, rect.Height)
                DrawStringOnPage(c, font, brush, charRect, sFormat)
                xPos += +charWidth
            Next
            End Using
        End Sub

        Public Function MeasureString(text As String, font As Font) As SizeF Implements IRenderable.MeasureString
            Return RefGraphics.MeasureString(text, font)
        End Function


        Public Sub DrawImage(image As Image, rect As RectangleF) Implements IRenderable.DrawImage
            RefGraphics.DrawImage(image, rect)
        End Sub

        Public Sub DrawLine(pen As Pen, x1 As Single, y1 As Single, x2 As Single, y2 As Single) Implements IRenderable.DrawLine
            RefGraphics.DrawLine(pen, x1, y1, x2, y2)
        End Sub

        Public Sub DrawElipse(pen As Pen, rect As RectangleF) Implements IRenderable.DrawElipse
            RefGraphics.DrawEllipse(pen, rect)
        End Sub

        Public Sub FillElipse(brush As Brush, rect As RectangleF) Implements IRenderable.FillElipse
            RefGraphics.FillEllipse(brush, rect)
        End Sub

        Public Sub DrawRect(pen As Pen, rect As RectangleF) Implements IRenderable.DrawRect
            RefGraphics.DrawRectangle(pen, rect.Left, rect.Top, rect.Width, rect.Height)
        End Sub

        Public Sub FillRect(brush As Brush, rect As RectangleF) Implements IRenderable.FillRect
            RefGraphics.FillRectangle(brush, rect)
        End Sub

    End Class
End Namespace
