' Wraps an inner chain task and, on each perform, chooses either the inner task itself or a
' ShowPrintOptimizationAfterPrintTask built around the base class's lockableInner, depending on
' the print data bag's ShowPrintOptimizationAfterPrint flag.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.OutputTasks

Namespace Gui_FP.GuiLogic.OutputTasks
'''  ShowPrintOptimizationAfterPrintTask wird ÜBER/VOR allen anderen Tasks eingeschoben
Public Class ShowPrintOptimizationAfterPrintDelegator(Of TData, TArg, TResult)
    Inherits DelegatorBaseTask(Of TData, TArg, TResult)
    Private ReadOnly _showPrintOptimizationAfterPrintTask As ShowPrintOptimizationAfterPrintTask(Of TData, TArg, TResult)
    Private ReadOnly _printDataBag As PrintDataBag

    Sub New(inner As IChainTask(Of TData, TArg, TResult), printDataBag As IPrintDataBag)
        MyBase.New(inner)
        _printDataBag = printDataBag
        _showPrintOptimizationAfterPrintTask = _
            New ShowPrintOptimizationAfterPrintTask(Of TData, TArg, TResult)(MyBase.lockableInner, printDataBag)

        MyBase.RegisterDelegatorOptions(New IChainTask(Of TData, TArg, TResult)() {_showPrintOptimizationAfterPrintTask})
    End Sub


    ''' <summary>
    ''' The flag is checked on every call, so changing it between runs switches the path without
    ''' rebuilding the delegator.
    ''' </summary>
    Protected Overrides Function SelectOptionForPerform(data As TData, arg As TArg) As IChainTask(Of TData, TArg, TResult)
        If _printDataBag.ShowPrintOptimizationAfterPrint Then Return _showPrintOptimizationAfterPrintTask
        Return inner
    End Function

End Class

End Namespace
