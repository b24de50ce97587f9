' Stand-in for Interop.WIA.dll, the interop assembly of the Windows WIA 2.0 automation library
' (wiaaut.dll, COM), which does not exist here. Only the members FormPrinter's WIA2.vb calls. It
' stands for one scanner device without a device UI: ShowAcquireImage "scans" by taking the image
' file named by the environment variable FP_SCANNER_IMAGE (the same variable the NTwain stand-in of
' FPHelper32 reads); ImageFile.SaveFile writes it to a new file in the requested format (the caller
' deletes it). With the variable unset (or naming no file) it answers like WIA with no scanner
' attached: a COMException WIA_S_NO_DEVICE_AVAILABLE.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Public Enum WiaDeviceType
   UnspecifiedDeviceType = 0
   ScannerDeviceType = 1
   CameraDeviceType = 2
   VideoDeviceType = 3
End Enum

Public Enum WiaImageIntent
   UnspecifiedIntent = 0
   ColorIntent = 1
   GrayscaleIntent = 2
   TextIntent = 4
End Enum

Public Enum WiaImageBias
   MinimizeSize = 65536
   MaximizeQuality = 131072
End Enum

Public Class CommonDialog
   Private Const WIA_S_NO_DEVICE_AVAILABLE As Integer = &H80210015
   Private Const WIA_ERROR_INVALID_COMMAND As Integer = &H8021000B

   Public Function ShowAcquireImage(Optional deviceType As WiaDeviceType = WiaDeviceType.UnspecifiedDeviceType,
                                    Optional intent As WiaImageIntent = WiaImageIntent.UnspecifiedIntent,
                                    Optional bias As WiaImageBias = WiaImageBias.MaximizeQuality,
                                    Optional formatID As String = "{00000000-0000-0000-0000-000000000000}",
                                    Optional alwaysSelectDevice As Boolean = False,
                                    Optional useCommonUI As Boolean = True,
                                    Optional cancelError As Boolean = False) As ImageFile
      Dim imagePath = Environment.GetEnvironmentVariable("FP_SCANNER_IMAGE")
      If deviceType <> WiaDeviceType.ScannerDeviceType AndAlso deviceType <> WiaDeviceType.UnspecifiedDeviceType Then
         Throw New COMException("Der angeforderte Gerätetyp ist nicht vorhanden.", WIA_S_NO_DEVICE_AVAILABLE)
      End If
      If String.IsNullOrEmpty(imagePath) OrElse Not File.Exists(imagePath) Then
         Throw New COMException("Es ist kein WIA-Gerät verfügbar.", WIA_S_NO_DEVICE_AVAILABLE)
      End If
      Return New ImageFile(imagePath, formatID)
   End Function
End Class

Public Class ImageFile
   Private Const WIA_ERROR_FILE_EXISTS As Integer = &H80070050
   Private Const FormatPNG As String = "{B96B3CAF-0728-11D3-9D7B-0000F81EF32E}"
   Private Const FormatBMP As String = "{B96B3CAB-0728-11D3-9D7B-0000F81EF32E}"
   Private Const FormatGIF As String = "{B96B3CB0-0728-11D3-9D7B-0000F81EF32E}"
   Private Const FormatJPEG As String = "{B96B3CAE-0728-11D3-9D7B-0000F81EF32E}"
   Private Const FormatTIFF As String = "{B96B3CB1-0728-11D3-9D7B-0000F81EF32E}"

   Private ReadOnly sourcePath As String

   Friend Sub New(sourcePath As String, formatID As String)
      Me.sourcePath = sourcePath
      Me.FormatID = formatID
   End Sub

   Public ReadOnly Property FormatID As String

   ''' <summary>
   ''' Like WIA, it fails when the target file already exists.
   ''' </summary>
   Public Sub SaveFile(filename As String)
      If File.Exists(filename) Then Throw New COMException("Die Datei existiert bereits.", WIA_ERROR_FILE_EXISTS)
      Dim target As ImageFormat = Nothing
      Select Case If(FormatID, "").ToUpperInvariant()
         Case FormatPNG : target = ImageFormat.Png
         Case FormatBMP : target = ImageFormat.Bmp
         Case FormatGIF : target = ImageFormat.Gif
         Case FormatJPEG : target = ImageFormat.Jpeg
         Case FormatTIFF : target = ImageFormat.Tiff
      End Select
      Using img = Image.FromFile(sourcePath)
         If target Is Nothing OrElse img.RawFormat.Equals(target) Then
            File.Copy(sourcePath, filename)
         Else
            img.Save(filename, target)
         End If
      End Using
   End Sub
End Class
