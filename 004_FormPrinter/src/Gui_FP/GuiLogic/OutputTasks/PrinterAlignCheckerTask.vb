' Checks before printing that the printer's paper alignment is known whenever a printer-specific
' virtual paper size is used. If no alignment has been set up for the printer, the user is told
' why the information is needed. The Printer_Align dialog then asks for it. Cancelling that dialog
' aborts the print; otherwise the data continues unchanged down the chain.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.GuiLogic.Printing

Namespace Gui_FP.GuiLogic.OutputTasks

    Public Class PrinterAlignCheckerTask(Of TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), PrintDocument, TResult)

        Private ReadOnly printDataBag As IPrintDataBag

        Public Sub New(inner As IChainTask(Of IEnumerable(Of PageWithContent), PrintDocument, TResult), printDataBag As IPrintDataBag)
            MyBase.New(inner)
            Me.printDataBag = printDataBag
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), document As PrintDocument) As TResult
            Dim VirtualizePaperSize As Boolean = Me.printDataBag.PaperSizeVirtualization = Printing.PaperSizeVirtualization.PrinterSpecificVirtualPaperSize
            ' A stored alignment of zero means no alignment is configured for this printer.
            Dim hasCorrectPrinterAlign As Boolean = CInt(Context.Config.PrinterPaperAlign(document.PrinterSettings.PrinterName)) <> 0

            ' Only virtual paper sizes need the alignment; with any other virtualization setting,
            ' a missing alignment is not checked.
            If VirtualizePaperSize And hasCorrectPrinterAlign = False Then
                Context.Interactions.InformUser("Der Drucker, mit dem das Formular gedruckt werden soll, verweigert das Hinzufügen eines benutzerdefinierten Papierformats." & vbCrLf &
                                                "Um das Formular dennoch korrekt drucken zu können, wird noch eine Information zu Ihrem Drucker benötigt.", NotificationLevel.Attention)
                ' After OK the configuration is not read again here; the print simply continues.
                If Printer_Align.ShowDialog(document.PrinterSettings.PrinterName, Nothing) <> Windows.Forms.DialogResult.OK Then
                    Context.Interactions.InformUser("Druckvorgang wurde durch Benutzer abgebrochen.", NotificationLevel.Cancel)
                    ' AbortException signals a user cancel, after the cancel notice has already
                    ' been shown.
                    Throw New AbortException()
                End If
            End If
            Return MyBase.Perform(data, document)
        End Function
    End Class

End Namespace
