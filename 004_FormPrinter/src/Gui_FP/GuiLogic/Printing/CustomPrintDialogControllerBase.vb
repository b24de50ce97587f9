' A chain link that can show a custom print dialog before handing the pages and print document on
' to the inner task. Perform listens to the model's PropertyChanged only while the dialog is open.
' ShowPrintDialog counts the distinct pages, lets InitializeModel fill in the page range and
' flags, computes the calibration warning and then shows the dialog. While the dialog is open,
' changing the printer or page alignment picks a new paper size, and changing Landscape only
' refreshes the warnings. Choosing Abort throws AbortException, so the inner task never runs; any
' other dialog result continues the chain.
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.GuiLogic.Printing
    Public MustInherit Class CustomPrintDialogControllerBase(Of TResult)
        Inherits App.Common.ChainTask.ChainTaskLink(Of IEnumerable(Of PageWithContent), Drawing.Printing.PrintDocument, TResult)

        Protected ReadOnly _printDataBag As IPrintDataBag
        Private ReadOnly _paperSizeSelector As IPaperSizeSelector
        Private ReadOnly _licenseManager As ILicenseManager
        Private ReadOnly _calibrationServiceFactory As Func(Of Drawing.Printing.PrintDocument, ICalibrationService)
        Protected ReadOnly _model As CustomPrintDialogModel

        Protected Sub New(inner As App.Common.ChainTask.IChainTask(Of IEnumerable(Of PageWithContent), Drawing.Printing.PrintDocument, TResult), printDataBag As IPrintDataBag, paperSizeSelector As IPaperSizeSelector, licenseManager As ILicenseManager, calibrationServiceFactory As Func(Of Drawing.Printing.PrintDocument, ICalibrationService), model As CustomPrintDialogModel)
            MyBase.New(inner)
            _printDataBag = printDataBag
            _paperSizeSelector = paperSizeSelector
            _licenseManager = licenseManager
            _calibrationServiceFactory = calibrationServiceFactory
            _model = model
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), printDocument As Drawing.Printing.PrintDocument) As TResult
            ' The dialog appears if either flag is set; otherwise the data goes straight to the
            ' inner task.
            If _printDataBag.ShouldShowPrinterSettings Or _printDataBag.ShowPrintInstruction Then
                ' The handler is attached before showing the dialog so edits made in it take
                ' effect. Removing it in Finally means the model, which is passed in from outside,
                ' stops calling this controller even after an abort or an exception.
                AddHandler _model.PropertyChanged, AddressOf PrintDialogModel_PropertyChanged
                Try
                    ShowPrintDialog(data)
                Finally
                    RemoveHandler _model.PropertyChanged, AddressOf PrintDialogModel_PropertyChanged
                End Try
            End If

            ' This is reached when no dialog was needed or the dialog ended with anything but
            ' Abort.
            Dim result As TResult = MyBase.inner.Perform(data, printDocument)

            Return result
        End Function


        Private Sub ShowPrintDialog(data As IEnumerable(Of PageWithContent))
            ' Data can hold several entries for the same page, so entries are grouped by Page. For
            ' example, entries for pages A, A and B give a pageCount of 2.
            Dim pageCount As Integer = data.GroupBy(Function(v) v.Page).Count
            ' InitializeModel runs first because UpdateWarnings reads the printer and page
            ' settings it prepares.
            InitializeModel(pageCount)
            UpdateWarnings()

            Dim dialogResult = _model.ShowDialog()
            If dialogResult = Windows.Forms.DialogResult.Abort Then
                Throw New App.Common.Utils.AbortException
            End If
            Return
        End Sub


        ''' <summary>
        ''' Kann für eine Erweiterung überschrieben werden
        ''' </summary>
        Protected Overridable Sub InitializeModel(pageCount As Integer)
            ' A From/To value of 0 counts as unset and is replaced, while any non-zero range
            ' already chosen is kept. For example, with pageCount 4 and ToPage 0, ToPage becomes
            ' 4.
            With _model.PrintDocument
                .PrinterSettings.MinimumPage = 1
                If .PrinterSettings.FromPage = 0 Then .PrinterSettings.FromPage = 1

                .PrinterSettings.MaximumPage = pageCount
                If .PrinterSettings.ToPage = 0 Then .PrinterSettings.ToPage = pageCount
            End With

            _model.ShowWarningPrintDemo = _licenseManager.License.IsDemo
            ' The range selection is offered only with the MultiPages permission and more than one
            ' distinct page.
            _model.ShowPrintRange = _licenseManager.HasPermission(App.Core.License.Features.MultiPages) And pageCount > 1
            _model.CurrentPageDefined = _printDataBag.CurrentOpenedPage IsNot Nothing
        End Sub

        Protected Overridable Sub PrintDialogModel_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
            ' Printer and alignment changes can change the suitable paper. Landscape only affects
            ' the warning, and other property names are ignored.
            Select Case e.PropertyName
                Case "PrinterName", "PageAlign"
                    SetPaperSize()
                Case "Landscape"
                    UpdateWarnings()
            End Select
        End Sub

        Private Sub SetPaperSize()
            ' The warnings are refreshed after the paper size changes because the calibration
            ' lookup depends on it. PrintDocumentDataChanged then tells the model that its
            ' document was changed.
            _paperSizeSelector.SetBestPaperSizeForSelectedPrinter(_model.PrintDocument, _printDataBag.Formular.Flags, _printDataBag)
            UpdateWarnings()
            _model.PrintDocumentDataChanged()
        End Sub

        Protected Overridable Sub UpdateWarnings()
            ' A calibration service is created from the factory for the current print document on
            ' each refresh. The warning is set only if the bag asks for print optimization after
            ' printing and the calibration stored for this printer, paper source and paper size is
            ' not confirmed.
            Dim calibrationService = _calibrationServiceFactory.Invoke(_model.PrintDocument)
            ''Drucke mit OCR nochmals auszurichten wird nur gezeigt, falls:
            ''-Drucken wird gestartet mit neu ausrichten
            ''-Drucken wird gestartet, obwohl Drucker noch nie kalibriert wurde
            _model.ShowWarningNoSuccessfullPrint = _printDataBag.ShowPrintOptimizationAfterPrint AndAlso
                                                   Not calibrationService.GetCalibrationForPrinter(_model.PrinterName, _model.PrintDocument.PrinterSettings.DefaultPageSettings.PaperSource.SourceName, _model.PrintDocument.DefaultPageSettings.PaperSize.USize()).IsConfirmed
        End Sub
    End Class

End Namespace
