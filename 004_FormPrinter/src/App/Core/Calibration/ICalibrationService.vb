' Looks up a calibration matrix by printer name, paper source name and paper size, and stores a
' new matrix.
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  Public Interface ICalibrationService

    Function GetCalibrationForPrinter(printerName As String, paperSourceName As String, printerPaperSize As USize) As CalibrationMatrix

    Sub SetCalibration(value As CalibrationMatrix)

  End Interface
End Namespace
