' The simple-print variant of the dialog controller. After the base setup it sets the plain print
' title and button text. It offers printing pages individually only when there is more than one
' distinct page, and it hides the records option. It adds no handling of property changes of its
' own.
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Common.License

Namespace Gui_FP.GuiLogic.Printing
    Public Class SimplePrintCustomPrintDialogController(Of TResult)
        Inherits CustomPrintDialogControllerBase(Of TResult)

        Public Sub New(inner As App.Common.ChainTask.IChainTask(Of IEnumerable(Of PageWithContent), Drawing.Printing.PrintDocument, TResult), printDataBag As App.Core.OutputTasks.IPrintDataBag, paperSizeSelector As IPaperSizeSelector, licenseManager As ILicenseManager, calibrationServiceFactory As Func(Of Drawing.Printing.PrintDocument, ICalibrationService), model As CustomPrintDialogModel)
            MyBase.New(inner, printDataBag, paperSizeSelector, licenseManager, calibrationServiceFactory, model)
        End Sub

        Protected Overrides Sub InitializeModel(pageCount As Integer)
            MyBase.InitializeModel(pageCount)

            _model.Title = "Drucken"
            _model.PrintButtonText = "&Drucken"
            ' pageCount is the number of distinct pages counted by the base class, so a single
            ' page with several entries still hides this option.
            _model.PrintPagesIndividuallyVisible = pageCount > 1
            _model.PrintPagesIndividuallyEnabled = True
            _model.PrintRecordsIndividuallyVisible = False
        End Sub
    End Class
End Namespace
