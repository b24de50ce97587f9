' Link that keeps the data and result types but converts the argument: each Perform applies
' exchangeArgFunc to the outer argument and passes the result to the inner task, while
' InitializePerform and Close pass through unchanged.
Namespace App.Common.ChainTask
Friend Class ExcangeArgChainTask(Of TData, TArg, TResult, TExcangedInnerArg)
    Inherits ChainTaskLink(Of TData, TArg, TResult, TData, TExcangedInnerArg, TResult)

    Private ReadOnly exchangeArgFunc As Func(Of TArg, TExcangedInnerArg)

    Public Sub New(inner As IChainTask(Of TData, TExcangedInnerArg, TResult), exchangeArgFunc As Func(Of TArg, TExcangedInnerArg))
        MyBase.New(inner)
        If exchangeArgFunc Is Nothing Then Throw New ArgumentNullException(NameOf(exchangeArgFunc))
        Me.exchangeArgFunc = exchangeArgFunc
    End Sub

    Public Overrides Function Perform(data As TData, arg As TArg) As TResult
        Dim innerArg = exchangeArgFunc(arg)
        Return inner.Perform(data, innerArg)
    End Function
End Class
End Namespace
