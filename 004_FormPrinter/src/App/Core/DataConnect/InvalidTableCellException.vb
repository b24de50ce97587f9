' Exception type with no members of its own; its three constructors pass an optional message and
' inner exception on to the base Exception.
Namespace App.Core.DataConnect
    <DebuggerNonUserCode()>
    Public Class InvalidTableCellException : Inherits Exception
        Public Sub New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class
End Namespace
