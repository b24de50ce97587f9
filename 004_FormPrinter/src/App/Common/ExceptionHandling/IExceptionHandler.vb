Namespace App.Common.ExceptionHandling
	''' <summary>
	''' Handles exceptions that occur in the application.
	''' </summary>
	Public Interface IExceptionHandler
		''' <summary>
		''' Handles the passed exception.
		''' </summary>
		''' <param name="ex">The exception to handle.</param>
		Sub HandleException(ex As Exception)
	End Interface
End Namespace
