' Devices a calibration can belong to; Unknown is 0, the default value.
Imports FormPrinter.App.Common.Utils
Imports Newtonsoft.Json

Namespace App.Core.Calibration
  Public Enum CalibrationDevice
    Unknown
    Printer
    ScannerRight
    ScannerLeft
    ScannerCenter
  End Enum

End Namespace
