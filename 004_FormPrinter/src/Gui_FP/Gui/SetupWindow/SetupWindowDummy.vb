Namespace Gui_FP.Gui.SetupWindow
Public Class SetupWindowDummy
    Inherits SetupWindowBase

    Public Sub New(setupFile As SetupWindowFile)
        Call MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Must follow InitializeComponent, which creates TabControl1; before it the field is
        ' Nothing.
        TabControl1.HideTabs = True

        Call SetSetupFile(setupFile)

    End Sub

End Class
End Namespace
