' Drawing surface with DPI values, clip bounds and a transform matrix, plus text measuring and
' drawing of text, lines, images, rectangles and ellipses.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports FormPrinter.App.Common.Data

Namespace App.Core.OutputTasks
  Public Interface IRenderable
    ReadOnly Property DpiX As Single
    ReadOnly Property DpiY As Single

    Sub SetClipBounds(newClipBounds As RectangleF)
    ''' <summary>
    ''' GetTransform and SetTransform together let a caller keep the current matrix, replace it for
    ''' a drawing step, and put it back afterwards.
    ''' </summary>
    Function GetTransform() As Matrix
    Sub SetTransform(newMatrix As Matrix)

    Sub DrawString(s As String, font As Font, foreColor As Color, layoutRectangle As RectangleF, Optional textAlign As HorizontalAlignment = HorizontalAlignment.Left)
    ''' <summary>
    ''' This overload adds charWidth, which ITextContentProvider gives as a fixed character-cell
    ''' width or -1. Both overloads default to left alignment.
    ''' </summary>
    Sub DrawString(s As String, font As Font, foreColor As Color, rect As RectangleF, charWidth As Single, Optional textAlign As HorizontalAlignment = HorizontalAlignment.Left)
    Function MeasureString(text As String, font As Font) As SizeF
    Sub DrawLine(pen As Pen, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
    Sub DrawImage(image As Image, rect As RectangleF)

    Sub DrawRect(pen As Pen, rect As RectangleF)
    Sub FillRect(brush As Brush, rect As RectangleF)
    Sub DrawElipse(pen As Pen, rect As RectangleF)
    Sub FillElipse(brush As Brush, rect As RectangleF)

  End Interface
End Namespace
