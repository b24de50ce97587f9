' Runs as a command-line helper. The first argument is a group and a command joined by a dot, and
' the remaining arguments are that command's parameters. Main passes them to the Test, Scan or
' Printer handler. Each handler ends by calling an Exit routine, and every Exit routine ends in
' Shutdown, which writes a blank line and one result line to standard output and then stops the
' process. Expected failures are thrown as OperationException and become "ERROR id message";
' anything else becomes "CRITICAL path" to an XML report. Progress messages go to standard error,
' so they never mix with the result line.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Module Program
    ''' <summary>
    ''' Printed after "USEAGE" for every malformed or unmatched invocation.
    ''' </summary>
    Private Const Useage As String = "[Scan.TWAIN | Scan.WIA_XP | Printer.AddPaperSize printerName paperName SngWidth SngHeight | Printer.RemovePaperSize printerName paperName]"

    <STAThread>
    Public Sub Main(args As String())

        LogAction("Start FPHelper")
        Application.EnableVisualStyles()
        LogAction("Styles Enabled")
        ' Captured before any command runs, so it holds the directory the process was started in.
        Utils.OriginalCurrentDirectory = Directory.GetCurrentDirectory()
        LogAction("CurrentDirectory setted")
        ' ExitWithWrongArguments never returns, so the indexing below only runs when there is at
        ' least one argument.
        If (args.Length = 0) Then
            ExitWithWrongArguments()
        End If


        ' "Scan.TWAIN" gives ["Scan", "TWAIN"]; "Scan" alone or "Printer.AddPaperSize.x" gives a
        ' different part count and ends with the usage line.
        Dim splitted = args(0).Split("."c)
        If (splitted.Length <> 2) Then
            ExitWithWrongArguments()
        End If

        Try

            ' An unknown group matches no case and drops through to the usage exit after the Try.
            Select Case splitted(0)
                Case "Test"
                    HandleTestCommand(splitted(1), args.Skip(1))
                Case "Scan"
                    HandleScanCommand(splitted(1), args.Skip(1))
                Case "Printer"
                    HandlePrinterCommand(splitted(1), args.Skip(1))
            End Select
        Catch ex As OperationException
            ' An OperationException with Scan_Abort and no message produces "ERROR 103 " followed
            ' by the base Exception's default message.
            ExitWithError(ex.id, ex.Message)
        Catch ex As Exception
            ExitWithCritical(ex)
        End Try

        ' This is reached only when the command matched no case, because every matched path exits
        ' inside its handler.
        ExitWithWrongArguments()

    End Sub

#Region "Commands"
#Region "Printer"
    Private Sub HandlePrinterCommand(command As String, commandArgs As IEnumerable(Of String))
        Select Case command
            Case "AddPaperSize"

                ' Extra arguments beyond four are ignored; fewer than four gives the usage line.
                If (commandArgs.Count < 4) Then
                    ExitWithWrongArguments()
                End If

                Dim printerName As String = Nothing
                Dim paperName As String = Nothing
                Dim sngWidth As Single
                Dim sngHeight As Single
                Try
                    printerName = commandArgs(0)
                    paperName = commandArgs(1)
                    ' Single.Parse follows the current culture's number format. A value it rejects
                    ' leads to the usage line, not a critical report.
                    sngWidth = Single.Parse(commandArgs(2))
                    sngHeight = Single.Parse(commandArgs(3))
                Catch ex As Exception
                    ExitWithWrongArguments()
                End Try
                Try
                    ' InvalidOperationException and PrinterNotFoundException become error ids 202
                    ' and 201. Any other exception produces a critical XML report.
                    PrinterPaperSizes.AddCustomPaperSize(printerName, paperName, sngWidth, sngHeight)
                    ExitWithSuccess("")
                Catch ex As InvalidOperationException
                    ExitWithError(ErrorId.Printer_CouldNotAddPaperSize, ex.Message)
                Catch ex As PrinterNotFoundException
                    ExitWithError(ErrorId.Printer_PrinterNotFound, "Drucker konnte nicht gefunden werden")
                Catch ex As Exception
                    ExitWithCritical(ex)
                End Try
            Case "RemovePaperSize"
                If (commandArgs.Count < 2) Then
                    ExitWithWrongArguments()
                End If


                Dim printerName As String = Nothing
                Dim paperName As String = Nothing
                Try
                    printerName = commandArgs(0)
                    paperName = commandArgs(1)
                Catch ex As Exception
                    ExitWithWrongArguments()
                End Try
                Try
                    PrinterPaperSizes.RemoveCustomPaperSize(printerName, paperName)
                    ExitWithSuccess("")
                Catch ex As InvalidOperationException
                    ExitWithError(ErrorId.Printer_CouldNotRemovePaperSize, ex.Message)
                Catch ex As PrinterNotFoundException
                    ExitWithError(ErrorId.Printer_PrinterNotFound, "Drucker konnte nicht gefunden werden")
                Catch ex As Exception
                    ExitWithCritical(ex)
                End Try
        End Select
    End Sub


#End Region

    Private Sub HandleScanCommand(command As String, args As IEnumerable(Of String))

        Select Case command
            Case "TWAIN"
                LogAction("Start Twain")
                ' The check runs before any NTwain type is used, so a missing library gives error
                ' 108 instead of a load failure.
                If (File.Exists(AppDomain.CurrentDomain.BaseDirectory & "/NTwain.dll") = False) Then
                    Throw New OperationException(ErrorId.Scan_ComponentMissing, "NTwain.dll wurde nicht im FormPrinter-Verzeichnis gefunden")
                End If
                Dim imagePaths As IEnumerable(Of String)
                ' "UseDsm" can appear at any position among the remaining arguments.
                Dim useDsm = args.Contains("UseDsm")
                ' Standard output is swapped for a discarding writer while TWAIN runs, so nothing
                ' printed there can be taken for the result line. The Finally block restores it
                ' before any exit.
                Dim oldSTD = Console.Out
                Try
                    Using discardedOutput = New StringWriter()
                        Console.SetOut(discardedOutput)
                        Using ntwain = New NTwainScan(useDsm)
                            LogAction("Before execute TWAIN")
                            ' ToArray reads every path while the scan object is still open, before
                            ' the Using block disposes it.
                            imagePaths = ntwain.ExecuteScan().ToArray()
                            LogAction("TWAIN executed. Paths (Pipe-separated): " & If(imagePaths Is Nothing, "NOTHING", String.Join("|", imagePaths)))
                        End Using
                    End Using
                Catch ex As COMException
                    ' The COM error code becomes the message, for example "ERROR 106 " followed by
                    ' the code.
                    Throw New OperationException(ErrorId.Scan_ComError, CStr(ex.ErrorCode))
                Catch ex As DllNotFoundException
                    Throw New OperationException(ErrorId.Scan_ComponentMissing, "TWAIN-DLL konnte nicht geladen werden: " + ex.Message)
                Finally
                    Console.SetOut(oldSTD)
                End Try

                Dim localImagePaths = New List(Of String)()
                ' Each scanned file is moved to a fresh local temp name. If the move throws, the
                ' original path is reported unchanged.
                For Each filePath In imagePaths
                    Try
                        Dim newTmpFile = Utils.GetLocalTmpFileName()
                        File.Move(filePath, newTmpFile)
                        LogAction("Moved to LocalPath. Path: " + If(newTmpFile Is Nothing, "NOTHING", newTmpFile))
                        localImagePaths.Add(newTmpFile)
                    Catch ex As Exception
                        'Can't move, so it must be on same drive and has been no temp file
                        localImagePaths.Add(filePath)
                    End Try

                Next

                ' Two images give a line such as "OK first|second". With no images the line is "OK
                ' " followed by nothing.
                ExitWithSuccess(String.Join("|", localImagePaths))

            Case "WIA_XP"
                LogAction("Start WIA_XP")
                Dim imagePath As String
                Try
                    imagePath = WIA_XP.scanImageWIA_XP()
                Catch ex As DllNotFoundException
                    ' As for TWAIN, a library that cannot be loaded (here COM itself) is a missing
                    ' component, not a crash.
                    Throw New OperationException(ErrorId.Scan_ComponentMissing, "WIA konnte nicht geladen werden: " + ex.Message)
                End Try
                ' Nothing means no device or no image was chosen.
                If imagePath Is Nothing Then Throw New OperationException(ErrorId.Scan_Abort)
                ' "OK " followed by the single image path.
                ExitWithSuccess(imagePath)

        End Select
    End Sub

    Private Sub HandleTestCommand(command As String, args As IEnumerable(Of String))
        Select Case command
            Case "OK"
                ' The Test commands produce one fixed line of each result kind. UndocumentedResult
                ' writes a line with none of the OK, ERROR, CRITICAL or USEAGE prefixes.
                ExitWithSuccess("1 2 3")
            Case "ERROR"
                ExitWithError(ErrorId.Test_Test, "ReasonMsg")
            Case "CRITICAL"
                Try
                    ThrowArithmeticException()
                Catch ex As Exception
                    ExitWithCritical(New InvalidOperationException("TestException", ex))
                End Try
            Case "UndocumentedResult"
                Shutdown("UndocumentedResult")
        End Select
    End Sub

    Private Sub ThrowArithmeticException()
        Throw New ArithmeticException
    End Sub
#End Region

#Region "Exit handling"
    Public Sub LogAction(msg As String)
        ' Goes to standard error with a minutes:seconds stamp, so standard output carries only the
        ' result line.
        Call Console.Error.WriteLine($"{DateTime.Now.ToString("mm:ss")}: {msg}")
    End Sub

    Private Sub ExitWithWrongArguments()
        Shutdown($"USEAGE {Useage}")
    End Sub
    Private Sub ExitWithError(id As ErrorId, message As String)
        Shutdown($"ERROR {CInt(id)} {message}")
    End Sub
    Private Sub ExitWithCritical(ex As Exception)
        ' Any existing file at the temp name is deleted first, then the report is saved there, and
        ' its path is returned after "CRITICAL".
        Dim tmpFile = Utils.GetLocalTmpFileName()
        Dim XmlErr = New XElement("FPHelper32_ErrorReport")
        WriteExInErrorXml(XmlErr, ex)
        ' Environment.StackTrace is the stack at the moment the report is written, which differs
        ' from the exception's own trace.
        XmlErr.Add(New XElement("StackTrace", Environment.StackTrace))
        File.Delete(tmpFile)
        XmlErr.Save(tmpFile)
        Shutdown($"CRITICAL {tmpFile}")
    End Sub

    ''' <summary>
    ''' Each inner exception is written into a nested InnerException element by recursion, so the
    ''' XML depth follows the exception chain.
    ''' </summary>
    Private Sub WriteExInErrorXml(errorXml As XElement, ex As Exception)
        Dim msg = ex.Message
        If (TypeOf ex Is ExternalException) Then
            ' ExternalException covers COMException, so the HRESULT is kept in the report.
            msg &= " [HRESULT " & CType(ex, ExternalException).HResult & "]"
        End If
        errorXml.Add(New XElement("ExceptionMessage", msg))
        errorXml.Add(New XElement("ExceptionType", ex.GetType().ToString))
        errorXml.Add(New XElement("ExceptionStackTrace", ex.StackTrace))
        Dim innerEx = ex.InnerException
        If (innerEx IsNot Nothing) Then
            Dim innerExNode = New XElement("InnerException")
            errorXml.Add(innerExNode)
            WriteExInErrorXml(innerExNode, innerEx)
        End If
    End Sub


    Private Sub ExitWithSuccess(args As String)
        Shutdown($"OK {args}")
    End Sub

    ''' <summary>
    ''' End stops the process at once, so no caller ever continues after an Exit routine.
    ''' </summary>
    Private Sub Shutdown(result As String)
        Call Console.WriteLine()
        Call Console.WriteLine(result)
        End
    End Sub

