' Drives a three-step printer and scanner calibration: print a marker sheet, record where the
' printer actually put the markers, then scan the printed sheet to derive a scanner correction. A
' private Modus value enforces that order, and each later step throws InvalidOperationException
' when called out of turn. The paper size and printer name picked in the print dialog, plus the
' measured marker positions, are kept in fields and reused by the later steps. Printing runs
' through a task chain built inside out: renderers, a printer adjustment filter, a print producer
' and a title decorator, driven by an executor with notify and report exception handlers.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.ExceptionHandling
Imports FormPrinter.App.Common.Filesystem.TmpFileManager
Imports FormPrinter.App.Common.Scan
Imports FormPrinter.App.Common.Scan.Device
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.Utils.Settings
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Core.OutputTasks
Namespace Gui_FP.GuiLogic
''' <summary>
''' Umfasst die logik für das kalibrieren
''' </summary>
''' <remarks></remarks>
Public Class CalibrationTasks
    ''' <summary>
    ''' Shared by all instances; it supplies the marker margin and the properties handed to the page
    ''' data.
    ''' </summary>
    Private Shared ReadOnly ScanCalibrationProperties As ScanCalibrationProperties = New ScanCalibrationProperties()
    Private Shared ReadOnly MarkerFinder As ScannedImageMarkerFinder = New ScannedImageMarkerFinder

    ''' <summary>
    ''' Die erwartete Markerposition innerhalb des Druckbereiches des Kalibrierungsblattes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <exception cref="InvalidOperationException">Kann erst abgefragt werden, nachdem die
    ''' Kalibriernug gedruckt wurde</exception>
    ''' <remarks></remarks>
    Public ReadOnly Property ExpectedPrinterMarkerPos() As MarkerGroup
        Get
            ' Throws only if the state is still before CalibratePrinter and no paper size has been
            ' set. GetPageData reads this while the state is still PrintCalibrationPage, which
            ' works because SelectPrinterSettings has already stored the size.
            If currentState < Modus.CalibratePrinter And _calibrationPrinterPaperSize = USize.Empty Then _
                Throw New InvalidOperationException("Die erwartete MarkerPos kann erst abgerufen werden, nachdem die Seite gedruckt wurde.")
            Dim paperSize As URectangleF = New URectangleF(UPointF.Empty, CalibrationPrinterPaperSize)
            ' Markers sit on the paper rectangle shrunk by MarkerMargin on each side, in the same
            ' units as the paper size.
            Return MarkerGroup.FromRectangle(paperSize.Widen(-ScanCalibrationProperties.MarkerMargin))
        End Get
    End Property
    ''' <summary>
    ''' Die gewählte Papiergröße auf dem Kalibrierungsformular
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <exception cref="InvalidOperationException">Kann erst abgefragt werden, nachdem die
    ''' Kalibriernug gedruckt wurde</exception>
    ''' <remarks></remarks>
    Public ReadOnly Property CalibrationPrinterPaperSize() As USize
        Get
            If currentState < Modus.CalibratePrinter And _calibrationPrinterPaperSize = USize.Empty Then _
                Throw New InvalidOperationException("Die erwartete MarkerPos kann erst abgerufen werden, nachdem die Seite gedruckt wurde.")
            Return _calibrationPrinterPaperSize
        End Get
    End Property
    ''' <summary>
    ''' Stays Empty until SelectPrinterSettings runs, and the guards in the two properties above
    ''' depend on that.
    ''' </summary>
    Private _calibrationPrinterPaperSize As USize = USize.Empty

    ''' <summary>
    ''' Wird benötigt, um den PrintPreview eine gültige Parent Window zu übergeben
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OwnerWindow As IWin32Window = Nothing

    Private calibrationPrinterName As String
    Private currentState As Modus = Modus.PrintCalibrationPage
    Private actualPrinterMarkerPos As MarkerGroup
    Private ReadOnly tmpFileManagerInstance As TmpFileManager

    Public Sub New(ByVal tmpFileManager As TmpFileManager)
        If tmpFileManager Is Nothing Then Throw New ArgumentNullException("tmpFileManager")
        Me.tmpFileManagerInstance = tmpFileManager
    End Sub
    ''' <summary>
    ''' Druckt die kalibrierungsseite (öffnet den GUI-Dialog und lässt den Nutzer wählen)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExecutePrintCalibration()
        Dim doc As PrintDocument = CreatePrintDocument()
        ' Cancelling the dialog throws AbortException before the state changes, so printing can be
        ' started again.
        SelectPrinterSettings(doc)
        Dim pages As IEnumerable(Of ICalibrationPageData) = GetPageData()
        Dim printTask = BuildCalibrationPrintTask(doc.PrinterSettings)
        ' The page list is the only element of the array, so it is printed as one document. When
        ' Perform reports False, AbortException is thrown and the state does not advance.
        If Not printTask.Perform(New IEnumerable(Of ICalibrationPageData)() {pages}, doc) Then Throw New AbortException
        currentState = Modus.CalibratePrinter
    End Sub
    Private Shared Function CreateElipseFromMmRadius(ByVal radiusInMm As Single) As USizeF
        Return New USizeF(Context.ConvertMMToInch100(radiusInMm), Context.ConvertMMToInch100(radiusInMm))
    End Function
    Private Function CreatePrintDocument() As PrintDocument
        Dim printDoc = New PrintDocument
        ' With OriginAtMargins and all margins zero, the drawing origin is the page's top-left
        ' corner rather than the printable area's.
        printDoc.OriginAtMargins = True
        printDoc.DefaultPageSettings.Margins = New Margins(0, 0, 0, 0)
        Return printDoc
    End Function
    Private Sub SelectPrinterSettings(ByVal doc As PrintDocument)
        Dim gui = New Gui_FP.GuiLogic.Printing.SystemPrintDialogGui()
        gui.Document = doc
        ' Orientation and paper size are locked in the dialog, so the stored size matches what the
        ' page data is built for.
        gui.AllowModifyLandscape = False
        gui.AllowModifyPaperSize = False
        If Not gui.ShowDialog(OwnerWindow) Then Throw New AbortException
        ' For landscape, HorizontalLandscape gives the paper size in its landscape orientation, so
        ' the stored size matches the page as drawn.
        _calibrationPrinterPaperSize = If(doc.DefaultPageSettings.Landscape, _
                                         doc.DefaultPageSettings.PaperSize.USize.HorizontalLandscape(), _
                                         doc.DefaultPageSettings.PaperSize.USize())
        ' Kept for ExecuteCalibratePrinter, which stores the printer correction under this name.
        calibrationPrinterName = doc.DefaultPageSettings.PrinterSettings.PrinterName
    End Sub
    Private Function GetPageData() As IEnumerable(Of ICalibrationPageData)
        Return New ICalibrationPageData() _
        {New CalibrationPageData(CType(CalibrationPrinterPaperSize, USizeF), ExpectedPrinterMarkerPos, ScanCalibrationProperties)}
    End Function
    Private Function BuildCalibrationPrintTask(ByVal printer As PrinterSettings) As OutputTaskExecutor(Of IEnumerable(Of ICalibrationPageData), PrintDocument)
        Dim renderer = BuildRenderer()
        Dim pageFilterer = BuildPageFilterer(renderer)
        Dim documentPrinter = BuildDocumentPrinter(pageFilterer, printer)
        Dim outputTaskExecutor As OutputTaskExecutor(Of IEnumerable(Of ICalibrationPageData), PrintDocument) = GetOutputTaskExecutor(documentPrinter)
        Return outputTaskExecutor
    End Function
    ''' <summary>
    ''' The chain is built from the tail outward, so RenderExceptionRenderer, assigned last, is the
    ''' outermost stage.
    ''' </summary>
    Private Function BuildRenderer() As IChainTask(Of ICalibrationPageData, IRenderable, VoidValue)
        Dim tail As New ChainTaskVoidResultTail(Of ICalibrationPageData, IRenderable)
        Dim chain As IChainTask(Of ICalibrationPageData, IRenderable, VoidValue)
        chain = New CalibrationTitleRenderer(Of ICalibrationPageData)(tail)
        chain = New CalibrationMarkerRenderer(Of ICalibrationPageData)(chain)
        chain = New RenderExceptionRenderer(Of ICalibrationPageData)(chain)
        Return chain
    End Function
    Private Function BuildPageFilterer(ByVal renderer As IChainTask(Of ICalibrationPageData, IRenderable, VoidValue)) As IChainTask(Of ICalibrationPageData, PrintRenderContext, VoidValue)
        Dim pfilter As IChainTask(Of ICalibrationPageData, PrintRenderContext, VoidValue)
        pfilter = PrintRenderContextToIRenderableAdapter.Create(renderer)
        ' The adjustment filter wraps the adapter, making it the outer stage in front of the
        ' IRenderable renderers.
        pfilter = New PrinterAdjustmentRenderFilter(Of ICalibrationPageData)(pfilter)
        Return pfilter
    End Function
    Private Function BuildDocumentPrinter(ByVal pageFilterer As IChainTask(Of ICalibrationPageData, PrintRenderContext, VoidValue), ByVal printer As PrinterSettings) As IChainTask(Of IEnumerable(Of ICalibrationPageData), PrintDocument, VoidValue)
        Dim documentPrinter = GetPrintProducer(pageFilterer, printer)
        documentPrinter = GetTitleDecorator(documentPrinter)
        Return documentPrinter
    End Function
    Private Function GetPrintProducer(ByVal printTarget As IChainTask(Of ICalibrationPageData, PrintRenderContext, VoidValue), ByVal printer As PrinterSettings) As IChainTask(Of IEnumerable(Of ICalibrationPageData), PrintDocument, VoidValue)
        Dim renderContext = CreatePrintRenderContext(printer)
        ' For each Graphics the producer hands over, the render chain starts from a RenderGraphics
        ' wrapping it.
        Dim initialRenderable = Function(g As Graphics) As IRenderable
                                    Return New RenderGraphics(g)
                                End Function

        Return New PrintProducer(Of ICalibrationPageData) _
            (printTarget, renderContext, initialRenderable)
    End Function
    Private Function CreatePrintRenderContext(ByVal printer As PrinterSettings) As PrintRenderContext
        Dim printerName = printer.PrinterName
        Return New PrintRenderContext() _
        With {
            .LegacyCalibration = Context.Config.Calibration(printerName, CalibrationDevice.Printer),
            .CompatibilityMode = CompatibilityMode.None,
            .PrinterPageAlign = Settings.PaperAligns.Unknown,
            .TranslationVector = UPointF.Empty
        }
    End Function
    Private Function GetTitleDecorator(ByVal producer As IChainTask(Of IEnumerable(Of ICalibrationPageData), PrintDocument, VoidValue)) As IChainTask(Of IEnumerable(Of ICalibrationPageData), PrintDocument, VoidValue)
        Return New SimplePrintTitleDecorator(Of ICalibrationPageData) _
            (producer, "FormPrinter Kalibrierungsseite")
    End Function
    Private Function GetOutputTaskExecutor(ByVal documentPrinter As IChainTask(Of IEnumerable(Of ICalibrationPageData), PrintDocument, VoidValue)) As OutputTaskExecutor(Of IEnumerable(Of ICalibrationPageData), PrintDocument)
        Dim exceptionHandler As IExceptionHandler = BuildExceptionHandler()
        Return New OutputTaskExecutor(Of IEnumerable(Of ICalibrationPageData), PrintDocument) _
            (documentPrinter, exceptionHandler)
    End Function
    Private Shared Function BuildExceptionHandler() As IExceptionHandler
        Dim notify = Printing.PrintExceptionHandlers.GetDefaultNotifyExceptionHandler()
        Dim report = Printing.PrintExceptionHandlers.GetDefaultReportExceptionHandler()
        ' One composite hands each exception to both the notify and the report handler.
        Return New CompositeExceptionHandler(New IExceptionHandler() {notify, report})
    End Function

    ''' <summary>
    ''' Benötigt die gemessene Markerposition auf dem Kalibrierungsblatt
    ''' </summary>
    ''' <param name="measuredMarkerPos"></param>
    ''' <remarks></remarks>
    Public Sub ExecuteCalibratePrinter(ByVal measuredMarkerPos As MarkerGroup)
        If currentState <> Modus.CalibratePrinter Then Throw New InvalidOperationException("Diese Methode muss direkt nach der ExecutePrintCalibration-Methode aufgerufen werden. Aktueller Zustand ist " & currentState.ToString)
        ' The expected positions come from the stored paper size, and the measured ones are
        ' compared against them to calibrate the printer chosen in the dialog.
        Calibration.CalibratePrinter(calibrationPrinterName, ExpectedPrinterMarkerPos, measuredMarkerPos)
        ' Kept because the scanner step needs the real marker positions on paper, not the expected
        ' ones.
        actualPrinterMarkerPos = measuredMarkerPos

        currentState = Modus.CalibrateScanner
    End Sub
    Public Sub ExecuteCalibrateScanner()
        If currentState <> Modus.CalibrateScanner Then Throw New InvalidOperationException("Diese Methode muss direkt nach der ExecuteCalibratePrinter-Methode aufgerufen werden")
        ' The scan arrives as a temporary file, and the Finally block releases it whatever the
        ' outcome.
        Dim filename = Gui.Dialogs.Dialogs.ShowDialog_Scan(False, OwnerWindow)
        Try
            Using img = ImageUtils.LoadImage(filename)
            Dim correction = GenerateScannerCalibration(img)
            ' The correction is stored under the fixed key "DefaultScanner" for the configured
            ' device type. The state becomes Done only if generating the correction succeeds.
            Context.Config.Calibration("DefaultScanner", Context.Config.GetScannerDeviceAsCalibrationDevice()) = correction
            currentState = Modus.Done
            End Using
        Finally
            tmpFileManagerInstance.ReleaseTmpFile(filename)
        End Try
    End Sub
    Private Function GenerateScannerCalibration(ByVal rawScannedImage As Image) As CalibrationCorrection

        ' Combines the configured scanner, the paper size and the printer's measured marker
        ' positions, so this can only follow ExecuteCalibratePrinter.
        Dim scannerDev As ScannerDevice = ScannerDevice.LoadConfigDevice()
        Dim calibration = New ScannerCalibration(scannerDev, MarkerFinder)
        Return calibration.GenerateScannerCalibration(rawScannedImage, CalibrationPrinterPaperSize, actualPrinterMarkerPos)
    End Function

    ''' <summary>
    ''' Member order matters, because the property guards compare the state with &lt; against
    ''' CalibratePrinter.
    ''' </summary>
    Private Enum Modus
        PrintCalibrationPage
        CalibratePrinter
        CalibrateScanner
        Done
    End Enum

End Class
End Namespace
