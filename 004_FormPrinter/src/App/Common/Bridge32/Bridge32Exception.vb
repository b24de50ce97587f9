' Exception for failures of the helper process run by Bridge32Service. ExceptionType classifies
' the failure. For a crash the helper reports itself, ExternalInnerException holds the helper's
' exception details parsed from its error XML. Only CreateCriticalExternalException sets that
' field.
Namespace App.Common.Bridge32
Public Class Bridge32Exception
    Inherits Exception

    ''' <summary>
    ''' Stays Unknown when the parameterless constructor is used.
    ''' </summary>
    Private ReadOnly _exceptionType As Bridge32ExceptionType = Bridge32ExceptionType.Unknown

    Public ReadOnly Property ExceptionType As Bridge32ExceptionType
        Get
            Return _exceptionType
        End Get
    End Property

    Private _externalInnerException As Bridge32ExceptionInfo
    Public ReadOnly Property ExternalInnerException As Bridge32ExceptionInfo
        Get
            Return _externalInnerException
        End Get
    End Property

    <DebuggerStepThrough()>
    Public Sub New()
        MyBase.New()
    End Sub

    <DebuggerStepThrough()>
    Public Sub New(message As String, exceptionType As Bridge32ExceptionType)
        MyBase.New(message)
        Me._exceptionType = exceptionType
    End Sub

    <DebuggerStepThrough()>
    Public Sub New(message As String, exceptionType As Bridge32ExceptionType, innerException As Exception)
        MyBase.New(message, innerException)
        Me._exceptionType = exceptionType
    End Sub

    ''' <summary>
    ''' No return type is declared, so the result is typed as Object and callers must cast it, as
    ''' Bridge32Service does with CType. The external info is written to the private field because
    ''' no constructor accepts it.
    ''' </summary>
    Public Shared Function CreateCriticalExternalException(message As String, externalException As Bridge32ExceptionInfo)

        Dim bridge32Ex = New Bridge32Exception(message, Bridge32ExceptionType.CriticalExceptionWhileExecute)
        bridge32Ex._externalInnerException = externalException

        Return bridge32Ex
    End Function

End Class

End Namespace