#End Region

    ''' <summary>
    ''' The numeric value appears in the ERROR line. Test values are in the 1 range, scan values
    ''' from 101, and printer values from 201.
    ''' </summary>
    Enum ErrorId
        Test_Test = 1
        Scan_Useage = 101
        Scan_NoScannerFound = 102
        Scan_Abort = 103
        Scan_InternalOperationError = 104
        Scan_InternalOperationError_NoGui = 105
        Scan_ComError = 106
        Scan_ExternalHandledFixableError = 107
        Scan_ComponentMissing = 108
        Scan_ExternalHandledError = 109
        Scan_ExternalError = 110
        Scan_ExternalFixableError = 111
        Scan_ImageSaveError = 112

        Printer_PrinterNotFound = 201
        Printer_CouldNotAddPaperSize = 202
        Printer_CouldNotRemovePaperSize = 203
    End Enum

End Module

''' <summary>
''' Carries an ErrorId that Main writes as "ERROR id message". The constructor without a message
''' leaves the base Exception's default message.
''' </summary>
<Serializable>
Friend Class OperationException : Inherits Exception
    <DebuggerStepThrough>
    Public Sub New(id As ErrorId)
        Me.id = id
    End Sub
    <DebuggerStepThrough>
    Public Sub New(id As ErrorId, message As String)
        MyBase.New(message)
        Me.id = id
    End Sub
    <DebuggerStepThrough>
    Public Sub New(id As ErrorId, message As String, innerException As Exception)
        MyBase.New(message, innerException)
        Me.id = id
    End Sub
    Public ReadOnly Property id As ErrorId
End Class
