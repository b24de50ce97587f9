' Passes an exception to every registered handler in order. A handler that throws does not stop
' the remaining handlers. After all have run, the last exception thrown by a handler is rethrown
' and any earlier ones are dropped.
Namespace App.Common.ExceptionHandling
''' <summary>
''' Verbindet mehrere Fehlerbehandlungen. Der exception <see cref="Handler"/> wird an alle übergebenen Implementationen weitergegeben.
''' </summary>
Public Class CompositeExceptionHandler
    Implements IExceptionHandler

    Private ReadOnly _exceptionHandlers As New List(Of IExceptionHandler)
    ''' <summary>
    ''' Returned as the mutable list itself, so handlers can be added or removed after construction.
    ''' </summary>
    Public ReadOnly Property ExceptionHandlers As ICollection(Of IExceptionHandler)
        Get
            Return _exceptionHandlers
        End Get
    End Property

    Public Sub New(ParamArray exceptionHandlers As IExceptionHandler())
        For Each handler In exceptionHandlers
            Me.ExceptionHandlers.Add(handler)
        Next
    End Sub

    Public Sub HandleException(ex As Exception) Implements IExceptionHandler.HandleException

        Dim handlerException As Exception = Nothing
        For Each handler In ExceptionHandlers
            Try
                handler.HandleException(ex)
            Catch ex2 As Exception
                handlerException = ex2
            End Try
        Next

        If handlerException IsNot Nothing Then
            Throw handlerException
        End If
    End Sub

End Class
End Namespace
