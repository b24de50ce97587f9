Imports FormPrinter.App.Common.Interactions

Namespace App.Common.ExceptionHandling
''' <summary>
''' Tells the user about an exception. Rules are tried in the order they were added; the first rule
''' that fits the exception gives the message, and exceptions no rule fits are not shown.
''' </summary>
Public Class NotifyUserExceptionHandler
    Implements IExceptionHandler

    Private ReadOnly _notifyUser As Action(Of String, NotificationLevel)
    Private ReadOnly _rules As New List(Of Func(Of Exception, String))

    Public Sub New(notifyUser As Action(Of String, NotificationLevel))
        If notifyUser Is Nothing Then Throw New ArgumentNullException(NameOf(notifyUser))
        _notifyUser = notifyUser
    End Sub

    ''' <summary>
    ''' Shows the message for every exception of type T (or derived from it).
    ''' </summary>
    Public Function NotifyUserWhenExceptionThrown(Of T As Exception)(message As Func(Of T, String)) As NotifyUserExceptionHandler
        Return NotifyUserWhenTrue(Of T)(Function(ex) True, message)
    End Function

    ''' <summary>
    ''' Shows the message for every exception of type T for which the condition holds.
    ''' </summary>
    Public Function NotifyUserWhenTrue(Of T As Exception)(condition As Func(Of T, Boolean), message As Func(Of T, String)) As NotifyUserExceptionHandler
        If condition Is Nothing Then Throw New ArgumentNullException(NameOf(condition))
        If message Is Nothing Then Throw New ArgumentNullException(NameOf(message))
        ' A rule answers Nothing when it does not fit.
        _rules.Add(Function(ex)
                       Dim typed = TryCast(ex, T)
                       If typed Is Nothing OrElse Not condition(typed) Then Return Nothing
                       Return message(typed)
                   End Function)
        Return Me
    End Function

    Public Sub HandleException(ex As Exception) Implements IExceptionHandler.HandleException
        For Each rule In _rules
            Dim message = rule(ex)
            If message IsNot Nothing Then
                _notifyUser(message, NotificationLevel.Error)
                Return
            End If
        Next
    End Sub
End Class
End Namespace
