Imports log4net

Namespace App.Common.ExceptionHandling
''' <summary>
''' Reports an exception as an error through the logger (the error report appender of log4net sends
''' it on). Only exceptions that a rule accepts are reported.
''' </summary>
Public Class ReportErrorExceptionHandler
    Implements IExceptionHandler

    Private ReadOnly _logger As ILog
    Private ReadOnly _rules As New List(Of Func(Of Exception, Exception))

    Public Sub New(logger As ILog)
        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))
        _logger = logger
    End Sub

    ''' <summary>
    ''' Reports every exception of type T except those of one of the given types (or derived from
    ''' them). exceptionWrapper, when given, turns the exception into the one that is reported.
    ''' </summary>
    Public Function ReportErrorForExceptionExcept(Of T As Exception)(exceptTypes As IEnumerable(Of Type), exceptionWrapper As Func(Of Exception, Exception)) As ReportErrorExceptionHandler
        Dim excluded = If(exceptTypes, Enumerable.Empty(Of Type)).ToArray()
        ' A rule answers Nothing when it does not fit.
        _rules.Add(Function(ex)
                       If Not TypeOf ex Is T Then Return Nothing
                       If excluded.Any(Function(type) type.IsInstanceOfType(ex)) Then Return Nothing
                       Return If(exceptionWrapper Is Nothing, ex, exceptionWrapper(ex))
                   End Function)
        Return Me
    End Function

    Public Sub HandleException(ex As Exception) Implements IExceptionHandler.HandleException
        For Each rule In _rules
            Dim toReport = rule(ex)
            If toReport IsNot Nothing Then
                _logger.Error(toReport.Message, toReport)
                Return
            End If
        Next
    End Sub
End Class
End Namespace
