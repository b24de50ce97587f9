Imports System.IO
Imports log4net
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.GuiLogic
''' <summary>
''' Standard-Verhalten zur Behandlung von Exceptions beim Export
''' </summary>
Class ExportExceptionHandlers
    ''' <summary>
    ''' Logger named "Export", shared by every report handler created here.
    ''' </summary>
    Private Shared ReadOnly logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "Export")

    ''' <summary>
    ''' Gibt Standard-Verhalten zurück: Fehlermeldung anzeigen
    ''' </summary>
    Public Shared Function GetDefaultNotifyExceptionHandler() As ExceptionHandling.NotifyUserExceptionHandler
        Dim exceptionHandler As New ExceptionHandling.NotifyUserExceptionHandler(AddressOf Context.Interactions.InformUser)
        ' vbNewLine is inserted twice, which leaves a blank line between the heading and the
        ' exception message.
        exceptionHandler.NotifyUserIfNotAborted(Function(ex) String.Format("Beim Exportvorgang ist ein Fehler aufgetreten:{0}{0}{1}",vbNewLine, ex.Message))
        Return exceptionHandler
    End Function

    ''' <summary>
    ''' Gibt Standard-Verhalten zurück: Melden per ReportError
    ''' </summary>
    Public Shared Function GetDefaultReportExceptionHandler() As ExceptionHandling.ReportErrorExceptionHandler
        ' AbortException, UnauthorizedAccessException and IOException are excluded from reporting.
        ' All other exceptions are reported through the "Export" logger.
        Dim exceptionHandler As New ExceptionHandling.ReportErrorExceptionHandler(logger)

        '' Keine Entwicklerrelevanten Exceptions
        exceptionHandler.ReportErrorForExceptionExcept(Of Exception)({GetType(Utils.AbortException), GetType(UnauthorizedAccessException), GetType(IOException)}, Nothing)

        Return exceptionHandler
    End Function

End Class

End Namespace
