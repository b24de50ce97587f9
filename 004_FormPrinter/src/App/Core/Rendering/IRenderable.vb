Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports FormPrinter.Gui_FP.Gui.SelControls.Interfaces

Namespace App.Core.Rendering
	''' <summary>
	''' Provides access to methods used for rendering.
	''' </summary>
	''' <remarks>
	''' The implemntation probably can't set some of clip,smooth or filtering,....
	''' so the implementation is the backend and will perform the different drawing
	''' behaviour given a certain result. At the end the image must look equal
	''' on the screen and on print (or at least with the least possible difference).
	''' </remarks>
	Public Interface IRenderable
		''' <summary>
		''' The horizontal resolution of the graphic, in dots per inch.
		''' </summary>
		ReadOnly Property DpiX() As Single
		''' <summary>
		''' The vertical resolution of the graphic, in dots per inch.
		''' </summary>
		ReadOnly Property DpiY() As Single

		''' <summary>
		''' Sets the clip bounds.
		''' </summary>
		Sub SetClipBounds(newClipBounds As RectangleF)

		''' <summary>
		''' Return the current Transform for drawing.
		''' </summary>
		''' <returns>The current Transform</returns>
		Function GetTransform() As Matrix

		''' <summary>
		''' Set the current Transform for drawing.
		''' </summary>
		''' <param name="newMatrix">The new Transform</param>
		Sub SetTransform(newMatrix As Matrix)

		''' <summary>
		''' Draws the specified text string in the specified rectangle with the specified font and brush.
		''' </summary>
		''' <param name="s">The string to draw.</param>
		''' <param name="font">Font to draw s with.</param>
		''' <param name="brush">Brush to draw s with.</param>
		''' <param name="layoutRectangle">Rectangle that specifies the location to draw s in.</param>
		''' <param name="TextAlign">The text's alignment.</param>
		Sub DrawString(s As String, font As Font, brush As Brush, layoutRectangle As RectangleF, Optional TextAlign As HorizontalAlignment = HorizontalAlignment.Left)
		''' <summary>
		''' Draws the specified text string inside the rectangle with the specified font and brush.
		''' Charwidth specifies the width of a single character inside the string. The implementation
		''' should scale the string to fit.
		''' </summary>
		''' <param name="s">The string to draw.</param>
		''' <param name="font">Font to draw s with. If shrunk to fit, the implementation might alter the font size.</param>
		''' <param name="foreColor">Color to draw s with.</param>
		''' <param name="rect">Rectangle that specifies the location to draw s in.</param>
		''' <param name="charWidth">The width of a single character inside the string.</param>
		''' <param name="TextAlign">The text's alignment.</param>
		Sub DrawString(s As String, font As Font, foreColor As Color, rect As RectangleF, charWidth As Single, Optional TextAlign As HorizontalAlignment = HorizontalAlignment.Left)
		''' <summary>
		''' Gets the in this graphic object's unit the size of a certain text.
		''' </summary>
		''' <param name="text">The text to measure.</param>
		''' <param name="font">The font of the measured text.</param>
		''' <returns>The size in this graphic object's unit.</returns>
		Function MeasureString(text As String, font As Font) As SizeF

		''' <summary>
		''' Draws the specified line.
		''' </summary>
		''' <param name="pen">Pen to use. Should be Pens.Black without alpha transculency.</param>
		''' <param name="x1">x1 of the line.</param>
		''' <param name="y1">y1 of the line.</param>
		''' <param name="x2">x2 of the line.</param>
		''' <param name="y2">y2 of the line.</param>
		Sub DrawLine(pen As Pen, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
		''' <summary>
		''' Draws the specified image inside the rectangle.
		''' </summary>
		''' <param name="image">Picture to draw.</param>
		''' <param name="rect">rectangle that specifies the location to draw the image.</param>
		Sub DrawImage(image As Image, rect As RectangleF)
		''' <summary>
		''' Draws the specified rectangle.
		''' </summary>
		''' <param name="pen">Pen to use. Should be Pens.Black without alpha transculency.</param>
		''' <param name="rect">The rect to draw.</param>
		Sub DrawRect(pen As Pen, rect As RectangleF)
		''' <summary>
		''' Fills the specified rectangle.
		''' </summary>
		''' <param name="brush">Brush to use. Should be Brushes.Black without alpha transculency</param>
		''' <param name="rect">The rect to draw.</param>
		Sub FillRect(brush As Brush, rect As RectangleF)
		''' <summary>
		''' Draws the elipse bounded by the specified rectangle.
		''' </summary>
		''' <param name="pen">Pen to use. Should be Pens.Black without alpha transculency.</param>
		''' <param name="rect">The bounding rect of the elipse.</param>
		Sub DrawElipse(pen As Pen, rect As RectangleF)
		''' <summary>
		''' Fills the elipse bounded by the specified rectangle.
		''' </summary>
		''' <param name="brush">Brush to use. Should be Brushes.Black without alpha transculency</param>
		''' <param name="rect">The bounding rect of the elipse.</param>
		Sub FillElipse(brush As Brush, rect As RectangleF)
	End Interface
End Namespace
