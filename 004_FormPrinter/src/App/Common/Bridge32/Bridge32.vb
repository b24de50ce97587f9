Imports System.Windows.Forms

Namespace App.Common.Bridge32
	''' <summary>
	''' Represents the type of an exception that is thrown by 
	''' classes calling Bridge32.
	''' </summary>
	Public Enum Bridge32ExceptionType
		''' <summary>
		''' Unknown is declared first, so it is 0 and the value of an unset field.
		''' </summary>
		Unknown
		NotStarted
		NoResponse
		Crashed
		UnexpectedResponse
		KnownExceptionWhileExecute
		CriticalExceptionWhileExecute
		Useage
	End Enum

	''' <summary>
	''' Defines the kind of Bridge32Result, i.e. OK or ERROR
	''' </summary>
	Public Enum Bridge32ResultType
		OK
		[ERROR]
	End Enum
End Namespace
