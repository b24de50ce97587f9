' Minimal setup window subclass that only runs InitializeComponent on construction.
Namespace Gui_FP.Gui.FPWindows.SetupWindow
Friend Class SetupWindowDummy
    Inherits SetupWindowBase

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
