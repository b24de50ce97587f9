Namespace Gui_FP.Gui.FPWindows.SetupWindow
	''' <summary>
	''' Provides functionality to manage a datasource connection and
	''' fill the form's data.
	''' </summary>
	Public Interface IDataConnectMappingTab
		''' <summary>
		''' Shows the tab's page and fills it with given information.
		''' </summary>
		''' <param name="data">The data to choose the file and sheet from.</param>
		Sub ShowTab(data As SetupWindowFile_DataConnect)
		''' <summary>
		''' Hides the tab's page.
		''' </summary>
		Sub HideTab()
	End Interface
End Namespace
