Namespace App.Common.Scan
	''' <summary>
	''' A scan failed. The category tells the caller (ScanFacade) whether to retry, to switch the
	''' interface or to give up; the message is the text meant for the user (may be empty).
	''' </summary>
	Public Class ScanException
		Inherits Exception

		Private ReadOnly _messageToUser As String

		''' <summary>
		''' The code of the scan interface that failed.
		''' </summary>
		Public ReadOnly Property InterfaceCode As String
		Public ReadOnly Property Category As ScanExceptionCategory
		''' <summary>
		''' Unexpected failure (internal error): it is reported.
		''' </summary>
		Public ReadOnly Property IsFatal As Boolean
		''' <summary>
		''' Another component (scanner driver, helper) has already dealt with the error towards the
		''' user, so it is not shown again.
		''' </summary>
		Public ReadOnly Property WasHandledByOtherComponent As Boolean
		Public ReadOnly Property ErrorCode As Integer

		Public Sub New(interfaceCode As String,
					   category As ScanExceptionCategory,
					   Optional isFatal As Boolean = False,
					   Optional wasHandledByOtherComponent As Boolean = False,
					   Optional messageToUser As String = "",
					   Optional errorCode As Integer = 0,
					   Optional innerException As Exception = Nothing)
			MyBase.New(messageToUser, innerException)
			_InterfaceCode = interfaceCode
			_Category = category
			_IsFatal = isFatal
			_WasHandledByOtherComponent = wasHandledByOtherComponent
			_messageToUser = If(messageToUser, "")
			_ErrorCode = errorCode
		End Sub

		''' <summary>
		''' Only the text for the user; empty when there is none.
		''' </summary>
		Public Overrides ReadOnly Property Message As String
			Get
				Return _messageToUser
			End Get
		End Property

		Public ReadOnly Property ShouldLog As Boolean
			Get
				Return IsFatal
			End Get
		End Property

		Public ReadOnly Property ShouldNoticeUser As Boolean
			Get
				Return Not WasHandledByOtherComponent
			End Get
		End Property

		Public Overrides Function ToString() As String
			Return $"ScanException (Interface {InterfaceCode}, {Category}, Code {ErrorCode}): {Message}{If(InnerException IsNot Nothing, vbNewLine & InnerException.ToString(), "")}"
		End Function
	End Class
End Namespace
