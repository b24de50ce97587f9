Imports log4net.Appender
Imports log4net.Core

Namespace App.Core.Diag
''' <summary>
''' log4net appender that sends logged errors as error reports (ErrorReport): FATAL events as
''' critical reports, ERROR events as reports of unknown kind. Its name in log4net.config starts
''' with "ErrorReport", so LogConfigurationService switches the non-critical reports on and off.
''' Target (from log4net.config) chooses where the reports go: Network (Weblinks.PHP_ReportError),
''' Debug or None.
''' </summary>
Public Class ErrorReportAppender
  Inherits AppenderSkeleton

  Public Property Target As String = "None"

  Public Overrides Sub ActivateOptions()
    MyBase.ActivateOptions()
    Select Case If(Target, "").Trim().ToLowerInvariant()
      Case "network"
        ErrorReport.ReportTarget = New NetworkReportTarget()
      Case "debug"
        ErrorReport.ReportTarget = New DebugReportTarget()
      Case Else
        ErrorReport.ReportTarget = New NoReportTarget()
    End Select
  End Sub

  Protected Overrides Sub Append(loggingEvent As LoggingEvent)
    Dim infos = {$"{loggingEvent.LoggerName}: {loggingEvent.RenderedMessage}"}
    If loggingEvent.Level >= Level.Fatal Then
      ' The program ends right after a crash, so the report is sent before returning.
      ErrorReport.ReportErrorSynchron(ErrorReport.ErrorIDs.Critical, loggingEvent.ExceptionObject, Environment.StackTrace, infos)
    Else
      ErrorReport.ReportError(ErrorReport.ErrorIDs.Unknown, loggingEvent.ExceptionObject, Environment.StackTrace, infos)
    End If
  End Sub
End Class
End Namespace
