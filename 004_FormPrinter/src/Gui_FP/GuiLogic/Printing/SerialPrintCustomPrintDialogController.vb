' The serial-print variant of the dialog controller. After the base setup it sets the serial-print
' title and button text and shows both "individually" options. It keeps the dependent options
' consistent whenever PrintPagesIndividually or PrintRecordsIndividually changes, and then lets
' the base handle printer and paper changes.
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Common.License

Namespace Gui_FP.GuiLogic.Printing
    Public Class SerialPrintCustomPrintDialogController(Of TResult)
        Inherits CustomPrintDialogControllerBase(Of TResult)

        Public Sub New(inner As App.Common.ChainTask.IChainTask(Of IEnumerable(Of PageWithContent), Drawing.Printing.PrintDocument, TResult), printDataBag As App.Core.OutputTasks.IPrintDataBag, paperSizeSelector As IPaperSizeSelector, licenseManager As ILicenseManager, calibrationServiceFactory As Func(Of Drawing.Printing.PrintDocument, ICalibrationService), model As CustomPrintDialogModel)
            MyBase.New(inner, printDataBag, paperSizeSelector, licenseManager, calibrationServiceFactory, model)
        End Sub

        Protected Overrides Sub InitializeModel(pageCount As Integer)
            MyBase.InitializeModel(pageCount)

            _model.Title = "Seriendruck vorbereiten"
            _model.PrintButtonText = "&Seriendruck starten"
            _model.PrintPagesIndividuallyVisible = True
            ' PrintPagesIndividuallyVisible is recomputed just below from model.MaximumPage, so
            ' the True set above is only the starting value.
            _model.PrintRecordsIndividuallyVisible = True

            UpdateModelPropertiesByShowInstructionBehaviour(_model)
        End Sub

        Protected Overrides Sub PrintDialogModel_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
            Select Case e.PropertyName
                Case "PrintPagesIndividually", "PrintRecordsIndividually"
                    UpdateModelPropertiesByShowInstructionBehaviour(_model)
            End Select

            ' The rules of this class run first, and then the base handles printer, alignment and
            ' Landscape changes.
            MyBase.PrintDialogModel_PropertyChanged(sender, e)
        End Sub

        Private Shared Sub UpdateModelPropertiesByShowInstructionBehaviour(model As CustomPrintDialogModel)
            ' Printing pages individually can only be chosen together with printing records
            ' individually.
            model.PrintPagesIndividuallyEnabled = model.PrintRecordsIndividually
            model.PrintPagesIndividuallyVisible = model.MaximumPage > 1
            ' If the pages option is disabled or the records option is hidden, the staging mode is
            ' forced to NeverConfirm. For example, with PrintRecordsIndividually False the pages
            ' option becomes disabled, and the mode becomes NeverConfirm.
            If Not model.PrintPagesIndividuallyEnabled Or Not model.PrintRecordsIndividuallyVisible Then
                model.PrintPagesInStageConfiguration = PrintPagesInStageMode.NeverConfirm
            End If
        End Sub

    End Class
End Namespace
