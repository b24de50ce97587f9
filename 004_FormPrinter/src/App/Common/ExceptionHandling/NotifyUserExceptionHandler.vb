Imports FormPrinter.App.Common.Interactions

Namespace App.Common.ExceptionHandling
   ''' <summary>
   ''' Tells the user about an exception: the first rule that fits the exception (its type and,
   ''' if given, its condition) makes the message, which goes to the notify action (e.g.
   ''' IUserInteractions.InformUser). An exception no rule fits is not shown.
   ''' </summary>
   Public Class NotifyUserExceptionHandler
      Implements IExceptionHandler

      Private ReadOnly notify As Action(Of String, NotificationLevel)
      Private ReadOnly rules As New List(Of Func(Of Exception, String))

      Public Sub New(notify As Action(Of String, NotificationLevel))
         Me.notify = notify
      End Sub

      ''' <summary> Exceptions of type TException for which condition holds are shown with message. </summary>
      Public Function NotifyUserWhenTrue(Of TException As Exception)(condition As Func(Of TException, Boolean), message As Func(Of TException, String)) As NotifyUserExceptionHandler
         rules.Add(Function(ex)
                      Dim typed = TryCast(ex, TException)
                      If typed Is Nothing OrElse (condition IsNot Nothing AndAlso Not condition(typed)) Then Return Nothing
                      Return message(typed)
                   End Function)
         Return Me
      End Function

      ''' <summary> Exceptions of type TException are shown with message. </summary>
      Public Function NotifyUserWhenExceptionThrown(Of TException As Exception)(message As Func(Of TException, String)) As NotifyUserExceptionHandler
         Return NotifyUserWhenTrue(Of TException)(Nothing, message)
      End Function

      Public Sub HandleException(ex As Exception) Implements IExceptionHandler.HandleException
         For Each rule In rules
            Dim message = rule(ex)
            If message IsNot Nothing Then
               notify(message, NotificationLevel.Critical)
               Return
            End If
         Next
      End Sub
   End Class
End Namespace
