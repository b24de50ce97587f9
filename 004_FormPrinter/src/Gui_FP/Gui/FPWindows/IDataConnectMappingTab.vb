' Shows a mapping tab for the given setup data, and hides it.
Namespace Gui_FP.Gui.FPWindows
  Public Interface IDataConnectMappingTab

    Sub ShowTab(data As ISetupFileForMappingTab)

    Sub HideTab()

  End Interface

End Namespace
