Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  ''' <summary>
  ''' Markerpositionen auf einem gescannten Bild, einmal bezogen auf den Bildursprung
  ''' (FrameOrginMarkerPos) und einmal auf den Papierursprung (PaperOrginMarkerPos). Wo das Papier
  ''' im Bild liegt, ergibt sich aus Bildgröße, Papierformat und Scanner-Anlage.
  ''' </summary>
  Public Class MarkerFrame
    Public Property ImageSize As USizeF
    Public Property PaperSize As USizeF
    Public Property Device As CalibrationDevice
    ''' <summary>
    ''' Korrektur, die auf die Papierkoordinaten angewendet wird (Nothing: keine).
    ''' </summary>
    Public Property Correction As CalibrationCorrection
    Public Property FrameOrginMarkerPos As MarkerGroup

    ''' <summary>
    ''' Ursprung des Papiers im Bild.
    ''' </summary>
    Public ReadOnly Property PaperOrigin As UPointF
      Get
        Return ScannerDevice.GetPaperOrigin(Device, ImageSize, PaperSize)
      End Get
    End Property

    ''' <summary>
    ''' Markerpositionen bezogen auf den Papierursprung, mit angewendeter Korrektur.
    ''' </summary>
    Public ReadOnly Property PaperOrginMarkerPos As MarkerGroup
      Get
        Dim paperPos = FrameOrginMarkerPos.Translated(-PaperOrigin)
        If Correction Is Nothing Then Return paperPos
        Using m = Correction.GetMatrix(Nothing, False, PaperSize)
          Dim pts = New PointF() {paperPos.TopLeft, paperPos.TopRight, paperPos.BottomLeft}
          m.TransformPoints(pts)
          Return New MarkerGroup With {
            .TopLeft = New UPointF(pts(0).X, pts(0).Y),
            .TopRight = New UPointF(pts(1).X, pts(1).Y),
            .BottomLeft = New UPointF(pts(2).X, pts(2).Y)
          }
        End Using
      End Get
    End Property

    ''' <summary>
    ''' Erwartete Marker auf einem Scan: die auf dem Papier gemessenen Positionen, in das Bild
    ''' verschoben, wo das Papier nach Scanner-Anlage liegt.
    ''' </summary>
    Public Shared Function CreateForScanner(imageSize As USizeF, paperFormat As USizeF, device As CalibrationDevice, paperMarkerPos As MarkerGroup) As MarkerFrame
      Dim result = New MarkerFrame With {
        .ImageSize = imageSize,
        .PaperSize = paperFormat,
        .Device = device
      }
      result.FrameOrginMarkerPos = paperMarkerPos.Translated(result.PaperOrigin)
      Return result
    End Function

    Public Shared Function CreateCopy(source As MarkerFrame) As MarkerFrame
      Return New MarkerFrame With {
        .ImageSize = source.ImageSize,
        .PaperSize = source.PaperSize,
        .Device = source.Device,
        .Correction = source.Correction,
        .FrameOrginMarkerPos = source.FrameOrginMarkerPos
      }
    End Function

    ''' <summary>
    ''' Kopie, deren Papierkoordinaten mit der übergebenen Korrektur berechnet werden.
    ''' </summary>
    Public Function WithCalibrationCorrection(correction As CalibrationCorrection) As MarkerFrame
      Dim result = CreateCopy(Me)
      result.Correction = correction
      Return result
    End Function
  End Class
End Namespace
