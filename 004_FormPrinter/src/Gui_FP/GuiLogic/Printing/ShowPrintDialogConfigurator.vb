' A chain link that decides whether printer settings must be shown before printing. It sets
' ShouldShowPrinterSettings in the shared bag when the document's printer settings are invalid or
' the chosen paper size is not appropriate, and then passes the data on unchanged. Its effect
' reaches the dialog controllers only if it runs ahead of them in the chain.
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Common.Interactions

Namespace Gui_FP.GuiLogic.Printing
    Public Class ShowPrintDialogConfigurator(Of TResult)
        Inherits App.Common.ChainTask.ChainTaskLink(Of IEnumerable(Of PageWithContent), Drawing.Printing.PrintDocument, TResult)

        Private ReadOnly _printDataBag As IPrintDataBag
        Private ReadOnly _interactions As IUserInteractions

        Public Sub New(inner As App.Common.ChainTask.IChainTask(Of IEnumerable(Of PageWithContent), Drawing.Printing.PrintDocument, TResult), printDataBag As IPrintDataBag, interactions As IUserInteractions)
            MyBase.New(inner)
            _printDataBag = printDataBag
            _interactions = interactions
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), printDocument As Drawing.Printing.PrintDocument) As TResult
            If Not printDocument.PrinterSettings.IsValid Then
                ' The user is told why only when the settings would not have been shown anyway,
                ' that is, when a quick print was requested.
                If Not _printDataBag.ShouldShowPrinterSettings Then
                    _interactions.InformUser("Der Schnelldruck kann nicht ausgeführt werden, da kein Standarddrucker gefunden wurde." & vbNewLine & "Bitte wählen Sie den Drucker, mit welchem gedruckt werden soll.", NotificationLevel.Warning)
                End If
                _printDataBag.ShouldShowPrinterSettings = True
            End If
            If Not _printDataBag.SelectedPaperSizeIsAppropriate Then
                _printDataBag.ShouldShowPrinterSettings = True
            End If
            Return inner.Perform(data, printDocument)
        End Function
    End Class
End Namespace
