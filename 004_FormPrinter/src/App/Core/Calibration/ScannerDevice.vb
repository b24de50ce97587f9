Imports FormPrinter.App.Common.Scan
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  ''' <summary>
  ''' Der eingestellte Scanner aus Sicht der Kalibrierung: wo das Blatt im Scanbereich anliegt
  ''' (links, mittig, rechts) und welcher Scannertyp eingestellt ist.
  ''' </summary>
  Public Class ScannerDevice
    Public ReadOnly Property Device As CalibrationDevice
    Public ReadOnly Property ScannerType As ScannerType

    Public Sub New(device As CalibrationDevice, scannerType As ScannerType)
      _Device = device
      _ScannerType = scannerType
    End Sub

    ''' <summary>
    ''' Liest den Scanner aus den Einstellungen (Context.Config.ScannerTyp).
    ''' </summary>
    Public Shared Function LoadConfigDevice() As ScannerDevice
      Return New ScannerDevice(Context.Config.GetScannerDeviceAsCalibrationDevice(), Context.Config.ScannerTyp)
    End Function

    ''' <summary>
    ''' Lage des Papierursprungs im gescannten Bild (1/100 Zoll). Oben liegt das Blatt immer an;
    ''' waagerecht je nach Anlage links, mittig oder rechts. Ein unbekannter Scanner zählt als links.
    ''' </summary>
    Public Shared Function GetPaperOrigin(device As CalibrationDevice, imageSize As USizeF, paperSize As USizeF) As UPointF
      Select Case device
        Case CalibrationDevice.ScannerCenter
          Return New UPointF((imageSize.Width - paperSize.Width) / 2, 0)
        Case CalibrationDevice.ScannerRight
          Return New UPointF(imageSize.Width - paperSize.Width, 0)
        Case Else
          Return UPointF.Empty
      End Select
    End Function
  End Class
End Namespace
