Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  ''' <summary>
  ''' Anwenden und Erzeugen der Geräte-Korrekturen: Druckerkalibrierung aus den gemessenen
  ''' Markerpositionen und die Aufbereitung eingescannter Formularschablonen.
  ''' </summary>
  Public Class Calibration

    ''' <summary>
    ''' Berechnet die Druckerkorrektur aus den erwarteten und den auf dem Kalibrierungsblatt
    ''' gemessenen Markerpositionen und speichert sie unter dem Druckernamen in den Einstellungen.
    ''' Das Blatt wurde mit der bisher gespeicherten Korrektur gedruckt, daher wird die neue
    ''' Korrektur mit der bisherigen verknüpft.
    ''' </summary>
    Public Shared Sub CalibratePrinter(printerName As String, expectedMarkerPos As MarkerGroup, measuredMarkerPos As MarkerGroup)
      Dim oldCorrection As CalibrationCorrection = Context.Config.Calibration(printerName, CalibrationDevice.Printer)
      Context.Config.Calibration(printerName, CalibrationDevice.Printer) = CalculatePrinterCorrection(printerName, oldCorrection, expectedMarkerPos, measuredMarkerPos)
    End Sub

    ''' <summary>
    ''' Neue Druckerkorrektur: zuerst die Abbildung gemessen → erwartet, danach die Korrektur, mit
    ''' der das Kalibrierungsblatt gedruckt wurde.
    ''' </summary>
    Public Shared Function CalculatePrinterCorrection(printerName As String, usedCorrection As CalibrationCorrection, expectedMarkerPos As MarkerGroup, measuredMarkerPos As MarkerGroup) As CalibrationCorrection
      Using m As Matrix = usedCorrection.GetMatrix(Nothing, False, USizeF.Empty)
        Using measuredToExpected As Matrix = CreateAffineMatrix(measuredMarkerPos, expectedMarkerPos)
          m.Multiply(measuredToExpected, MatrixOrder.Prepend)
        End Using
        Return New CalibrationCorrection(printerName, CalibrationDevice.Printer, m)
      End Using
    End Function

    ''' <summary>
    ''' Affine Abbildung, welche die drei Ecken von source genau auf die von target legt.
    ''' </summary>
    Public Shared Function CreateAffineMatrix(source As MarkerGroup, target As MarkerGroup) As Matrix
      Dim unitRect = New RectangleF(0, 0, 1, 1)
      Using unitToSource = New Matrix(unitRect, New PointF() {source.TopLeft, source.TopRight, source.BottomLeft})
        Dim result = New Matrix(unitRect, New PointF() {target.TopLeft, target.TopRight, target.BottomLeft})
        unitToSource.Invert()
        result.Multiply(unitToSource, MatrixOrder.Prepend)
        Return result
      End Using
    End Function

    ''' <summary>
    ''' Schneidet aus dem Scan das Papier im Format aus (wo es nach Scanner-Anlage liegt) und wendet
    ''' die Scannerkorrektur an. Das Ergebnis hat die Auflösung des Scans; die Ausrichtung des
    ''' Scans (hoch/quer) bleibt, gedreht wird später im Assistenten.
    ''' </summary>
    Public Shared Function CuttedAndCorrectedScannedImage(scannedImage As AutoDisposableImage, format As USize, device As ScannerDevice, correction As CalibrationCorrection) As Image
      Dim source As Image = scannedImage.Image
      Try
        Dim imageSize As USizeF = source.USize()
        Dim paperSize As USizeF = If(imageSize.IsHorizontal, CType(format.HorizontalLandscape, USizeF), CType(format.VerticalLandscape, USizeF))
        Dim paperOrigin As UPointF = ScannerDevice.GetPaperOrigin(device.Device, imageSize, paperSize)

        Dim res = source.Resolution()
        Dim pixelWidth = Math.Max(1, CInt(Math.Round(paperSize.Width * res.DpiX / 100)))
        Dim pixelHeight = Math.Max(1, CInt(Math.Round(paperSize.Height * res.DpiY / 100)))
        Dim result = New Bitmap(pixelWidth, pixelHeight, Imaging.PixelFormat.Format24bppRgb)
        result.SetResolution(res.DpiX, res.DpiY)
        Using g = Graphics.FromImage(result)
          g.Clear(Color.White)
          g.InterpolationMode = InterpolationMode.HighQualityBicubic
          ' In 1/100 Zoll zeichnen, Papierursprung = Bildursprung des Ergebnisses
          g.ScaleTransform(res.DpiX / 100.0F, res.DpiY / 100.0F)
          If correction IsNot Nothing AndAlso Not correction.IsDummy Then
            Using m = correction.GetMatrix(Nothing, False, paperSize)
              g.MultiplyTransform(m)
            End Using
          End If
          g.DrawImage(source, New RectangleF(-paperOrigin.X, -paperOrigin.Y, imageSize.Width, imageSize.Height))
        End Using
        Return result
      Finally
        If scannedImage.DisposeAfterUse Then source.Dispose()
      End Try
    End Function
  End Class
End Namespace
