' Setup actions available to the mapping tab: abort, complete, show the workbook, move back, list
' the available columns, and set the title column index.
Namespace Gui_FP.Gui.FPWindows
  Public Interface ISetupFileForMappingTab

    Sub AbortSetup()

    Sub CompleteSetup()

    Sub ShowWorkbook()

    Sub MovePrevious()

    Function GetAvailableColumns() As IEnumerable(Of String)

    Property DatensatzTitleColumnIndex As Integer

  End Interface
End Namespace
