' Draws plain text from an ITextContentProvider, measures its preferred size and detects whether
' wrapped text overflows its content area. GetDrawBounds supplies the rectangle for both drawing
' and the overflow check. IsContentOverflow decides from measured height where it can, and
' otherwise draws the text for real and inspects the pixels.
Imports System.Drawing.Text
Imports System.Runtime.CompilerServices
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.SelControls

''' <summary>
''' Implements the rendering aspect
''' </summary>
Public Class SimpleTextRenderService
    Private ReadOnly sourceProvider As ITextContentProvider
    Private ReadOnly sizeAware As Boolean

    Public Sub New(sourceProvider As ITextContentProvider, sizeAware As Boolean)
        If sourceProvider Is Nothing Then
            Throw New ArgumentNullException("sourceProvider")
        End If

        Me.sourceProvider = sourceProvider
        Me.sizeAware = sizeAware
    End Sub

    Public Function GetPreferedSize() As SizeF
        Using bmp = New Bitmap(2, 2)
            Using g = Graphics.FromImage(bmp)

                g.TextRenderingHint = TextRenderingHint.AntiAlias

                Using stringFormat = New StringFormat()
                    Dim text = sourceProvider.Text

                    ' Text ending in CR plus one character, such as CR LF, gets a space appended
                    ' so the final empty line counts in the height. Text must not be Nothing.
                    If text.Length >= 2 AndAlso text(text.Length - 2) = ControlChars.Cr Then
                        text += " "
                    End If

                    stringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                    ' A width of 0 measures without wrapping. MeasureTrailingSpaces makes trailing
                    ' spaces add to the width.
                    Return g.MeasureString(text, sourceProvider.Font, 0, stringFormat)
                End Using
            End Using
        End Using
    End Function

    Public Sub RenderContent(context As IRenderable, content As String)
        Dim drawBounds = GetDrawBounds()
        RenderContentInternal(context, content, drawBounds, sourceProvider.ForeColor)
    End Sub

    Private Sub RenderContentInternal(context As IRenderable, content As String, drawBounds As RectangleF, foreColor As Color)
        context.DrawString(content, sourceProvider.Font, foreColor, drawBounds, sourceProvider.TextAlign)

    End Sub

    Public Function IsContentOverflow() As Boolean
        Dim controlRect = GetDrawBounds()
        controlRect.X = 0
        controlRect.Y = 0

        Dim spaceControlRect = controlRect
        Dim textFont = sourceProvider.Font
        ' The test area is the content area moved to the origin plus one extra font line below it.
        ' Only ink falling into that extra line counts as overflow.
        spaceControlRect.Height += textFont.Height

        Using bmp = New Bitmap(CInt(spaceControlRect.Width + 1), CInt(spaceControlRect.Height + 1))

            ' Autoscale Textobjekt: kontrollieren ob der Inhalt nach Skalierung im SelText Objekt Platz Findet
            Using g = Graphics.FromImage(bmp)
                g.TextRenderingHint = TextRenderingHint.AntiAlias

                Dim r2 = New RenderGraphics(g)

                ' Text zeichnen auf bmp
                Dim text = sourceProvider.Text
                Dim textSize = g.MeasureString(text, textFont, CInt(spaceControlRect.Width))

                ' Example with content height 40 and font height 15: a measured height under 40
                ' fits, and 55 or more overflows. Anything from 40 up to 55 goes on to the pixel
                ' test.
                If textSize.Height < controlRect.Height Then Return False
                If textSize.Height >= spaceControlRect.Height Then Return True

                RenderContentInternal(r2, text, spaceControlRect, Color.Black)
            End Using

            ' Kontrollieren ob auf bmp unterhalb des Inhaltsbereichs Pixel vorhanden sind
            Dim checkRegion = New Rectangle(CInt(controlRect.X), CInt(controlRect.Bottom), CInt(controlRect.Width), CInt(spaceControlRect.Height - controlRect.Bottom))
            ' The strip is locked from the content bottom to the bitmap's test height. Any nonzero
            ' byte there counts as drawn text spilling past the content area.
            Dim data = bmp.LockBits(checkRegion, Imaging.ImageLockMode.[ReadOnly], Imaging.PixelFormat.Format32bppArgb)
            Dim byteData = data.CopyToArray()
            bmp.UnlockBits(data)
            Return byteData.Any(Function(x) x > 0)
        End Using
    End Function

    ''' <summary>
    ''' When sizeAware is false, the rectangle grows by 100 each way. Left alignment shifts it 2
    ''' left and widens it by 2; right alignment shifts it 4 left and widens it by 6. For example, a
    ''' size-aware (10,10,100,20) becomes (8,10,102,20) for left and (6,10,106,20) for right, and
    ''' stays unchanged for center.
    ''' </summary>
    Private Function GetDrawBounds() As RectangleF
        Dim controlRect = sourceProvider.ContentRect

        If Not sizeAware Then
            controlRect.Width += 100
            controlRect.Height += 100
        End If

        'Anpassungen um ein besseres Druckbild zu erhalten (gleich dem Vorschaubild)
        Select Case sourceProvider.TextAlign
            Case HorizontalAlignment.Left
                controlRect.X -= 2
                controlRect.Width += 2
            Case HorizontalAlignment.Right
                controlRect.X -= 4
                controlRect.Width += 6
        End Select

        Return controlRect

    End Function


End Class

End Namespace
