' Runs a chain task over a data sequence with one argument and reports success as a Boolean. Any
' exception thrown by the chain goes to the exception handler instead of the caller.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.ExceptionHandling

Namespace App.Core.OutputTasks

    Public Class OutputTaskExecutor(Of TData, TArg)
        Private ReadOnly outputTask As IChainTask(Of TData, TArg, VoidValue)
        Private ReadOnly exceptionHandler As IExceptionHandler

        Public Sub New(outputTask As IChainTask(Of TData, TArg, VoidValue), exceptionHandler As IExceptionHandler)
            If outputTask Is Nothing Then Throw New ArgumentNullException(NameOf(outputTask))
            If exceptionHandler Is Nothing Then Throw New ArgumentNullException(NameOf(exceptionHandler))

            Me.outputTask = outputTask
            Me.exceptionHandler = exceptionHandler
        End Sub

        ''' <summary>
        ''' Returns True only when Start finishes without throwing; otherwise the exception is
        ''' handed to the handler, not rethrown, and False is returned.
        ''' </summary>
        Public Function Perform(data As IEnumerable(Of TData), arg As TArg) As Boolean
            Try
                ChainTaskExtensions.Start(outputTask, data, arg)
                Return True
            Catch ex As Exception
                exceptionHandler.HandleException(ex)
                Return False
            End Try
        End Function
    End Class
End Namespace
