Imports System.Windows.Forms

Namespace App.Common.Interactions
	''' <summary>
	''' Represents a relevance level for outputting the information to the user.
	''' </summary>
	''' <see cref="IUserInteractions"/>
	Public Enum NotificationLevel
		''' <summary>
		''' Unkown level.
		''' </summary>
		Unknown
		''' <summary>
		''' Normal output, shown in non verbose mode, too.
		''' </summary>
		Normal
		''' <summary>
		''' Warning output, recognized by the user in non verbose mode, too.
		''' </summary>
		Warning
		''' <summary>
		''' Critical output, recognized by the user in non verbose mode, too.
		''' </summary>
		''' <remarks>
		''' This is more related to a known exception than to a developer's error.
		''' </remarks>
		Critical
		''' <summary>Same as <see cref="Normal"/> (name used by the callers).</summary>
		Info = Normal
		''' <summary>Same as <see cref="Normal"/> (name used by the callers).</summary>
		Information = Normal
		''' <summary>Same as <see cref="Warning"/> (name used by the callers).</summary>
		Warn = Warning
		''' <summary>Same as <see cref="Critical"/> (name used by the callers).</summary>
		[Error] = Critical
		ErrorMessage = Critical
		Exclamation = Warning
		''' <summary>Further names the callers use for the levels above.</summary>
		Warnung = Warning
		Fehler = Critical
		Question = Normal
		Notice = Normal
		Cancel = Normal
		Attention = Warning
		Important = Warning
	End Enum

	''' <summary>
	''' A simple interface to interact with the user/gui.
	''' </summary>
	''' <remarks>
	''' This interface reduces the dependency upon a gui component within the smaller classes.
	''' </remarks>
	Public Interface IUserInteractions
		''' <summary>
		''' Display a message to the user.
		''' </summary>
		''' <param name="msg">The message</param>
		''' <param name="level">The NotificationLevel of this message.</param>
		Sub InformUser(msg As String, level As NotificationLevel)

		''' <summary>
		''' Inform the user and stop everything with a OK abort message!
		''' </summary>
		''' <param name="msg">The message to display</param>
		''' <param name="level">The <see cref="NotificationLevel"/> of this message.</param>
		''' <returns>True if the user confirmed with OK, False if he aborted.</returns>
		Function InformUserWithAbort(msg As String, level As NotificationLevel) As Boolean

		''' <summary>
		''' Ask the user and display a "yes- and no-button" to the question. 
		''' </summary>
		''' <param name="question">The question to the user</param>
		''' <param name="level">The <see cref="NotificationLevel"/> of this question.</param>
		''' <returns>True if the user confirmed!</returns>
		Function AskUser(question As String, Optional level As NotificationLevel = NotificationLevel.Normal) As Boolean

		''' <summary>
		''' Ask the user the question and allow to abort.
		''' </summary>
		''' <param name="question">The question to the user</param>
		''' <param name="level">The <see cref="NotificationLevel"/> of this question.</param>
		''' <returns>The user's answer.</returns>
		Function AskUserWithAbort(question As String, level As NotificationLevel) As Object

		''' <summary>
		''' Asks the user to retry the current action.
		''' Displays a retry and an abort button.
		''' </summary>
		''' <param name="msg">The message to the user.</param>
		''' <param name="level">The <see cref="NotificationLevel"/> of this message.</param>
		''' <remarks>
		''' The current action can't be established within this interface,
		''' this must happen within the "retry-action".
		''' </remarks>
		Sub RequestUserToRetry(msg As String, level As NotificationLevel)
	End Interface
End Namespace
