' Exception type for rendering failures with the three usual constructors; DebuggerStepThrough
' makes the debugger step over them.
Namespace App.Core.Rendering
	Public Class RenderException
		Inherits Exception
		<DebuggerStepThrough>
		Public Sub New()
		End Sub

		<DebuggerStepThrough>
		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		<DebuggerStepThrough>
		Public Sub New(ByVal message As String, ByVal innerException As Exception)
			MyBase.New(message, innerException)
		End Sub
	End Class
End Namespace
