' Implements IRenderable on a PdfSharp XGraphics, converting GDI+ fonts, pens, brushes and
' matrices to PdfSharp types for each call. Text goes through XTextFormatter, either as a block in
' a rectangle or one character per fixed-width cell as in the GDI renderer. SetTransform and
' SetClipBounds only record the request. UpdateTransformAndClip then restores the saved graphics
' state and rebuilds both, in the order of the latest calls. ClipBounds reports the last rectangle
' requested, not the effective clip.
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout
Imports PdfSharp.Pdf

Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Rendering
    Public Class RenderPDF
        Implements IRenderable


        Private ReadOnly _RefGraphics As XGraphics
        Private ReadOnly Property RefGraphics() As XGraphics
            Get
                Return _RefGraphics
            End Get
        End Property

        Public ReadOnly Property DpiX As Single Implements IRenderable.DpiX
            Get
                ' Reads the DPI of the GDI+ Graphics exposed by the XGraphics.
                Return CSng(RefGraphics.Graphics.DpiX)
            End Get
        End Property

        Public ReadOnly Property DpiY As Single Implements IRenderable.DpiY
            Get
                Return CSng(RefGraphics.Graphics.DpiY)
            End Get
        End Property


#Region "IRenderable"

        Public Sub DrawString(ByVal s As String, ByVal font As Font, ByVal brush As Brush, ByVal layoutRectangle As RectangleF, Optional ByVal TextAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
            ' Trailing whitespace is removed before measuring and drawing.
            s = s.TrimEnd

            Dim xFont As XFont = ConvertFontToXFont(font)

            Dim xFormatter As New XTextFormatter(RefGraphics)
            ' Other values keep the formatter's default alignment.
            Select Case TextAlign
                Case HorizontalAlignment.Left
                    xFormatter.Alignment = XParagraphAlignment.Left
                Case HorizontalAlignment.Center
                    xFormatter.Alignment = XParagraphAlignment.Center
                Case HorizontalAlignment.Right
                    xFormatter.Alignment = XParagraphAlignment.Right
            End Select

            ' The box moves 2 units right, and CInt rounds both coordinates to whole numbers with
            ' halves going to even. For example, Left 10.5 and Top 3.5 become 12 and 4.
            Dim left As Point = New Point(CInt(layoutRectangle.Left + 2), CInt(layoutRectangle.Top))
            layoutRectangle.Location = left

            ' A zero width or height is replaced by the measured text size. Because MeasureString
            ' pads by 0.00001, the result is above zero even for empty text.
            If layoutRectangle.Width = 0 Then
                layoutRectangle.Width = MeasureString(s, font).Width
            End If

            If layoutRectangle.Height = 0 Then
                layoutRectangle.Height = MeasureString(s, font).Height
            End If


            If layoutRectangle.Width < 0 Then
                layoutRectangle.Width = 0
            End If

            If layoutRectangle.Height < 0 Then
                layoutRectangle.Height = 0
            End If

            xFormatter.LayoutRectangle = layoutRectangle

            Try
                xFormatter.DrawString(s, xFont, CType(brush, XBrush), layoutRectangle, XStringFormats.TopLeft)
            Catch ex As ArgumentException
                ' The text, font, alignment, box and clip bounds go into the message, and the
                ' original exception is kept as the inner exception.
                Throw New ArgumentException(String.Format("Probleme bei PDF DrawString. String: {0}, Font-Size: {1}, Font-Family: {2}, FontStyle:{3}, Align: {4}, Bounds: {5}, ClipBounds: {6}",
                                                         s,
                                                         xFont.Height,
                                                         xFont.Name,
                                                         xFont.Style,
                                                         TextAlign,
                                                         layoutRectangle.ToString,
                                                         RefGraphics.Graphics.ClipBounds.ToString()),
                                            ex)
            End Try
        End Sub

        Public Sub DrawString(ByVal s As String, ByVal font As Font, ByVal foreColor As Color, ByVal rect As RectangleF, ByVal charWidth As Single, Optional ByVal TextAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
            Dim rectChar As RectangleF
            ' Uses the same cell grid as RenderGraphics: whole cells that fit, text cut to that
            ' count, and Center or Right shifting by whole empty cells.
            Dim maxChars As Integer = CInt(Math.Truncate(rect.Width / charWidth))

            If s.Length > maxChars Then
                s = s.Substring(0, maxChars)
            End If

            Dim emptySpace As Integer = maxChars - s.Length
            If TextAlign = HorizontalAlignment.Center Then
                rect.Offset((emptySpace \ 2) * charWidth, 0)
            ElseIf TextAlign = HorizontalAlignment.Right Then
                rect.Offset(emptySpace * charWidth, 0)
            End If


            Dim xFont As XFont = ConvertFontToXFont(font)
            Dim x As Single = rect.Left

            Dim xFormatter As New XTextFormatter(RefGraphics)
            ' The formatter's alignment centers each character horizontally within its cell.
            xFormatter.Alignment = XParagraphAlignment.Center

            Using b As New SolidBrush(foreColor)
                Dim c As Char
                Try
                    For Each c In s
                        rectChar = New RectangleF(x, rect.Y, charWidth, rect.Height)
                        ' Trimming turns a space into an empty string, so a blank cell draws
                        ' nothing but still advances x.
                        xFormatter.DrawString(c.ToString.TrimEnd, xFont, CType(b, XBrush), rectChar, XStringFormats.TopLeft)
                        x = CSng(x + charWidth)
                    Next c
                Catch ex As ArgumentException
                    ' rectChar holds the cell being drawn when the formatter threw, so the message
                    ' shows where it failed.
                    Throw New ArgumentException(String.Format("Probleme bei PDF DrawString. String: {0}, Font-Size: {1}, Font-Family: {2}, FontStyle:{3}, Align: {4}, Bounds: {5}, ClipBounds: {6}",
                                                             s,
                                                             xFont.Height,
                                                             xFont.Name,
                                                             xFont.Style,
                                                             TextAlign,
                                                             rectChar.ToString,
                                                             RefGraphics.Graphics.ClipBounds.ToString()),
                                                ex)
                End Try
            End Using
        End Sub

        Public Function MeasureString(ByVal text As String, ByVal font As Font) As SizeF Implements IRenderable.MeasureString
            Dim xs As XSize = RefGraphics.MeasureString(text, ConvertFontToXFont(font))
            ' Adds 0.00001 to each dimension, so a measured size is never exactly zero.
            Dim size As New SizeF(CSng(xs.Width + 0.00001), CSng(xs.Height + 0.00001))
            Return size
        End Function


        Public Sub DrawImage(ByVal image As Image, ByVal Rect As RectangleF) Implements IRenderable.DrawImage
            Try
                ' On any exception from the first attempt, the image is scaled to the target size,
                ' truncated to whole pixels, and drawn again.
                RefGraphics.DrawImage(image, Rect)
            Catch ex As Exception
                Dim scaled As Image = image.Scale(Rect.Size.ToSize, Imaging.PixelFormat.DontCare)
                RefGraphics.DrawImage(scaled, Rect)
                ' Scale hands back the image itself when it already has that size.
                If scaled IsNot image Then scaled.Dispose()
            End Try

        End Sub

        Public Sub DrawLine(ByVal pen As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) Implements IRenderable.DrawLine
            RefGraphics.DrawLine(ConvertPenToXPen(pen), x1, y1, x2, y2)
        End Sub

        Public Sub DrawElipse(ByVal pen As Pen, ByVal rect As RectangleF) Implements IRenderable.DrawElipse
            RefGraphics.DrawEllipse(ConvertPenToXPen(pen), rect)
        End Sub

        Public Sub FillElipse(ByVal brush As Brush, ByVal rect As RectangleF) Implements IRenderable.FillElipse
            ' The brush overload of DrawEllipse fills the ellipse; FillRect below uses
            ' DrawRectangle the same way.
            RefGraphics.DrawEllipse(ConvertBrushToXBrush(brush), rect)
        End Sub


        Public Sub DrawRect(ByVal pen As Pen, ByVal rect As RectangleF) Implements IRenderable.DrawRect
            RefGraphics.DrawRectangle(ConvertPenToXPen(pen), rect)
        End Sub
        Public Sub FillRect(ByVal brush As Brush, ByVal rect As RectangleF) Implements IRenderable.FillRect
            RefGraphics.DrawRectangle(ConvertBrushToXBrush(brush), rect)
        End Sub

        ''' <summary>
        ''' The graphics state saved before the current transform and clip were applied; restoring
        ''' it undoes both.
        ''' </summary>
        Private originalTransformState As XGraphicsState
        Private currentTransform As XMatrix

        Private currentClipBounds As RectangleF
        ''' <summary>
        ''' True when SetClipBounds ran after the latest SetTransform; this decides whether the clip
        ''' goes after or before the transform.
        ''' </summary>
        Private clipWasSetAfterTransform As Boolean
        ''' <summary>
        ''' Stays True once any clip was set, so later transforms keep re-applying the last clip.
        ''' </summary>
        Private clipWasSet As Boolean

        Public Function GetTransform() As Matrix Implements IRenderable.GetTransform
            ' Returns a GDI+ copy of the stored matrix, not one read back from the XGraphics.
            Return currentTransform.ToGdiMatrix()
        End Function

        Public Sub SetTransform(ByVal newMatrix As Matrix) Implements IRenderable.SetTransform
            ' A new transform makes any earlier clip count as set before it, so that clip is
            ' re-applied in untransformed coordinates.
            clipWasSetAfterTransform = False
            currentTransform = ConvertMatrixToXMatrix(newMatrix)

            UpdateTransformAndClip()
        End Sub

        Public ReadOnly Property ClipBounds As RectangleF
            Get
                Return currentClipBounds
            End Get
        End Property

        Public Sub SetClipBounds(ByVal clipBounds As RectangleF) Implements IRenderable.SetClipBounds
            clipWasSetAfterTransform = True
            clipWasSet = True
            currentClipBounds = clipBounds
            UpdateTransformAndClip()
        End Sub

        Private Sub UpdateTransformAndClip()
            ' Each update starts from the saved state, so earlier transforms and clips do not pile
            ' up. A fresh state is saved at once for the next update.
            Me.RefGraphics.Restore(originalTransformState)

            originalTransformState = Me.RefGraphics.Save()

            ' When the clip comes after the transform, its rectangle is in transformed
            ' coordinates; otherwise the clip is applied first and the transform follows. Example:
            ' translating by (100, 0) and then clipping (0, 0, 50, 50) limits drawing to page x
            ' 100 to 150. Clipping first and then translating limits it to x 0 to 50.
            If Me.clipWasSetAfterTransform Then
                Me.RefGraphics.MultiplyTransform(Me.currentTransform)
                Me.RefGraphics.IntersectClip(Me.currentClipBounds)
            Else
                If Me.clipWasSet Then
                    Me.RefGraphics.IntersectClip(Me.currentClipBounds)
                End If
                Me.RefGraphics.MultiplyTransform(Me.currentTransform)
            End If
        End Sub
#End Region


        Private Shared Function ConvertFontToXFont(ByVal font As Font) As XFont
            Try
                ' The font first passes through AsWorldUnit, and fonts are not embedded in the
                ' PDF. Any failure is reported as an InvalidCastException whose message names the
                ' font.
                Return New XFont(font.AsWorldUnit(), New XPdfFontOptions(PdfFontEmbedding.None))
            Catch ex As Exception
                Throw New InvalidCastException(String.Format("Die Schrift ""{0}"" konnte nicht auf das PDF-Dokument angewendet werden", font.Name))
            End Try
        End Function

        Private Shared Function ConvertPenToXPen(ByVal pen As Pen) As XPen
            Return CType(pen, XPen)
        End Function

        Private Shared Function ConvertMatrixToXMatrix(ByVal m As Matrix) As XMatrix
            ' GDI+ Elements are ordered m11, m12, m21, m22, dx, dy, which matches the XMatrix
            ' constructor.
            Dim elements As Single() = m.Elements
            Dim matrix As New XMatrix(elements(0), elements(1), elements(2), elements(3), elements(4), elements(5))

            Return matrix
        End Function

        Private Shared Function ConvertBrushToXBrush(ByVal brush As Brush) As XBrush
            Return CType(brush, XBrush)
        End Function
    End Class
End Namespace
