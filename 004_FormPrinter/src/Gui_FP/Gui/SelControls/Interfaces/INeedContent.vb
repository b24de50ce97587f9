Imports System.Windows.Forms

Namespace Gui_FP.Gui.SelControls.Interfaces
	''' <summary>
	''' A <see cref="SelectableControlBase">SelControl</see> that can live
	''' with or without content.
	''' </summary>
	''' <remarks>
	''' Controls implementing this interfaces can have a <em>need content</em>
	''' setted or set to false. This simply defines whether a SelControl
	''' must have certain data to be sucessfully exported.
	''' </remarks>
	Public Interface INeedContent
		''' <summary>
		''' If true, the control needs Content.
		''' </summary>
		Property NeedContent() As Boolean
		''' <summary>
		''' If true, the control shows a special background
		''' if no Content exists, else it doesn't!
		''' </summary>
		Property ShowNeedContent() As Boolean
	End Interface
End Namespace
