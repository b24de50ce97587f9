' Fills the shared PrintRenderContext with settings for the target printer just before each item
' is passed inward. It reads per-printer configuration (legacy calibration and paper alignment)
' from Context.Config. It picks the compatibility mode from a formular flag and applies the
' formular's translation when enabled. It asks a factory-built calibration service for the
' calibration matrix that matches the printer, paper source and paper size. The context instance
' comes in through the constructor and is changed in place, so every holder of that instance sees
' these values.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.GuiLogic.OutputTasks

    Public Class PrintRenderContextConfigurator(Of TData, TResult)
        Inherits ChainTaskLink(Of TData, PrintDocument, TResult)

        Private ReadOnly _printRenderContext As PrintRenderContext
        Private ReadOnly _calibrationServiceFactory As Func(Of PrintDocument, ICalibrationService)
        Private ReadOnly _formular As FormularProject

        Public Sub New(inner As IChainTask(Of TData, PrintDocument, TResult), printRenderContextInstance As PrintRenderContext, calibrationServiceFactory As Func(Of PrintDocument, ICalibrationService), formular As FormularProject)
            MyBase.New(inner)
            _printRenderContext = printRenderContextInstance
            _calibrationServiceFactory = calibrationServiceFactory
            _formular = formular
        End Sub

        Public Overrides Function Perform(data As TData, document As PrintDocument) As TResult
            Dim printerName As String = document.PrinterSettings.PrinterName
            ' All lookups use the printer name chosen in the print dialog, so switching printers
            ' gives a different calibration.
            _printRenderContext.LegacyCalibration = Context.Config.LegacyCalibration(printerName, CalibrationDevice.Printer)

            If _formular.Flags(FormularProject.FormularProjectFlags.PrintWithoutCompatible) Then
                ' Compatibility is on unless the formular is flagged to print without it.
                _printRenderContext.CompatibilityMode = CompatibilityMode.None
            Else
                _printRenderContext.CompatibilityMode = CompatibilityMode.FormPrinter2_0_0
            End If

            _printRenderContext.PrinterPageAlign = Context.Config.PrinterPaperAlign(printerName)
            ' When translation is disabled the vector is not reset, so a value set earlier on this
            ' context stays in place.
            If _formular.TranslateForm.EnableTranslate Then _printRenderContext.TranslationVector = _formular.TranslateForm.TranslateForm
            ' A new service is built for each Perform, so it can use the current document's
            ' settings.
            Dim calibrationService As ICalibrationService = Me._calibrationServiceFactory.Invoke(document)
            ' Paper source is read from PrinterSettings.DefaultPageSettings, while paper size
            ' comes from the document's DefaultPageSettings.
            Dim formularSpecificCalibrationMatrix As CalibrationMatrix =
                    calibrationService.GetCalibrationForPrinter(printerName,
                                                                document.PrinterSettings.DefaultPageSettings.PaperSource.SourceName,
                                                                document.DefaultPageSettings.PaperSize.USize())

            _printRenderContext.FormularSpecificCalibrationMatrix = formularSpecificCalibrationMatrix
            Return MyBase.Perform(data, document)
        End Function
    End Class
End Namespace
