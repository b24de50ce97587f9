' Runs the helper executable FPHelper32.exe from the program directory with the given arguments
' and turns its console reply into a Bridge32Result or a Bridge32Exception. The process runs on a
' worker thread while the calling thread keeps pumping window messages, and the results reach the
' caller through locals shared with that thread. The last non-empty output line must start with
' OK, ERROR, USEAGE or CRITICAL. CRITICAL names an XML file describing the helper's exception,
' which is parsed, reported through ErrorReport, deleted and thrown. Inside the Try, other
' exceptions are rethrown as Bridge32Exception.
Imports System
Imports System.IO
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Common.Utils
Imports System.Xml.Linq

Namespace App.Common.Bridge32

Public Class Bridge32Service

    ''' <summary>
    ''' Resolved once, when the type is initialized, from the application's directory.
    ''' </summary>
    Private Shared ReadOnly _Bridge32Path As String = Path.Combine(Global.FormPrinter.My.Application.Info.DirectoryPath, "FPHelper32.exe")

    Public Shared ReadOnly Property Bridge32FileName As String
        Get
            Return Path.GetFileName(Bridge32Path)
        End Get
    End Property

    Public Shared ReadOnly Property Bridge32Path As String
        Get
            Return _Bridge32Path
        End Get
    End Property

    ''' <summary>
    ''' A missing helper raises DllNotFoundException before the Try, so that exception is not
    ''' wrapped. The arguments are passed to the process command line as given.
    ''' </summary>
    Public Shared Function SendToHelper32(args As String) As Bridge32Result

        If Not File.Exists(Bridge32Path) Then
            Throw New System.DllNotFoundException(Bridge32FileName & " konnte nicht im Programmverzeichnis gefunden werden")
        End If

        Try

            Dim consoleOutput As String
            Dim errorStream As String

            ' These locals are written by the worker thread and read only after Join has returned,
            ' which orders the writes before the reads.
            Dim execException As Exception
            ' Stays False when Start throws, which separates a failed launch from failures while
            ' reading output.
            Dim startedProcess As Boolean
            Dim executorThread = New Threading.Thread(
                     Sub()
                         Try
                             Using helperProcess = New Process()
                             helperProcess.StartInfo.FileName = Bridge32Path
                             helperProcess.StartInfo.RedirectStandardOutput = True
                             helperProcess.StartInfo.RedirectStandardError = True
                             helperProcess.StartInfo.Arguments = args
                             helperProcess.StartInfo.CreateNoWindow = True
                             helperProcess.StartInfo.UseShellExecute = False
                             helperProcess.Start()
                             startedProcess = True
                             ' The last non-empty line of standard output is taken as the reply
                             ' (the helper writes an empty line before it). Standard error is
                             ' then read to its end, which waits until the helper closes that
                             ' stream.
                             consoleOutput = helperProcess.StandardOutput.ReadToEnd().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault()
                             errorStream = helperProcess.StandardError.ReadToEnd()
                             End Using
                         Catch ex As Exception
                             ' Captured so that a failure on the worker is not lost with the
                             ' thread; it becomes the inner exception of the NotStarted,
                             ' NoResponse or Crashed errors.
                             execException = ex
                         End Try
                     End Sub
                     )
            executorThread.Name = "Bridge32-Thread"

            ' If the launcher reports that the thread did not start, a bare Bridge32Exception of
            ' type Unknown is thrown.
            If Not ThreadLauncher.StartThread(executorThread) Then
                Throw New Bridge32Exception()
            End If

            ' Polls every 200 ms and runs Application.DoEvents between polls, so window messages,
            ' including re-entrant UI events, are handled while the helper runs.
            While Not executorThread.Join(200)
                Application.DoEvents()
            End While

            If Not startedProcess Then
                Throw New Bridge32Exception("Das Hilfsprogramm zum FormPrinter konnte nicht gestartet werden.", Bridge32ExceptionType.NotStarted, execException)
            End If

            ' Nothing means standard output had no non-empty line. An empty standard error then
            ' gives NoResponse, and any error text gives Crashed with that text in the message.
            If consoleOutput Is Nothing Then
                If String.IsNullOrEmpty(errorStream) Then
                    Throw New Bridge32Exception("Das Hilfsprogramm zum FormPrinter hat keinerlei Antwort zurückgegeben. FehlerStream ist auch leer.", Bridge32ExceptionType.NoResponse, execException)
                Else
                    Throw New Bridge32Exception("Das Hilfsprogramm zum FormPrinter hat keine Antwort zurückgegeben. FehlerStream: " & If(errorStream Is Nothing, "(leer)", errorStream), Bridge32ExceptionType.Crashed, execException)
                End If
            End If


            ' The prefix tests are case-sensitive and run in this order, and the keyword's length
            ' is cut off before trimming; for example, "OK 42" gives MsgContent "42" and "ERROR x"
            ' gives "x".
            If consoleOutput.StartsWith("OK") Then
                Return New Bridge32Result(consoleOutput.Substring(2).Trim, Bridge32ResultType.OK)
            ElseIf consoleOutput.StartsWith("ERROR") Then
                Return New Bridge32Result(consoleOutput.Substring(5).Trim, Bridge32ResultType.ERROR)
            ElseIf consoleOutput.StartsWith("USEAGE") Then
                ' A USEAGE reply is reported through ErrorReport before being thrown as a Useage
                ' exception.
                Dim wrongArg = consoleOutput.Substring(6).Trim
                Dim errorMsg = $"""{wrongArg} sind keine gültigen Argumente für {Bridge32FileName}. Erlaubt sind folgende Argumente: ""{args}"""
                Dim useageEx = New Bridge32Exception(errorMsg, Bridge32ExceptionType.Useage)
                ErrorReport.ReportError(ErrorReport.ErrorIDs.Bridge32Error, useageEx, Environment.StackTrace)
                Throw useageEx
            ElseIf consoleOutput.StartsWith("CRITICAL") Then
                ' The text after CRITICAL is used as the path of the error XML; if loading or
                ' parsing fails, the outer Catch turns that into an Unknown Bridge32Exception.
                Dim errorXmlFileFullname = consoleOutput.Substring(8).Trim
                Dim errorXml = XElement.Load(errorXmlFileFullname)
                Dim errorInfo = Bridge32ExceptionInfo.Parse(errorXml)
                Dim execWhileExecEx As Bridge32Exception = CType(Bridge32Exception.CreateCriticalExternalException($"Unbekannter Fehler innerhalb der {Bridge32FileName} aufgetreten: {errorInfo.Message}", errorInfo), Bridge32Exception)
                ' Any failure to delete the error file is ignored, so the helper's own error is
                ' still reported and thrown.
                Try
                    System.IO.File.Delete(errorXmlFileFullname)
                Catch ex As Exception
                End Try

                ' The parsed XML is attached to the report before the exception is thrown.
                ErrorReport.ReportError(ErrorReport.ErrorIDs.Bridge32Error, execWhileExecEx, Environment.StackTrace, {errorXml})
                Throw execWhileExecEx

            Else
                Dim unexpResponseEx = New Bridge32Exception($"Unerwarteter Rückgabewert ""{consoleOutput}"" von {Bridge32FileName} für den Aufruf mit den Argumenten {args}", Bridge32ExceptionType.UnexpectedResponse)
                Throw unexpResponseEx
            End If


        Catch ex As Exception
            ' Throw without an operand rethrows Bridge32Exceptions with their stack trace intact;
            ' any other exception becomes type Unknown carrying only its message, with no inner
            ' exception.
            If TypeOf (ex) Is Bridge32Exception Then Throw

            Throw New Bridge32Exception(ex.Message, Bridge32ExceptionType.Unknown)
        End Try
    End Function
 
End Class
End Namespace
