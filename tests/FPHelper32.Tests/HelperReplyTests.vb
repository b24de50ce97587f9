' Starts FPHelper32.exe from the test output folder as a child process, one process per command,
' in a working folder created for each test instance and deleted on Dispose. The reply is the last
' non-empty line of standard output. The tests check the reply keywords OK, ERROR with its number,
' USEAGE, CRITICAL with the path of an XML error report, and the bare UndocumentedResult. For
' scans they also check that the image named by FP_SCANNER_IMAGE arrives as a copy in the tmp
' folder under the working directory.
Imports System.Xml.Linq

''' <summary>
''' FPHelper32 started as FormPrinter starts it (App/Common/Bridge32/Bridge32Service.vb): one
''' argument "Group.Command", the working directory of the caller, and the reply taken from the
''' last non-empty line of standard output. Scans go through the scanner stand-ins (stubs/NTwain,
''' stubs/WIA), which copy the image named by FP_SCANNER_IMAGE.
''' </summary>
Public Class HelperReplyTests
   Implements IDisposable

   ''' <summary>
   ''' A new Guid for each instance keeps parallel or repeated runs apart.
   ''' </summary>
   Private ReadOnly workDir As String = Path.Combine(Path.GetTempPath(), "FPHelper32.Tests." & Guid.NewGuid().ToString("N"))

   Public Sub New()
      Directory.CreateDirectory(workDir)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      Directory.Delete(workDir, True)
   End Sub

   Private Function SendToHelper(args As String, Optional scannerImage As String = Nothing) As String
      Dim helper = New Process()
      helper.StartInfo.FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FPHelper32.exe")
      helper.StartInfo.Arguments = args
      helper.StartInfo.WorkingDirectory = workDir
      helper.StartInfo.RedirectStandardOutput = True
      helper.StartInfo.RedirectStandardError = True
      helper.StartInfo.UseShellExecute = False
      helper.StartInfo.CreateNoWindow = True
      ' Removes any inherited value first, so a call without an image sees no scanner; the WIA
      ' classes then list no device, and Create returns Nothing.
      helper.StartInfo.EnvironmentVariables.Remove("FP_SCANNER_IMAGE")
      If scannerImage IsNot Nothing Then helper.StartInfo.EnvironmentVariables("FP_SCANNER_IMAGE") = scannerImage
      helper.Start()
      ' Splitting on both CR and LF and dropping empty entries makes CRLF endings harmless;
      ' LastOrDefault gives Nothing when nothing was printed.
      Dim reply = helper.StandardOutput.ReadToEnd().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).LastOrDefault()
      ' The redirected error stream is read to its end before the call waits for the process to
      ' exit.
      helper.StandardError.ReadToEnd()
      helper.WaitForExit()
      Return reply
   End Function

   <Fact>
   Public Sub TestCommandsAnswerWithTheirReplyKeyword()
      Assert.Equal("OK 1 2 3", SendToHelper("Test.OK"))
      Assert.Equal("ERROR 1 ReasonMsg", SendToHelper("Test.ERROR"))
      ' This reply has no keyword and comes back as it is.
      Assert.Equal("UndocumentedResult", SendToHelper("Test.UndocumentedResult"))
   End Sub

   <Fact>
   Public Sub UnknownCommandAnswersUseage()
      Assert.StartsWith("USEAGE ", SendToHelper("Scan.Fax"))
      ' "NoDot" has no "Group.Command" form at all.
      Assert.StartsWith("USEAGE ", SendToHelper("NoDot"))
   End Sub

   <Fact>
   Public Sub CriticalLeavesReadableErrorReport()
      Dim reply = SendToHelper("Test.CRITICAL")
      Assert.StartsWith("CRITICAL ", reply)
      ' Substring(8) skips "CRITICAL", and Trim drops the space; what remains is the path of the
      ' XML report.
      Dim report = XElement.Load(reply.Substring(8).Trim())
      Assert.Equal("TestException", report.Element("ExceptionMessage").Value)
      Assert.Equal("System.ArithmeticException", report.Element("InnerException").Element("ExceptionType").Value)
   End Sub

   <Fact>
   Public Sub TwainScanGivesNewImageFileInCallersTmpFolder()
      Dim image = Path.Combine(workDir, "page.png")
      Using bmp As New Bitmap(40, 20)
         bmp.Save(image, Imaging.ImageFormat.Png)
      End Using
      Dim reply = SendToHelper("Scan.TWAIN", image)
      Assert.StartsWith("OK ", reply)
      ' After "OK" and the trim, the first "|"-separated part is the path of the scanned file.
      Dim scanned = reply.Substring(2).Trim().Split("|"c)(0)
      Assert.Equal(Path.Combine(workDir, "tmp"), Path.GetDirectoryName(scanned))
      ' Equal bytes show the scan is a straight copy of the image.
      Assert.Equal(File.ReadAllBytes(image), File.ReadAllBytes(scanned))
   End Sub

   <Fact>
   Public Sub TwainScanWithoutScannerAnswersNoScanner()
      Assert.StartsWith("ERROR 102", SendToHelper("Scan.TWAIN"))
   End Sub

   <Fact>
   Public Sub WiaXpScanGivesNewImageFileOrNoScanner()
      Dim image = Path.Combine(workDir, "page.png")
      Using bmp As New Bitmap(40, 20)
         bmp.Save(image, Imaging.ImageFormat.Png)
      End Using
      Dim reply = SendToHelper("Scan.WIA_XP", image)
      Assert.StartsWith("OK ", reply)
      Dim scanned = reply.Substring(2).Trim()
      Assert.Equal(Path.Combine(workDir, "tmp"), Path.GetDirectoryName(scanned))
      Assert.Equal(File.ReadAllBytes(image), File.ReadAllBytes(scanned))
      ' Called again without an image, the same command has no scanner.
      Assert.StartsWith("ERROR 102", SendToHelper("Scan.WIA_XP"))
   End Sub

   <Fact>
   Public Sub AddPaperSizeForUnknownPrinterAnswersPrinterNotFound()
      ' OpenPrinter fails for any name that is not among the installed printers, and the helper
      ' answers ERROR 201 for that.
      Assert.StartsWith("ERROR 201", SendToHelper("Printer.AddPaperSize NoSuchPrinter Custom 10 20"))
   End Sub
End Class
