Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.FPWindows.SetupWindow
	''' <summary>
	''' Represents a setup window that contains a page format.
	''' </summary>
	Public Interface ISetupWindow_ContainsFormat
		''' <summary>
		''' The page format; Nothing until one is chosen.
		''' </summary>
		Property Format() As Nullable(Of USize)
	End Interface
End Namespace
