' Plain exception type that marks an aborted operation, offering the three usual constructors,
' which forward to Exception.
Namespace App.Common.Utils
Public Class AbortException
    Inherits Exception

    <DebuggerStepThrough()>
    Public Sub New()
    End Sub

    <DebuggerStepThrough()>
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    <DebuggerStepThrough()>
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
End Namespace
