' Base classes for chain links. A link implements IChainTask for its outer signature and holds
' exactly one inner task with its own signature, so links can be stacked until a task without an
' inner task, such as ChainTaskTail, ends the chain.
Namespace App.Common.ChainTask
Public MustInherit Class ChainTaskLink(Of TData, TArg, TResult, TInnerData, TInnerArg, TInnerResult)
    Implements IChainTask(Of TData, TArg, TResult)

    Protected ReadOnly inner As IChainTask(Of TInnerData, TInnerArg, TInnerResult)

    Public MustOverride Function Perform(data As TData, arg As TArg) As TResult Implements IChainTask(Of TData, TArg, TResult).Perform

    ''' <summary>
    ''' Rejecting Nothing guarantees that every link has a task below it to forward to.
    ''' </summary>
    Protected Sub New(inner As IChainTask(Of TInnerData, TInnerArg, TInnerResult))
        If inner Is Nothing Then Throw New ArgumentNullException(NameOf(inner))
        Me.inner = inner
    End Sub

    ''' <summary>
    ''' The data is passed on unconverted, so links whose TData differs from TInnerData override
    ''' this, as the data adapters in ChainTaskFactory do.
    ''' </summary>
    Public Overridable Sub InitializePerform(allData As IEnumerable(Of TData)) Implements IChainTask(Of TData, TArg, TResult).InitializePerform
        inner.InitializePerform(allData)
    End Sub

    Public Overridable Sub Close(success As Boolean) Implements IChainTask(Of TData, TArg, TResult).Close
        inner.Close(success)
    End Sub

    ''' <summary>
    ''' Forwards to ChainTaskFactory, with the link's own type parameters supplying TData through
    ''' TInnerResult.
    ''' </summary>
    Public Shared Function CreateWithOtherArgument(Of TNewArg)(factoryMethod As Func(Of IChainTask(Of TInnerData, TInnerArg, TInnerResult), ChainTaskLink(Of TData, TArg, TResult, TInnerData, TInnerArg, TInnerResult)), inner As IChainTask(Of TInnerData, TNewArg, TInnerResult), Optional usedArgumentForInstance As TArg = Nothing) As IChainTask(Of TData, TNewArg, TResult)
        Return ChainTaskFactory.CreateWithOtherArgument(factoryMethod, inner, usedArgumentForInstance)
    End Function
End Class

''' <summary>
''' For links whose outer and inner signatures are identical.
''' </summary>
Public MustInherit Class ChainTaskLink(Of TData, TArg, TResult)
    Inherits ChainTaskLink(Of TData, TArg, TResult, TData, TArg, TResult)

    Protected Sub New(inner As IChainTask(Of TData, TArg, TResult))
        MyBase.New(inner)
    End Sub

    ''' <summary>
    ''' Passes the call on to inner unchanged; links override it and call MyBase.Perform.
    ''' </summary>
    Public Overrides Function Perform(data As TData, arg As TArg) As TResult
        Return inner.Perform(data, arg)
    End Function
End Class
End Namespace
