' Records what was printed and stores it on the formular after a successful print. The constructor
' takes the formular from the data bag. InitializePerform records the full page list before any
' pages are performed. Each Perform overwrites the render context, so the context of the last
' performed page is the one kept. Close stores the log under the attribute "LastPrintLog" only
' when the run succeeded; ShowPrintOptimizationAfterPrintTask later reads that attribute.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.GuiLogic.OutputTasks

    Public Class LastPrintDocumentSetterTask(Of TResult)
        Inherits ChainTaskLink(Of PageWithContent, PrintRenderContext, TResult)

        ''' <summary>
        ''' One log is created per task instance and filled step by step, so a new print run needs a
        ''' new task.
        ''' </summary>
        Private ReadOnly currentPrintLog As PrintLog
        Private ReadOnly printDataBag As IPrintDataBag

        Public Sub New(inner As IChainTask(Of PageWithContent, PrintRenderContext, TResult), printDataBag As IPrintDataBag)
            MyBase.New(inner)
            currentPrintLog = New PrintLog()
            currentPrintLog.Formular = printDataBag.Formular
            Me.printDataBag = printDataBag
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of PageWithContent))
            ' Takes only the pages, in input order, with duplicates kept; this must run before
            ' Close, or PrintedPages stays unset.
            currentPrintLog.PrintedPages = (From v In allData Select v.Page).ToArray()
            MyBase.InitializePerform(allData)
        End Sub

        Public Overrides Function Perform(data As PageWithContent, context As PrintRenderContext) As TResult
            currentPrintLog.Context = context
            Return MyBase.Perform(data, context)
        End Function

        Public Overrides Sub Close(success As Boolean)
            If success Then
                ' Page alignment is read at close time rather than at construction, so a change
                ' made during the print is what gets logged.
                currentPrintLog.PapeAlign = printDataBag.Formular.PageAlign
                printDataBag.Formular.Attributes.SetAttribute("LastPrintLog", currentPrintLog)
            End If
            MyBase.Close(success)
        End Sub
    End Class

End Namespace
