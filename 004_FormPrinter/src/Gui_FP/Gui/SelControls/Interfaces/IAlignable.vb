Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Namespace Gui_FP.Gui.SelControls.Interfaces
	''' <summary>
	''' A control implementing a TextAlign property
	''' </summary>
	Public Interface IAlignable
		''' <summary>
		''' Alignment of the text inside the object.
		''' </summary>
		''' <value>Alignment left, center (or middle) or right</value>
		Property TextAlign() As HorizontalAlignment
	End Interface
End Namespace
