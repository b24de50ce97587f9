Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  ''' <summary>
  ''' Maße des Kalibrierungsblattes in 1/100 Zoll: Abstand der Marker vom Papierrand und Größe der
  ''' Marker (großer schwarzer Kreis mit kleinem weißen Kreis in der Mitte).
  ''' </summary>
  Public Class ScanCalibrationProperties
    ''' <summary>
    ''' Abstand der Markermittelpunkte vom Papierrand (2 cm).
    ''' </summary>
    Public Property MarkerMargin As Single = Context.ConvertMmToInch100(20)
    Public Property BigElipseSize As USizeF = New USizeF(Context.ConvertMmToInch100(8), Context.ConvertMmToInch100(8))
    Public Property SmallElipseSize As USizeF = New USizeF(Context.ConvertMmToInch100(1.5F), Context.ConvertMmToInch100(1.5F))
    ''' <summary>
    ''' Halbe Kantenlänge des Suchbereichs um die erwartete Markerposition (2 cm).
    ''' </summary>
    Public Property SearchRadius As Single = Context.ConvertMmToInch100(20)
  End Class
End Namespace
