' Open choices: don't open, open in Explorer, or execute.
Namespace Gui_FP.GuiLogic
  Public Enum OpenBehaviour
    DontOpen
    OpenInExplorer
    Execute
  End Enum
End Namespace
