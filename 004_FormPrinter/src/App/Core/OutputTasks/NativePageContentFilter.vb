' Gives the default element filter for printing and export: an element is kept when its
' SkipForPrintAndExport is False.
Imports FormPrinter.App.Common
Imports FormPrinter.Gui_FP.Gui.SelControls

Namespace App.Core.OutputTasks
Public NotInheritable Class NativePageContentFilter

    Public Shared Function GetDefaultFilterForPrintOrExport() As Func(Of SelectableControlBase, Boolean)
        Return Function(elem)
                   Return Not elem.SkipForPrintAndExport
               End Function
    End Function
End Class
End Namespace
