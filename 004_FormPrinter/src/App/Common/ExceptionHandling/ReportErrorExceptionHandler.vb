Imports log4net

Namespace App.Common.ExceptionHandling
   ''' <summary>
   ''' Reports exceptions as errors through the logger (the error report appenders of the log4net
   ''' configuration send them on): each rule names the exception type to report, the types left
   ''' out, and optionally a wrapper that adds details to the reported exception.
   ''' </summary>
   Public Class ReportErrorExceptionHandler
      Implements IExceptionHandler

      Private ReadOnly logger As ILog
      Private ReadOnly rules As New List(Of Func(Of Exception, Exception))

      Public Sub New(logger As ILog)
         Me.logger = logger
      End Sub

      ''' <summary>
      ''' Exceptions of type TException are reported, except those of one of exceptTypes (or
      ''' derived from one).
      ''' </summary>
      Public Function ReportErrorForExceptionExcept(Of TException As Exception)(exceptTypes As IEnumerable(Of Type), exceptionWrapper As Func(Of Exception, Exception)) As ReportErrorExceptionHandler
         Dim excluded = If(exceptTypes, Enumerable.Empty(Of Type)()).ToList()
         rules.Add(Function(ex)
                      If Not TypeOf ex Is TException OrElse excluded.Any(Function(t) t.IsInstanceOfType(ex)) Then Return Nothing
                      Return If(exceptionWrapper Is Nothing, ex, exceptionWrapper(ex))
                   End Function)
         Return Me
      End Function

      Public Sub HandleException(ex As Exception) Implements IExceptionHandler.HandleException
         For Each rule In rules
            Dim toReport = rule(ex)
            If toReport IsNot Nothing Then
               logger.Error(toReport.Message, toReport)
               Return
            End If
         Next
      End Sub
   End Class
End Namespace
