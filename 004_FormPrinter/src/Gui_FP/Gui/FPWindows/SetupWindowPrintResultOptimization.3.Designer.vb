Namespace Gui_FP.Gui.FPWindows
Partial Class SetupWindowPrintResultOptimization
    Inherits FormPrinter.Gui_FP.Gui.SetupWindow.SetupWindowBase

#Region "Windows Form Designer generated code"

#End Region
End Class
End Namespace
