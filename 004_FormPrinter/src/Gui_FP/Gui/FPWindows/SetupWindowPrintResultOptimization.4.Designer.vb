Namespace Gui_FP.Gui.FPWindows
Partial Class SetupWindowPrintResultOptimization
    Inherits FormPrinter.Gui_FP.Gui.SetupWindow.SetupWindowBase

End Class
End Namespace
