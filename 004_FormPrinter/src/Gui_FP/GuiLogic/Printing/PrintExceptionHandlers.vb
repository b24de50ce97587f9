' Builds the two exception handlers used around printing: one tells the user about errors through
' Context.Interactions.InformUser, the other logs unexpected errors to the "Printing" logger.
' Exception types that get a user message by type are left out of logging.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.ExceptionHandling
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration

Namespace Gui_FP.GuiLogic.Printing
    Friend Class PrintExceptionHandlers

        ''' <summary>
        ''' Uses the same assembly and "Printing" name as SystemPrintDialogGui, so both write to one
        ''' logger.
        ''' </summary>
        Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "Printing")

        Public Shared Function GetDefaultNotifyExceptionHandler() As NotifyUserExceptionHandler
            Dim h As New NotifyUserExceptionHandler(AddressOf Context.Interactions.InformUser)
            ' Common prefix for every user message: a fixed German heading, a blank line, then the
            ' exception's own message.
            Dim messageHelper = Function(ex As Exception) String.Format("Beim Druckvorgang ist ein Fehler aufgetreten:{0}{0}{1}", vbCrLf, ex.Message)
            ' Win32Exceptions get an extra hint after the base message; other exceptions are
            ' passed to NotifyUserIfNotAborted with only the base message.
            h.NotifyUserWhenExceptionThrown(Of Win32Exception)(Function(ex)
                                                                   ' Dieser Fehlercode erscheint beim Drucken auf einem Terminal-Server - die Lösung zeigt ein Knowledge-Base Artikel
                                                                   ' auf der FormPrinter-Webseite
                                                                   If ex.NativeErrorCode = &H6BA Then
                                                                       ' For this single code the hint points to
                                                                       ' Weblinks.UrlRpcServerNotAvalable instead of the
                                                                       ' generic restart advice below.
                                                                       Return String.Format("{1}{0}{0}Gehen Sie auf {2}, um das Problem zu beheben.", vbCrLf, messageHelper(ex), Weblinks.UrlRpcServerNotAvalable)
                                                                   Else
                                                                       Return String.Format("{1}{0}{0}Evtl. hilft es, den Drucker auszuschalten und den Computer neu zu starten. Wenden Sie sich ansonnsten an den Support.", vbCrLf, messageHelper(ex))
                                                                   End If
                                                               End Function).
              NotifyUserIfNotAborted(messageHelper)
            Return h
        End Function

        Public Shared Function GetDefaultReportExceptionHandler() As ReportErrorExceptionHandler
            Dim h As New ReportErrorExceptionHandler(logger)
            ' Logs every exception except aborts, Win32Exceptions and InvalidPrinterExceptions;
            ' Win32Exceptions are already explained to the user by the notify handler above.
            h.ReportErrorForExceptionExcept(Of Exception)({GetType(AbortException), GetType(Win32Exception), GetType(InvalidPrinterException)}, Nothing)
            Return h
        End Function

    End Class
End Namespace
