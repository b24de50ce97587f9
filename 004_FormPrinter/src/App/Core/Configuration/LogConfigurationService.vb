Imports log4net
Imports log4net.Appender
Imports log4net.Core

Namespace App.Core.Configuration
   ''' <summary>
   ''' Switches the sending of non-critical error reports (ERROR events) on or off: the appenders
   ''' of the log4net configuration whose name starts with "ErrorReport" get the threshold ERROR
   ''' when reports are wanted, else FATAL, so crash reports are always sent.
   ''' </summary>
   Public Class LogConfigurationService
      Public Const ErrorReportAppenderPrefix As String = "ErrorReport"

      Public ReadOnly Property SendNonCriticalErrorReports As Boolean

      Public Sub SetSendNonCriticalErrorReports(send As Boolean)
         _SendNonCriticalErrorReports = send
         Dim threshold = If(send, Level.Error, Level.Fatal)
         For Each reportAppender In LogManager.GetRepository(GetType(Context).Assembly).GetAppenders().OfType(Of AppenderSkeleton)()
            If reportAppender.Name IsNot Nothing AndAlso reportAppender.Name.StartsWith(ErrorReportAppenderPrefix, StringComparison.OrdinalIgnoreCase) Then
               reportAppender.Threshold = threshold
            End If
         Next
      End Sub
   End Class
End Namespace
