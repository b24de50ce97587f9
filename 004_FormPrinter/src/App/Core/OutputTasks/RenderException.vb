' Exception type for rendering failures. Its three constructors pass the message and inner
' exception to Exception, and DebuggerStepThrough keeps the debugger out of them.
Namespace App.Core.OutputTasks

    Public Class RenderException
        Inherits Exception

        <DebuggerStepThrough>
        Public Sub New()
        End Sub

        <DebuggerStepThrough>
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub


        <DebuggerStepThrough>
        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class
End Namespace
