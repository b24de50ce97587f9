Imports FormPrinter.Gui_FP.Gui.SetupWindow

Namespace Gui_FP.Gui.FPWindows
Partial Public Class SetupWindowScannerType
    Inherits SetupWindowBase

End Class
End Namespace
