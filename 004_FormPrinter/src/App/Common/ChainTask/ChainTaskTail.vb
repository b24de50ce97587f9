' Last element of a chain: it implements IChainTask without an inner task, and InitializePerform
' and Close do nothing by default, so a subclass only has to supply Perform.
Namespace App.Common.ChainTask

Public MustInherit Class ChainTaskTail(Of TData, TArg, TResult)
    Implements IChainTask(Of TData, TArg, TResult)

    Public MustOverride Function Perform(data As TData, arg As TArg) As TResult Implements IChainTask(Of TData, TArg, TResult).Perform

    Protected Sub New()
    End Sub

    Public Overridable Sub InitializePerform(allData As IEnumerable(Of TData)) Implements IChainTask(Of TData, TArg, TResult).InitializePerform
    End Sub

    Public Overridable Sub Close(success As Boolean) Implements IChainTask(Of TData, TArg, TResult).Close
    End Sub
End Class

End Namespace
