Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports FormPrinter.App.Common.Print

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Renders onto a PDF page through PdfSharp. Callers draw in hundredths of an inch.
    ''' </summary>
    Public Class RenderPdf
        Implements IRenderable

        ''' <summary>
        ''' Caches the solid brushes for each color. 
        ''' This is essential, because creating a brush each time is very memory intense.
        ''' </summary>
        ''' <remarks></remarks>
        Shared ReadOnly brushCache As New AutoDisposeCache(Of Color, SolidBrush)(300)

        Private ReadOnly Property RefGraphics As XGraphics

        Public ReadOnly Property DpiX As Single Implements IRenderable.DpiX
            Get
                Return MeasureGraphics.DpiX
            End Get
        End Property

        Public ReadOnly Property DpiY As Single Implements IRenderable.DpiY
            Get
                Return MeasureGraphics.DpiY
            End Get
        End Property

        Private Shared Function GetBrush(foreColor As Color) As SolidBrush
            Return brushCache.GetOrAdd(foreColor, Function(key)
                                                      Return New SolidBrush(foreColor)
                                                  End Function)
        End Function

        Public Sub New(refPage As PdfPage)
            ' Inch units scaled by 1/100 make one drawing unit equal 1/100 inch. For example, x =
            ' 850 lands 8.5 inches from the left edge.
            _RefGraphics = XGraphics.FromPdfPage(refPage, XGraphicsUnit.Inch)

            RefGraphics.ScaleTransform(1 / 100)

            ' This saved state is the baseline that UpdateTransformAndClip restores before it
            ' applies clip and transform again.
            originalTransformState = RefGraphics.Save
        End Sub

        ''' <summary>
        ''' Drawing a string into given rectangle. 
        ''' Chars, that do not fit in the line width, are not printed. 
        ''' To print them, use a larger rect and the automatically generated linebreak.
        ''' It does not handle tabs, only spaces.
        ''' </summary>
        ''' <param name="layoutRectangle"></param>
        ''' <remarks></remarks>
        Public Sub DrawString(s As String, font As Font, foreColor As Color, layoutRectangle As RectangleF, Optional textAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
            ' Trailing whitespace is dropped before measuring and layout. A Nothing string throws
            ' here.
            s = s.TrimEnd
            Dim xFont As XFont = ConvertFontToXFont(font)
            Dim tf As PdfSharp.Drawing.Layout.XTextFormatter = New PdfSharp.Drawing.Layout.XTextFormatter(RefGraphics)

            Select Case textAlign
                Case HorizontalAlignment.Left
                    tf.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Left
                Case HorizontalAlignment.Center
                    tf.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Center
                Case HorizontalAlignment.Right
                    tf.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Right
            End Select
            ' Text is shifted 2 units (0.02 inch) to the right. The new Location is a Point, so
            ' Left and Top are rounded to whole units.
            layoutRectangle.Location = New Point(layoutRectangle.Left + 2, layoutRectangle.Top)

            ' A zero width or height means "fit the text", and it is replaced by the measured
            ' size.
            If layoutRectangle.Width = 0 Then layoutRectangle.Width = Me.MeasureString(s, font).Width
            If layoutRectangle.Height = 0 Then layoutRectangle.Height = MeasureString(s, font).Height

            ' Negative sizes are clamped to zero before they reach the formatter.
            If layoutRectangle.Width < 0 Then layoutRectangle.Width = 0
            If layoutRectangle.Height < 0 Then layoutRectangle.Height = 0

            tf.LayoutRectangle = ToXRect(layoutRectangle)

            ' The container scopes the text clip. EndContainer in Finally restores the previous
            ' clip and transform even if drawing throws.
            Dim stateBeforeTextClip As XGraphicsContainer = RefGraphics.BeginContainer()
            ' Sichere den vorherigen status des Graphics Objects

            ' Prevent drawing of text below the clipping area. (It can only be previewed
            ' when the whole text is visible. Otherwise the additional lines would be hidden.)
            Dim lineHeight = xFont.GetHeight()
            ' The clip height is cut down to whole lines, so a partly fitting line is hidden
            ' completely. For example, height 50 with line height 14 gives 42, which is three
            ' lines.
            Dim adaptedHeight As Double = layoutRectangle.Height - layoutRectangle.Height Mod lineHeight
            Dim clipRectangle1 As RectangleF = New RectangleF(layoutRectangle.Left, layoutRectangle.Top, layoutRectangle.Width, adaptedHeight)
            Try
                RefGraphics.IntersectClip(ToXRect(clipRectangle1))
                tf.DrawString(s, xFont, ConvertBrushToXBrush(GetBrush(foreColor)), ToXRect(layoutRectangle), XStringFormats.TopLeft)
            Catch ex As ArgumentException
                ' The exception is rethrown with the text, font and bounds attached. The original
                ' is kept as the inner exception.
                Throw New ArgumentException($"Probleme bei PDF DrawString. String: {s}, Font-Size: {xFont.Height}, Font-Family: {xFont.Name}, FontStyle:{xFont.Style}, Align: {textAlign}, Bounds: {layoutRectangle.ToString}, ClipBounds: {currentClipBounds.ToString}", ex)
            Finally
                RefGraphics.EndContainer(stateBeforeTextClip)
            End Try
        End Sub

        ''' <summary>
        ''' Draws each character centred in its own cell of width charWidth, and characters beyond
        ''' the last whole cell are cut off. A charWidth of zero gives an infinite quotient, and
        ''' CInt then throws OverflowException.
        ''' </summary>
        Public Sub DrawString(s As String, font As Font, foreColor As Color, rect As RectangleF, charWidth As Single, Optional ByVal textAlign As HorizontalAlignment = HorizontalAlignment.Left) Implements IRenderable.DrawString
            'Calculate free chars
            Dim maxChars As Integer = CInt(Math.Truncate(rect.Width / charWidth))

            'Cut to many chars off
            If s.Length > maxChars Then s = s.Substring(0, maxChars)

            'Get free chars
            Dim freeChars As Integer = maxChars - s.Length


            If textAlign = HorizontalAlignment.Center Then
                ' Centring halves the free cells with integer division. For example, 10 cells
                ' holding 3 characters leave 7 free, so the text starts 3 cells in.
                rect.Offset((freeChars \ 2) * charWidth, 0)
            ElseIf textAlign = HorizontalAlignment.Right Then
                rect.Offset(freeChars * charWidth, 0)
            End If

            Dim xFont As XFont = ConvertFontToXFont(font)
            Dim xPos As Single = rect.Left
            Dim charRect As RectangleF
            Dim tf As PdfSharp.Drawing.Layout.XTextFormatter = New PdfSharp.Drawing.Layout.XTextFormatter(RefGraphics)
            tf.Alignment = PdfSharp.Drawing.Layout.XParagraphAlignment.Center

            Dim brush As XBrush = ConvertBrushToXBrush(GetBrush(foreColor))

            Try
                'Draw chars one by one
                For Each c As Char In s
                    charRect = New RectangleF(xPos, rect.Y, charWidth, rect.Height)
                    ' TrimEnd turns a space into an empty string, so spaces draw nothing but still
                    ' advance the position.
                    tf.DrawString(c.ToString.TrimEnd, xFont, brush, ToXRect(charRect), XStringFormats.TopLeft)
                    xPos += +charWidth
                Next
            Catch ex As ArgumentException
                Throw New ArgumentException($"Probleme bei PDF DrawString. String: {s}, Font-Size: {xFont.Height}, Font-Family: {xFont.Name}, FontStyle:{xFont.Style}, Align: {textAlign}, Bounds: {charRect.ToString}, ClipBounds: {currentClipBounds.ToString}", ex)
            End Try
        End Sub

        Public Function MeasureString(text As String, font As Font) As SizeF Implements IRenderable.MeasureString
            'Original function needs way too long
            Dim xFont As XFont = ConvertFontToXFont(font)
            Dim xSize As XSize = RefGraphics.MeasureString(text, xFont)
            ' A line is as high as DrawString's line height, so a measured text fits its whole-line clip.
            Return New SizeF(xSize.Width + 0.00001, xFont.GetHeight() + 0.00001)
        End Function

        Public Sub DrawImage(image As Image, rect As RectangleF) Implements IRenderable.DrawImage
            Try
                RefGraphics.DrawImage(ToXImage(image), ToXRect(rect))
            Catch ex As Exception
                ' If drawing fails, the image is scaled to the target size in whole pixels and
                ' drawn again. A second failure propagates.
                Dim scaled As Image = image.Scale(rect.Size.ToSize, PixelFormat.DontCare)
                RefGraphics.DrawImage(ToXImage(scaled), ToXRect(rect))
                ' Scale hands back the image itself when it already has that size.
                If scaled IsNot image Then scaled.Dispose()
            End Try
        End Sub

        Public Sub DrawLine(pen As Pen, x1 As Single, y1 As Single, x2 As Single, y2 As Single) Implements IRenderable.DrawLine
            RefGraphics.DrawLine(ConvertPenToXPen(pen), x1, y1, x2, y2)
        End Sub

        Public Sub DrawElipse(pen As Pen, rect As RectangleF) Implements IRenderable.DrawElipse
            RefGraphics.DrawEllipse(ConvertPenToXPen(pen), ToXRect(rect))
        End Sub

        Public Sub FillElipse(brush As Brush, rect As RectangleF) Implements IRenderable.FillElipse
            ' PdfSharp's DrawEllipse and DrawRectangle overloads that take a brush fill the shape.
            RefGraphics.DrawEllipse(ConvertBrushToXBrush(brush), ToXRect(rect))
        End Sub

        Public Sub DrawRect(pen As Pen, rect As RectangleF) Implements IRenderable.DrawRect
            RefGraphics.DrawRectangle(ConvertPenToXPen(pen), ToXRect(rect))
        End Sub

        Public Sub FillRect(brush As Brush, rect As RectangleF) Implements IRenderable.FillRect
            RefGraphics.DrawRectangle(ConvertBrushToXBrush(brush), ToXRect(rect))
        End Sub

        Public Function GetTransform() As Matrix Implements IRenderable.GetTransform
            ' Returns the matrix last passed to SetTransform, starting from identity. The
            ' constructor's 1/100 scale is not part of it.
            With currentTransform
                Return New Matrix(CSng(.M11), CSng(.M12), CSng(.M21), CSng(.M22), CSng(.OffsetX), CSng(.OffsetY))
            End With
        End Function

        Private originalTransformState As XGraphicsState
        Private currentTransform As XMatrix = XMatrix.Identity
        ' Half the extremes: MinValue + MaxValue would put the right and bottom edges at 0.
        Private currentClipBounds As RectangleF = New RectangleF(Single.MinValue / 2, Single.MinValue / 2, Single.MaxValue, Single.MaxValue)

        ''' <summary>
        ''' Tracks if the last update of either transform of clip information was
        ''' a transformation update. Is used to provide the correct calculation
        ''' order for clip and transform with the PDFSharp library in <see cref="UpdateTransformAndClip" />. 
        ''' 
        ''' Background: PDFSharp maintains a graphics state stack (<see cref="XGraphics.Save"/> and <see cref="XGraphics.Restore(XGraphicsState)"/>.
        ''' One problem is that the the current transform state and the current clipping region are not audited by this stack.
        ''' Therefore both are being set when either one is set. For typical applications this isn't a problem, 
        ''' because the clipping region is set first and the transform is modified incrementally. 
        ''' When only clipping is changed, first the clipping must be set and then the transform.
        ''' </summary>
        ''' <remarks></remarks>
        Private clipWasSetAfterTransform As Boolean = True


        Public Sub SetTransform(newMatrix As Matrix) Implements IRenderable.SetTransform
            clipWasSetAfterTransform = False
            currentTransform = ConvertMatrixToXMatrix(newMatrix)
            UpdateTransformAndClip()
        End Sub


        Public ReadOnly Property ClipBounds() As RectangleF
            Get
                Return currentClipBounds
            End Get
        End Property

        Public Sub SetClipBounds(clipBounds As RectangleF) Implements IRenderable.SetClipBounds
            clipWasSetAfterTransform = True
            currentClipBounds = clipBounds
            UpdateTransformAndClip()
        End Sub

        Private Sub UpdateTransformAndClip()
            ' Clips can only be intersected, so restoring the baseline is the only way to widen
            ' one. Saving again keeps a baseline for the next update.
            RefGraphics.Restore(originalTransformState)
            originalTransformState = RefGraphics.Save()

            ' The order decides which space the clip is in. A clip applied after the transform
            ' uses transformed coordinates, while a clip applied before it uses page units.
            If clipWasSetAfterTransform Then
                RefGraphics.MultiplyTransform(currentTransform)
                RefGraphics.IntersectClip(ToXRect(currentClipBounds))
            Else
                RefGraphics.IntersectClip(ToXRect(currentClipBounds))
                RefGraphics.MultiplyTransform(currentTransform)
            End If
        End Sub

        Private Shared Function ConvertFontToXFont(font As Font) As XFont
            Try
                ' Unicode encoding lets characters outside the ANSI range render. Any failure
                ' becomes an InvalidCastException naming the font, with the original exception not
                ' attached.
                If gdiFontAccess Then
                    Try
                        Return New XFont(font.AsWorldUnit, New XPdfFontOptions(PdfFontEncoding.Unicode))
                    Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
                        ' No GDI here (Mono): the font files are found through the font resolver.
                        gdiFontAccess = False
                        PdfSharp.Fonts.GlobalFontSettings.FontResolver = New FontconfigFontResolver()
                    End Try
                End If
                Dim worldFont = font.AsWorldUnit
                Return New XFont(worldFont.FontFamily.Name, worldFont.Size, CType(worldFont.Style, XFontStyle), New XPdfFontOptions(PdfFontEncoding.Unicode))
            Catch ex As Exception
                Throw New InvalidCastException($"Die Schrift ""{font.Name}"" konnte nicht auf das PDF-Dokument angewendet werden")
            End Try
        End Function

        Private Shared Function ConvertPenToXPen(pen As Pen) As XPen
            Return New XPen(XColor.FromArgb(pen.Color.ToArgb), pen.Width) With {.DashStyle = CType(pen.DashStyle, XDashStyle)}
        End Function

        ''' <summary>
        ''' Only solid brushes carry a colour that the PDF takes over; any other brush draws black.
        ''' </summary>
        Private Shared Function ConvertBrushToXBrush(brush As Brush) As XBrush
            Dim solid = TryCast(brush, SolidBrush)
            Return New XSolidBrush(If(solid Is Nothing, XColors.Black, XColor.FromArgb(solid.Color.ToArgb)))
        End Function

        Private Shared Function ToXRect(r As RectangleF) As XRect
            Return New XRect(r.X, r.Y, r.Width, r.Height)
        End Function

        ''' <summary>
        ''' The PdfSharp build served here reads images from a stream (BMP or JPEG); BMP keeps the
        ''' pixels as they are.
        ''' </summary>
        Private Shared Function ToXImage(image As Image) As XImage
            Dim stream As New System.IO.MemoryStream()
            image.Save(stream, ImageFormat.Bmp)
            stream.Position = 0
            Return XImage.FromStream(stream)
        End Function

        ''' <summary>
        ''' Set False once GDI font access failed (no Windows); from then on fonts go by name.
        ''' </summary>
        Private Shared gdiFontAccess As Boolean = True

        ''' <summary>
        ''' Measures like a screen does; the PdfSharp build served here has no Graphics of its own.
        ''' </summary>
        Private Shared ReadOnly MeasureGraphics As Graphics = Graphics.FromImage(New Bitmap(1, 1))

        Private Shared Function ConvertMatrixToXMatrix(m As Matrix) As XMatrix
            Dim elements As Single() = m.Elements()
            ' Copies the six affine elements in the order that Matrix.Elements uses: m11, m12,
            ' m21, m22, dx, dy.
            Return New XMatrix(elements(0), elements(1), elements(2), elements(3), elements(4), elements(5))
        End Function

    End Class
End Namespace
