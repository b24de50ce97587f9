Namespace App.Core.Diag
	''' <summary>
	''' Represents an application component that can be reported.
	''' </summary>
	Public Interface IReportTarget
		''' <summary>
		''' Reports the current state with the error with given error data.
		''' </summary>
		''' <param name="errorData">The data to report.</param>
		''' <returns>true if the error data already had been reported, false otherwise.</returns>
		Function ReportError(errorData As String) As Boolean
	End Interface
End Namespace
