Imports System.Drawing.Printing
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.ExceptionHandling
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.GuiLogic.OutputTasks
Imports FormPrinter.Gui_FP.GuiLogic.Printing
Imports FormPrinter.Gui_FP.GuiLogic.Printing.PrintPreviewDialog

Namespace Gui_FP.GuiLogic
''' <summary>
''' Prints a form: builds the print chain (printer and paper, print dialog, paper alignment, preview,
''' page range, copies, print in stages, one print job per stage, each page rendered with calibration,
''' template and demo notice) and runs it over the pages of the form, once per record for a serial
''' print.
''' </summary>
Public Class PrintTask

    ''' <summary>
    ''' Shared by all prints, so the printer used last is offered first next time.
    ''' </summary>
    Private Shared ReadOnly defaultPrinterSelector As DefaultPrinterSelector =
        DefaultPrinterSelector.CreateWithDefaultDependencies(Function() Context.Config.PreferedPrinterName)

    Private ReadOnly _formular As FormularProject
    Private ReadOnly _isSerialPrint As Boolean

    ''' <summary>
    ''' The page shown in the workspace; the print dialog offers it as "Aktuelle Seite".
    ''' </summary>
    Public Property SelectedPage As AppWorkspacePage
    Public Property ShowPrinterSettings As Boolean
    Public Property ShowPrintOptimizationAfterPrint As Boolean = True
    ''' <summary>
    ''' Pages to print, counted from 1; Nothing prints all pages.
    ''' </summary>
    Public Property PrintRange As Range(Of Int32)
    ''' <summary>
    ''' Nothing takes the printer used last, the configured or the system's default printer.
    ''' </summary>
    Public Property PrinterName As String
    ''' <summary>
    ''' Nothing keeps the printer's default tray.
    ''' </summary>
    Public Property PaperSourceName As String
    Public Property ShowPrintPreview As Boolean
    Public Property KeepPrintPreviewOpenAfterPrint As Boolean

    Private Sub New(formular As FormularProject, isSerialPrint As Boolean)
        If formular Is Nothing Then Throw New ArgumentNullException(NameOf(formular))
        _formular = formular
        _isSerialPrint = isSerialPrint
    End Sub

    Public Shared Function CreateSimplePrintTask(formular As FormularProject) As PrintTask
        Return New PrintTask(formular, False)
    End Function

    Public Shared Function CreatePrintTaskForSerialPrint(formular As FormularProject) As PrintTask
        Return New PrintTask(formular, True)
    End Function

    ''' <summary>
    ''' One entry per page, and per record when records are given (all pages of the first record,
    ''' then of the second …). Without records the pages carry no record and show what the fields
    ''' hold.
    ''' </summary>
    Friend Shared Function CreatePagesWithContent(pages As IEnumerable(Of AppWorkspacePage), records As IEnumerable(Of IRecord)) As PageWithContent()
        If records Is Nothing OrElse Not records.Any Then
            Return pages.Select(Function(p) New PageWithContent(p, Nothing)).ToArray()
        End If
        Return records.SelectMany(Function(r) pages.Select(Function(p) New PageWithContent(p, r))).ToArray()
    End Function

    ''' <summary>
    ''' Prints. A cancel by the user (dialog, preview, stage) comes out as AbortException; any other
    ''' error is told to the user and reported, and False is returned.
    ''' </summary>
    Public Function ExecutePrintTask(records As IEnumerable(Of IRecord)) As Boolean
        Dim data As IEnumerable(Of PageWithContent) = CreatePagesWithContent(_formular.Pages, records)
        Dim printDataBag = CreatePrintDataBag()

        Using printDocument As New PrintDocument
            If PrintRange IsNot Nothing Then
                printDocument.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages
                printDocument.PrinterSettings.FromPage = PrintRange.LowerBound
                printDocument.PrinterSettings.ToPage = PrintRange.UpperBound
            End If

            Dim task = BuildPrintChain(printDataBag, printDocument)
            Dim exceptionHandler As New CompositeExceptionHandler(PrintExceptionHandlers.GetDefaultNotifyExceptionHandler(),
                                                                  PrintExceptionHandlers.GetDefaultReportExceptionHandler())
            Try
                task.Start({data}, printDocument)
                Return True
            Catch ex As AbortException
                Throw
            Catch ex As Exception
                exceptionHandler.HandleException(ex)
                Return False
            End Try
        End Using
    End Function

    Private Function CreatePrintDataBag() As PrintDataBag
        Dim owner As IWin32Window = If(Context.MainForm IsNot Nothing AndAlso Context.MainForm.Visible, Context.MainForm, Nothing)
        Return New PrintDataBag With {
            .Formular = _formular,
            .IsSerialPrint = _isSerialPrint,
            .PrintMultipleRecords = _isSerialPrint,
            .CurrentOpenedPage = If(SelectedPage Is Nothing, Nothing, New PageWithContent(SelectedPage, Nothing)),
            .ShouldShowPrinterSettings = ShowPrinterSettings,
            .ShowPrintOptimizationAfterPrint = ShowPrintOptimizationAfterPrint,
            .DefaultPrinterNameOverride = PrinterName,
            .DefaultPaperSourceNameOverride = PaperSourceName,
            .ShouldShowPrintPreview = ShowPrintPreview,
            .KeepPrintPreviewOpenAfterPrint = KeepPrintPreviewOpenAfterPrint,
            .SelectedPaperSizeIsAppropriate = True,
            .OwnerWindow = owner
        }
    End Function

    Private Function PageNumber(page As AppWorkspacePage) As Integer
        Return _formular.Pages.IndexOf(page) + 1
    End Function

    Private Function BuildPrintChain(printDataBag As PrintDataBag, printDocument As PrintDocument) As IChainTask(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue)
        Dim calibrationServiceFactory As Func(Of PrintDocument, App.Core.Calibration.ICalibrationService) = Function(doc) _formular.Calibrations
        Dim stagesProvider As New PrintInStagesDataProvider(_formular, _isSerialPrint)
        Dim paperSizeSelector As New PaperSizeSelector(_formular.Format, Context.PaperSizeService)

        ' Each page: the renderers draw template, fields and demo notice on the printer's graphics.
        Dim tail = New ChainTaskVoidResultTail(Of PageWithContent, IRenderable)()
        Dim demoNotice = New DemoNotificationRenderer(Of PageWithContent)(tail, Context.LicenseManager.License)
        Dim content = New NativePageContentRenderer(demoNotice, NativePageContentFilter.GetDefaultFilterForPrintOrExport())
        Dim background = New PageBackgroundRendererDelegatgor(content, printDataBag)
        Dim renderer = New RenderExceptionRenderer(Of PageWithContent)(background)
        ' Each page on the paper: placement, calibration and translation of the form.
        Dim translation = New TranslationRenderFilter(Of PageWithContent)(PrintRenderContextToIRenderableAdapter.Create(Of PageWithContent, VoidValue)(renderer))
        Dim calibration = New FormularCalibrationRenderFilter(Of PageWithContent)(translation)
        Dim placement = New RenderFilterDelegator(calibration, printDataBag)
        Dim printLog = New LastPrintDocumentSetterTask(Of VoidValue)(placement, printDataBag)

        ' Each stage: one print job.
        Dim renderContext As New PrintRenderContext()
        Dim producer = New PrintProducer(Of PageWithContent)(printLog, renderContext, Function(g As Graphics) New RenderGraphics(g))
        Dim contextConfigurator = New PrintRenderContextConfigurator(Of IEnumerable(Of PageWithContent), VoidValue)(producer, renderContext, calibrationServiceFactory, _formular)
        Dim title = New PrintProducerTitleDecorator(contextConfigurator, AddressOf PageNumber, If(_formular.FormularName(False), ""))
        Dim stages = New PrintInStageControllerTask(title, PrintInStageModel.CreateWithDefaultView(printDataBag.OwnerWindow), _formular.Pages, stagesProvider)

        ' The selected pages: copies, then split into stages.
        Dim pageGrouping = New PageGroupingDelegator(Of PrintDocument, VoidValue)(ChainTaskFactory.AsEnumerableResultAdapter(stages), stagesProvider, _formular.Pages)
        Dim contentGrouping = New ContentGroupingDelegator(Of PrintDocument, VoidValue)(pageGrouping, stagesProvider)
        Dim copies = New ResultDuplicationDelegator(Of PageWithContent, PrintDocument, VoidValue)(contentGrouping, _formular)
        Dim selector = New PrintDataSelectorWithNewPerformChainTask(Of VoidValue)(ChainTaskFactory.AsVoidResultAdapter(copies), printDataBag)

        ' The whole print: printer and paper, dialog, alignment, preview.
        Dim preview = New PrintPreviewController(Of VoidValue)(selector, printDataBag)
        Dim alignChecker = New PrinterAlignCheckerTask(Of VoidValue)(preview, printDataBag)
        Dim dialogModel = CustomPrintDialogModel.CreateWithDefaultView(printDataBag, stagesProvider, printDocument)
        Dim dialog As IChainTask(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue)
        If _isSerialPrint Then
            dialog = New SerialPrintCustomPrintDialogController(Of VoidValue)(alignChecker, printDataBag, paperSizeSelector, Context.LicenseManager, calibrationServiceFactory, dialogModel)
        Else
            dialog = New SimplePrintCustomPrintDialogController(Of VoidValue)(alignChecker, printDataBag, paperSizeSelector, Context.LicenseManager, calibrationServiceFactory, dialogModel)
        End If
        Dim showDialogConfigurator = New ShowPrintDialogConfigurator(Of VoidValue)(dialog, printDataBag, Context.Interactions)
        Dim configurator = New PrintConfigurator(Of IEnumerable(Of PageWithContent), VoidValue)(showDialogConfigurator, printDataBag, paperSizeSelector, defaultPrinterSelector)
        Return New ShowPrintOptimizationAfterPrintDelegator(Of IEnumerable(Of PageWithContent), PrintDocument, VoidValue)(configurator, printDataBag)
    End Function

End Class
End Namespace
