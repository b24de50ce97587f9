Imports System.IO
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.ExceptionHandling
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.GuiLogic
''' <summary>
''' Exports the pages of a form to files: each page is rendered (template, fields, demo notice), the
''' subclass's producer writes the pages of one file to its stream, the paths come from the subclass's
''' path pattern, and the files are grouped and opened as set.
''' </summary>
Public MustInherit Class ExportTask

    Private _grouping As GroupingBehaviour = GroupingBehaviour.OneFileForEachPageAndRecord

    ''' <summary>
    ''' Asked before existing files are overwritten, unless they are exactly the file the user
    ''' chose in the save dialog (which asked already).
    ''' </summary>
    Protected _askForOverrideBehaviour As OverrideAskBehaviour = OverrideAskBehaviour.AskIfFileExistsAndPathIsCustom

    Public Overridable Property Grouping As GroupingBehaviour
        Get
            Return _grouping
        End Get
        Set(value As GroupingBehaviour)
            _grouping = value
        End Set
    End Property

    Public Property OpenAfterCreation As OpenBehaviour = OpenBehaviour.DontOpen

    ''' <summary>
    ''' Writes the pages of one file to the stream, each page drawn by renderer.
    ''' </summary>
    Protected MustOverride Function BuildOutputProducer(renderer As IChainTask(Of PageWithContent, IRenderable, VoidValue)) As IChainTask(Of IEnumerable(Of PageWithContent), Stream, VoidValue)

    ''' <summary>
    ''' The path pattern: {0} takes the record title, {1} the page number, {{0}} the suffix that
    ''' keeps a new file from overwriting an existing one.
    ''' </summary>
    Protected MustOverride Function BuildPathBuilder(data As IEnumerable(Of PageWithContent)) As PathBuilder

    ''' <summary>
    ''' Exports the pages, once per record when records are given. Errors are told to the user and
    ''' reported; then False is returned.
    ''' </summary>
    Public Function ExecuteExportTask(pages As IEnumerable(Of AppWorkspacePage), records As IEnumerable(Of IRecord)) As Boolean
        Dim pageList = pages.ToArray()
        Dim data = PrintTask.CreatePagesWithContent(pageList, records)

        Dim tail = New ChainTaskVoidResultTail(Of PageWithContent, IRenderable)()
        Dim demoNotice = New DemoNotificationRenderer(Of PageWithContent)(tail, Context.LicenseManager.License)
        Dim content = New NativePageContentRenderer(demoNotice, NativePageContentFilter.GetDefaultFilterForPrintOrExport())
        Dim background = New PageBackgroundRenderer(content)
        Dim renderer = New RenderExceptionRenderer(Of PageWithContent)(background)

        Dim fileStorer = New FileStorer(Of IEnumerable(Of PageWithContent))(BuildOutputProducer(renderer))
        Dim pathGenerator = New PathGenerator(fileStorer,
                                              Function(p) Array.IndexOf(pageList, p) + 1,
                                              BuildPathBuilder(data),
                                              AddressOf Context.Interactions.AskUser) With {
                                                  .AskForOverrides = _askForOverrideBehaviour}
        Dim grouping = New GroupingBehaviourPageGroupingDelegator(Of VoidValue, FilePath)(ChainTaskFactory.AsEnumerableResultAdapter(pathGenerator), Me.Grouping)
        Dim opener = New ResultOpenerDelegator(Of IEnumerable(Of PageWithContent))(grouping, OpenAfterCreation, Context.Interactions)

        Dim executor = New OutputTaskExecutor(Of IEnumerable(Of PageWithContent), VoidValue)(
            ChainTaskFactory.AsVoidResultAdapter(opener),
            New CompositeExceptionHandler(ExportExceptionHandlers.GetDefaultNotifyExceptionHandler(),
                                          ExportExceptionHandlers.GetDefaultReportExceptionHandler()))
        Return executor.Perform({data}, Nothing)
    End Function

End Class
End Namespace
