' Runs a chain task over a sequence of data with one argument and reports the outcome as a
' Boolean. Any exception thrown while the task runs goes to the injected exception handler and
' does not reach the caller. Neither collaborator may be null.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.ExceptionHandling

Namespace App.Core.Rendering.OutputTasks
    Public Class OutputTaskExecutor(Of TData, TArg)
        Private ReadOnly outputTask As IChainTask(Of TData, TArg, VoidValue)
        Private ReadOnly exceptionHandler As IExceptionHandler

        Public Sub New(outputTask As IChainTask(Of TData, TArg, VoidValue), exceptionHandler As IExceptionHandler)
            If (outputTask Is Nothing) Then
                Throw New ArgumentNullException("outputTask")
            End If
            If (exceptionHandler Is Nothing) Then
                Throw New ArgumentNullException("errorHandler")
            End If

            Me.outputTask = outputTask
            Me.exceptionHandler = exceptionHandler
        End Sub

        ''' <summary>
        ''' Returns True only when Start finished without throwing; on False the handler has already
        ''' received the exception.
        ''' </summary>
        Public Function Perform(data As IEnumerable(Of TData), arg As TArg) As Boolean
            Try
                outputTask.Start(data, arg)
                Return True
            Catch ex As Exception
                exceptionHandler.HandleException(ex)
                Return False
            End Try
        End Function

    End Class
End Namespace
