' Exception for license permission errors; each constructor only forwards to the matching
' Exception constructor, and DebuggerStepThrough keeps the debugger from stepping into them.
Namespace App.Core.Permission

    Public Class LicenSePermissionException : Inherits Exception
        <DebuggerStepThrough()> _
        Public Sub New()
            MyBase.New()
        End Sub
        <DebuggerStepThrough()> _
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        <DebuggerStepThrough()> _
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

End Namespace
