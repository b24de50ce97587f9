' Splits pages with their content into batches before each batch goes to the next output task, so
' that output can stop at the right point between batches. The two delegators read the current
' stage mode from the shared print-in-stages provider on every call. They return one of their
' registered grouping links, or Nothing when no stage is wanted, and an unknown mode throws. The
' grouping links call the inner task once per batch and flatten the results. Each batch therefore
' reaches the following task before the next batch is produced.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Wird als Sammelpunkt benötigt, um die Outputs zu sammeln und für die Benutzeraddonklasse an der richtigen 
    ''' Stelle auszusteigen, bevor die Ausgabe die nächste Task aufgerufen wird, die den Output in eine Datei schreibt
    ''' oder druckt etc.
    ''' </summary>
    Public Class ContentGroupingDelegator(Of TArg, TResult)
        Inherits DelegatorBaseTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult),
            IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult))

        ''' <summary>
        ''' Built once in the constructor around lockableInner from the base class and registered as
        ''' this delegator's only option.
        ''' </summary>
        Private ReadOnly _oneOutputPerContent As OneOutputPerContentGrouping(Of TArg, TResult)
        Private ReadOnly _printInStagesDataProvider As Gui_FP.GuiLogic.OutputTasks.PrintInStagesDataProvider

        Public Sub New(inner As IChainTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult)),
            printInStagesDataProvider As Gui_FP.GuiLogic.OutputTasks.PrintInStagesDataProvider)
            MyBase.New(inner)
            ' The option wraps lockableInner from the base class, not the raw inner parameter.
            _oneOutputPerContent = New OneOutputPerContentGrouping(Of TArg, TResult)(lockableInner)
            _printInStagesDataProvider = printInStagesDataProvider

            RegisterDelegatorOptions({ _
                _oneOutputPerContent})
        End Sub

        ''' <summary>
        ''' The record mode is read from the provider on every call rather than cached, so a changed
        ''' setting applies to the next batch.
        ''' </summary>
        Protected Overrides Function SelectOptionForPerform(
            data As IEnumerable(Of PageWithContent),
            arg As TArg) As IChainTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult))

            Select Case _printInStagesDataProvider.PrintRecordsInStageConfiguration

                Case PrintRecordsInStageMode.NeverConfirm
                    ' No per-record stage is wanted, so no option is chosen.
                    Return Nothing

                Case PrintRecordsInStageMode.ConfirmEveryRecord
                    Return _oneOutputPerContent

                Case Else
                    ' A mode with no case here fails loudly instead of silently skipping the
                    ' grouping.
                    Throw New InvalidOperationException("unbekannter PrintRecordsInStageMode")

            End Select
        End Function

    End Class

    Public Class PageGroupingDelegator(Of TArg, TResult)
        Inherits DelegatorBaseTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult),
            IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult))

        Private ReadOnly _oneOutputPerPageGrouping As OneOutputPerPageGrouping(Of TArg, TResult)
        ''' <summary>
        ''' Unlike the per-page grouping, this one also needs the formular pages passed to the
        ''' constructor.
        ''' </summary>
        Private ReadOnly _oneOutputPerTwoPagesFromFormularGrouping As OneOutputPerTwoPagesFromFormularGrouping(Of TArg, TResult)
        Private ReadOnly _printInStagesDataProvider As Gui_FP.GuiLogic.OutputTasks.PrintInStagesDataProvider

        Public Sub New(inner As IChainTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult)),
            printInStagesDataProvider As Gui_FP.GuiLogic.OutputTasks.PrintInStagesDataProvider,
            formularPages As IReadOnlyList(Of AppWorkspace.AppWorkspace.AppWorkspacePage))
            MyBase.New(inner)

            _printInStagesDataProvider = printInStagesDataProvider
            _oneOutputPerPageGrouping = New OneOutputPerPageGrouping(Of TArg, TResult)(lockableInner)
            _oneOutputPerTwoPagesFromFormularGrouping = _
               New OneOutputPerTwoPagesFromFormularGrouping(Of TArg, TResult)(lockableInner, formularPages)

            RegisterDelegatorOptions({ _
               _oneOutputPerPageGrouping,
               _oneOutputPerTwoPagesFromFormularGrouping})
        End Sub

        ''' <summary>
        ''' Same pattern as the content delegator, but driven by the page mode: one stage per page,
        ''' one per two pages, or none.
        ''' </summary>
        Protected Overrides Function SelectOptionForPerform(
            data As IEnumerable(Of PageWithContent),
            arg As TArg) As IChainTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult))

            Select Case _printInStagesDataProvider.PrintPagesInStageConfiguration

                Case PrintPagesInStageMode.NeverConfirm
                    Return Nothing

                Case PrintPagesInStageMode.ConfirmEveryTwoPages
                    Return _oneOutputPerTwoPagesFromFormularGrouping

                Case PrintPagesInStageMode.ConfirmEveryPage
                    Return _oneOutputPerPageGrouping

                Case Else
                    Throw New InvalidOperationException("unbekannter PrintPagesInStageMode")

            End Select
        End Function

    End Class

    ''' <summary>
    ''' Erzeugt einen Output für alle Records oder Seiten (TData)
    ''' </summary>
    Public Class OneOutputForAllGrouping(Of TData, TArg, TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of TData), TArg, IEnumerable(Of TResult))

        Public Sub New(outputTask As IChainTask(Of IEnumerable(Of TData), TArg, IEnumerable(Of TResult)))
            MyBase.New(outputTask)
        End Sub

        ''' <summary>
        ''' Passes the whole sequence through in one call, so the inner task produces a single
        ''' output for all items.
        ''' </summary>
        Public Overrides Function Perform(data As IEnumerable(Of TData), arg As TArg) As IEnumerable(Of TResult)
            Return inner.Perform(data, arg)
        End Function
    End Class

    ''' <summary>
    ''' Erzeugt die für einen Record angeforderten Outputs nacheinander. Somit erreicht jeder Output die nachfolgende Task hier im Code,
    ''' bevor der nächste Output erzeugt wird. Die Outputs werden als IEnumerable übergeben.
    ''' </summary>
    Public Class OneOutputPerContentGrouping(Of TArg, TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult))

        Public Sub New(outputTask As IChainTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult)))
            MyBase.New(outputTask)
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), arg As TArg) As IEnumerable(Of TResult)
            ' GroupBy keeps keys in order of first appearance and keeps pages within a group in
            ' input order, and pages with Nothing as Content form their own group. For example,
            ' contents A, A, B, A give two inner calls: first A with three pages, then B with one.
            ' ToArray forces every inner call to run here, in that order, instead of when the
            ' caller enumerates.
            Return data.GroupBy(Function(elem) elem.Content).SelectMany(Function(v) inner.Perform(v, arg)).ToArray()
        End Function
    End Class

    ''' <summary>
    ''' Erzeugt die für eine Seite angeforderten Outputs nacheinander. Somit erreicht jeder Output die nachfolgende Task hier im Code,
    ''' bevor der nächste Output erzeugt wird. Die Outputs werden als IEnumerable übergeben.
    ''' </summary>
    Public Class OneOutputPerPageGrouping(Of TArg, TResult)
        Inherits ChainTaskLink(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult),
            IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult))

        Public Sub New(outputTask As IChainTask(Of IEnumerable(Of PageWithContent), TArg, IEnumerable(Of TResult)))
            MyBase.New(outputTask)
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of PageWithContent), arg As TArg) As IEnumerable(Of TResult)
            ' Each page is wrapped in a one-element array, so pages P1, P2, P3 cause three inner
            ' calls whose results are flattened. ToArray runs them all at once and in page order.
            Return data.SelectMany(Function(v) inner.Perform({v}, arg)).ToArray()
        End Function
    End Class
End Namespace
