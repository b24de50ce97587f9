Namespace App.Common.ChainTask
''' <summary>
''' Base for a task that, on every Perform, hands the call to one of several registered options or,
''' when SelectOptionForPerform returns Nothing, straight to inner. The options are built on
''' lockableInner, so they reach the same inner task; Initialize and Close of inner are done once, by
''' this delegator, and reach every option too.
''' </summary>
Public MustInherit Class DelegatorBaseTask(Of TData, TArg, TResult, TInnerData, TInnerArg, TInnerResult)
    Inherits ChainTaskLink(Of TData, TArg, TResult, TInnerData, TInnerArg, TInnerResult)

    ''' <summary>
    ''' The inner task for the options: Perform passes through, InitializePerform and Close are
    ''' left out, because the delegator does them for inner itself.
    ''' </summary>
    Protected ReadOnly lockableInner As IChainTask(Of TInnerData, TInnerArg, TInnerResult)

    Private ReadOnly _options As New List(Of IChainTask(Of TData, TArg, TResult))

    Protected Sub New(inner As IChainTask(Of TInnerData, TInnerArg, TInnerResult))
        MyBase.New(inner)
        lockableInner = New LifecycleLockedTask(inner)
    End Sub

    Protected Sub RegisterDelegatorOptions(ParamArray options As IChainTask(Of TData, TArg, TResult)())
        For Each o In options
            If o Is Nothing Then Throw New ArgumentNullException(NameOf(options))
            ' inner is closed by the delegator itself; an option returning inner is no option.
            If o IsNot inner AndAlso Not _options.Contains(o) Then _options.Add(o)
        Next
    End Sub

    ''' <summary>
    ''' Returns the option that performs this call, or Nothing to hand the call to inner directly.
    ''' </summary>
    Protected MustOverride Function SelectOptionForPerform(data As TData, arg As TArg) As IChainTask(Of TData, TArg, TResult)

    ''' <summary>
    ''' The data inner is initialized with. By default the same data, which needs TInnerData to be
    ''' TData.
    ''' </summary>
    Protected Overridable Function ConvertAllDataDataTypeToInnerDataType(allData As IEnumerable(Of TData)) As IEnumerable(Of TInnerData)
        Return DirectCast(DirectCast(allData, Object), IEnumerable(Of TInnerData))
    End Function

    Public Overrides Sub InitializePerform(allData As IEnumerable(Of TData))
        For Each o In _options
            o.InitializePerform(allData)
        Next
        inner.InitializePerform(ConvertAllDataDataTypeToInnerDataType(allData))
    End Sub

    Public Overrides Function Perform(data As TData, arg As TArg) As TResult
        Dim selectedOption = SelectOptionForPerform(data, arg)
        If selectedOption IsNot Nothing Then Return selectedOption.Perform(data, arg)
        ' Bypass: inner works on the same types here.
        Return DirectCast(DirectCast(inner.Perform(DirectCast(DirectCast(data, Object), TInnerData), DirectCast(DirectCast(arg, Object), TInnerArg)), Object), TResult)
    End Function

    ''' <summary>
    ''' Inner closes first, so an option that acts on Close sees the finished work of inner.
    ''' </summary>
    Public Overrides Sub Close(success As Boolean)
        MyBase.Close(success)
        For Each o In _options
            o.Close(success)
        Next
    End Sub

    Private NotInheritable Class LifecycleLockedTask
        Implements IChainTask(Of TInnerData, TInnerArg, TInnerResult)

        Private ReadOnly _inner As IChainTask(Of TInnerData, TInnerArg, TInnerResult)

        Public Sub New(inner As IChainTask(Of TInnerData, TInnerArg, TInnerResult))
            _inner = inner
        End Sub

        Public Sub InitializePerform(allData As IEnumerable(Of TInnerData)) Implements IChainTask(Of TInnerData, TInnerArg, TInnerResult).InitializePerform
        End Sub

        Public Function Perform(data As TInnerData, arg As TInnerArg) As TInnerResult Implements IChainTask(Of TInnerData, TInnerArg, TInnerResult).Perform
            Return _inner.Perform(data, arg)
        End Function

        Public Sub Close(success As Boolean) Implements IChainTask(Of TInnerData, TInnerArg, TInnerResult).Close
        End Sub
    End Class
End Class

''' <summary>
''' Shortcut for a delegator whose inner task has the same three types as the delegator.
''' </summary>
Public MustInherit Class DelegatorBaseTask(Of TData, TArg, TResult)
    Inherits DelegatorBaseTask(Of TData, TArg, TResult, TData, TArg, TResult)

    Protected Sub New(inner As IChainTask(Of TData, TArg, TResult))
        MyBase.New(inner)
    End Sub
End Class
End Namespace
