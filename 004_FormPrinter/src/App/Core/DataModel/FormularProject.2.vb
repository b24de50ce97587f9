Imports AppWorkspace.AppWorkspace
Imports FormPrinter.Gui_FP.Gui.SelControls

Namespace App.Core.DataModel
	''' <summary>
	''' Represents the file that is opened and designed by the user
	''' including the data link of all objects displayed on it.
	''' </summary>
	Partial Public NotInheritable Class FormularProject
		Implements IDisposable

		''' <summary>
		''' Lazy: objects are yielded page by page, in page order.
		''' </summary>
		Private Iterator Function GetSelControls() As IEnumerable(Of SelectableControlBase)
			For Each page As AppWorkspacePage In Pages
				For Each data As ISelectableObject In page.Objects
					' Every page object must be a SelectableControlBase, or DirectCast throws
					' InvalidCastException mid-enumeration.
					Yield DirectCast(data, SelectableControlBase)
				Next
			Next
		End Function

	End Class
End Namespace
