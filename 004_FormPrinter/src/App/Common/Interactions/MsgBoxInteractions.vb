' Shows the program's messages and questions as modal message boxes and turns each button choice
' into a return value or an AbortException. Icon maps the notification level to the box icon; the
' two Ask methods use the question mark instead for the Normal level.
Imports FormPrinter.App.Common.Utils

Namespace App.Common.Interactions
   ''' <summary>
   ''' IUserInteractions through message boxes, titled with the program name. The level chooses
   ''' the icon.
   ''' </summary>
   Public Class MsgBoxInteractions
      Implements IUserInteractions

      Private Shared Function Icon(level As NotificationLevel) As MsgBoxStyle
         ' Only Critical and Warning get their own icon; any other level shows the information
         ' icon.
         Select Case level
            Case NotificationLevel.Critical
               Return MsgBoxStyle.Critical
            Case NotificationLevel.Warning
               Return MsgBoxStyle.Exclamation
            Case Else
               Return MsgBoxStyle.Information
         End Select
      End Function

      Public Sub InformUser(msg As String, level As NotificationLevel) Implements IUserInteractions.InformUser
         MsgBox(msg, MsgBoxStyle.OkOnly Or Icon(level), Context.MsgBoxÜberschrift)
      End Sub

      Public Function InformUserWithAbort(msg As String, level As NotificationLevel) As Boolean Implements IUserInteractions.InformUserWithAbort
         ' Only the OK button gives True; Cancel, or closing the box, gives False.
         Return MsgBox(msg, MsgBoxStyle.OkCancel Or Icon(level), Context.MsgBoxÜberschrift) = MsgBoxResult.Ok
      End Function

      Public Function AskUser(question As String, Optional level As NotificationLevel = NotificationLevel.Normal) As Boolean Implements IUserInteractions.AskUser
         Return MsgBox(question, MsgBoxStyle.YesNo Or If(level = NotificationLevel.Normal, MsgBoxStyle.Question, Icon(level)), Context.MsgBoxÜberschrift) = MsgBoxResult.Yes
      End Function

      ''' <summary> Yes gives True, No gives False; Cancel throws an AbortException. </summary>
      Public Function AskUserWithAbort(question As String, level As NotificationLevel) As Object Implements IUserInteractions.AskUserWithAbort
         ' The answer comes back as a boxed Boolean; Cancel or closing the box ends the caller's
         ' action through the exception instead of a value.
         Select Case MsgBox(question, MsgBoxStyle.YesNoCancel Or If(level = NotificationLevel.Normal, MsgBoxStyle.Question, Icon(level)), Context.MsgBoxÜberschrift)
            Case MsgBoxResult.Yes
               Return True
            Case MsgBoxResult.No
               Return False
            Case Else
               Throw New AbortException()
         End Select
      End Function

      ''' <summary> Retry returns, so the caller repeats its action; Cancel throws an AbortException. </summary>
      Public Sub RequestUserToRetry(msg As String, level As NotificationLevel) Implements IUserInteractions.RequestUserToRetry
         ' Any answer but Retry, closing the box included, throws.
         If MsgBox(msg, MsgBoxStyle.RetryCancel Or Icon(level), Context.MsgBoxÜberschrift) <> MsgBoxResult.Retry Then
            Throw New AbortException()
         End If
      End Sub
   End Class
End Namespace
