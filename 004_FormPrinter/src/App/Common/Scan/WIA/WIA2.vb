' Scans in-process with the WIA automation library. It shows the standard WIA acquire dialog for a
' scanner, saves the image as PNG data under a temporary file name and returns that path.
' ScanImage first checks that the interop library sits in the application directory. It then
' converts each kind of failure into a ScanException with its own category, severity and German
' message, and delegates COM errors to WiaErrorHandler. Success, cancellation and save failures
' are decided only after the dialog returns.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports WIA
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Common.Scan.WIA



Namespace App.Common.Scan.WIA
Friend Class WIA2
    Implements IScanInterface

    Public Shared Function GetInstance() As WIA2
        Static instance As New WIA2
        Return instance
    End Function


    ''' <summary>
    ''' Private constructor.
    ''' </summary>
    ''' <remarks>Only this class can create instances of itself.</remarks>
    Private Sub New()
    End Sub

    Public ReadOnly Property InterfaceCode As Integer _
    Implements IScanInterface.InterfaceCode
        Get
            Return Settings.ScanInterface.WIA_Vista
        End Get
    End Property

    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Public Function ScanImage() As String _
    Implements IScanInterface.ScanImage
        ' The interop assembly is looked up beside the application before the dialog is created;
        ' if it is absent, a non-fatal missing-component error is raised and no dialog appears.
        If Not IO.File.Exists(Global.FormPrinter.My.Application.Info.DirectoryPath & "/Interop.WIA.dll") Then
            Throw New ScanException(
                InterfaceCode,
                ScanExceptionCategory.FormPrinterComponentMissing,
                isFatal:=False,
                wasHandledByOtherComponent:=True,
                messageToUser:="WIA.dll wurde nicht im FormPrinter-Verzeichnis gefunden")
        End If

        ' Stays Nothing when the dialog gives back no image, which the code below treats as a user
        ' abort.
        Dim imgFile As ImageFile = Nothing

        Try

            Dim scanDialog = New Global.WIA.CommonDialog()
            ' Asks for a scanner device with maximum-quality bias and no specific intent, and
            ' requests the image in the format given by FormatID.wiaFormatPNG.
            imgFile = scanDialog.ShowAcquireImage(Global.WIA.WiaDeviceType.ScannerDeviceType,
                                    WiaImageIntent.UnspecifiedIntent,
                                    WiaImageBias.MaximizeQuality,
                                    FormatID.wiaFormatPNG)

        Catch ex As COMException
            ' HandleComError always throws, so a COM error never lets control continue past this
            ' Catch.
            Dim handler = New WiaErrorHandler(InterfaceCode)
            handler.HandleComError(ex)
        Catch ex As ArgumentException
            ' Apart from the final catch-all, each specific exception type maps to a non-fatal
            ' ScanException: ArgumentException as Unknown, file-load, memory and access errors as
            ' FixableError, and NotImplemented, DivideByZero and InvalidCast from the driver as
            ' OtherError.
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.Unknown,
                                    isFatal:=False,
                                    wasHandledByOtherComponent:=False,
                                    messageToUser:="Unbekannter Fehler beim WIA Scan",
                                    innerException:=ex)

        Catch ex As IO.FileLoadException
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.FixableError,
                                    isFatal:=False,
                                    wasHandledByOtherComponent:=True,
                                    messageToUser:="Beim Scannen ist der folgende Fehler aufgetreten: " & ex.Message,
                                    innerException:=ex)
        Catch ex As OutOfMemoryException
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.FixableError,
                                    isFatal:=False,
                                    wasHandledByOtherComponent:=True,
                                    messageToUser:="Zu wenig Arbeitsspeicher, um den Scanvorgang auszuführen." & ControlChars.NewLine &
                       "Schließen Sie nicht benötigte Programme oder starten Sie den PC neu und versuchen Sie es anschließend erneut.",
                                    innerException:=ex)
        Catch ex As NotImplementedException
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.OtherError,
                                    isFatal:=False,
                                    wasHandledByOtherComponent:=True,
                                    messageToUser:="Das Scannen wird vom WIA Treiber nicht unterstützt (NotImplementedException).",
                                    innerException:=ex)
        Catch ex As DivideByZeroException
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.OtherError,
                                    isFatal:=False,
                                    wasHandledByOtherComponent:=True,
                                    messageToUser:="Der WIA Scantreiber arbeitet fehlerhaft (Division by Zero).",
                                    innerException:=ex)
        Catch ex As InvalidCastException
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.OtherError,
                                    isFatal:=False,
                                    wasHandledByOtherComponent:=True,
                                    messageToUser:="Der WIA Scantreiber arbeitet fehlerhaft (Invalid Cast).",
                                    innerException:=ex)

        Catch ex As UnauthorizedAccessException
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.FixableError,
                                    isFatal:=False,
                                    wasHandledByOtherComponent:=True,
                                    messageToUser:=String.Format("Der Zugriff auf den WIA Scantreiber wurde verweigert.{0}" &
                       "Stellen Sie sicher, dass Ihr Schutzsoftware (z.B. AntiVieren-Programm) den Zugriff nicht blockiert.{0}" &
                       "Installieren Sie den Scanner ansonnsten ggf. neu.", ControlChars.NewLine),
                                    innerException:=ex)
        Catch ex As Exception
            ' Only this catch-all reports to ErrorReport before wrapping, passing the stack trace
            ' taken at this point along with the exception, and it is the only fatal branch of
            ' this Try.
            ErrorReport.ReportError(ErrorReport.ErrorIDs.ScanError, ex, Environment.StackTrace)
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.Unknown,
                                    isFatal:=True,
                                    wasHandledByOtherComponent:=True,
                                    messageToUser:="Unbekannter Fehler beim WIA Scan",
                                    innerException:=ex)
        End Try

        If imgFile IsNot Nothing Then

            Try
                ' GetTempFileName creates an empty file; it is deleted at once so that only the
                ' name is reused and SaveFile creates the file itself, which keeps the .tmp
                ' extension although the data is PNG.
                Dim tempfile As String = Path.GetTempFileName()
                File.Delete(tempfile)
                imgFile.SaveFile(tempfile)
                ' A missing or empty file after saving counts as a failure even though an image
                ' was acquired.
                If File.Exists(tempfile) AndAlso New FileInfo(tempfile).Length > 0 Then

                    Return tempfile
                Else
                    ' This exception is thrown inside the Try, so the Catch below catches it and
                    ' wraps it again in a fatal ScanException with the same message and this one
                    ' as inner exception.
                    Throw New ScanException(InterfaceCode,
                              ScanExceptionCategory.Unknown,
                              isFatal:=True,
                              wasHandledByOtherComponent:=True,
                              messageToUser:="Das Bild wurde erfasst, konnte aber nicht abgespeichert werden. " &
                                             "Ein Neustart des Computers behebt den Fehler möglicherweise.")

                End If

            Catch ex As Exception
                ' Only an UnauthorizedAccessException while saving is non-fatal; every other save
                ' error, including the one rethrown from above, is fatal.
                Throw New ScanException(InterfaceCode,
                                        ScanExceptionCategory.Unknown,
                                        isFatal:=Not TypeOf ex Is UnauthorizedAccessException,
                                       wasHandledByOtherComponent:=True,
                                       messageToUser:="Das Bild wurde erfasst, konnte aber nicht abgespeichert werden. " &
                                                      "Ein Neustart des Computers behebt den Fehler möglicherweise.",
                                       innerException:=ex)
            End Try
        Else
            ' Cancellation raises an Abort ScanException without a user message, matching how
            ' ScanUtils treats the helper's abort code.
            Throw New ScanException(InterfaceCode,
                                    ScanExceptionCategory.Abort)
        End If

    End Function

    ''' <summary>
    ''' WIA format identifiers as GUID strings; ScanImage uses only the PNG one.
    ''' </summary>
    Private Class FormatID

        Public Const wiaFormatBMP As String = "{B96B3CAB-0728-11D3-9D7B-0000F81EF32E}"

        Public Const wiaFormatPNG As String = "{B96B3CAF-0728-11D3-9D7B-0000F81EF32E}"

        Public Const wiaFormatGIF As String = "{B96B3CB0-0728-11D3-9D7B-0000F81EF32E}"

        Public Const wiaFormatJPEG As String = "{B96B3CAE-0728-11D3-9D7B-0000F81EF32E}"

        Public Const wiaFormatTIFF As String = "{B96B3CB1-0728-11D3-9D7B-0000F81EF32E}"

    End Class

    Public Overrides Function ToString() As String
        Return "WIA2"
    End Function
End Class
End Namespace
