Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  ''' <summary>
  ''' Ergebnis einer Markersuche: die Mittelpunkte aller gefundenen schwarzen Marker, in 1/100 Zoll
  ''' bezogen auf den Ursprung des durchsuchten Bildes.
  ''' </summary>
  Public Class MarkerFinderResult
    Public ReadOnly Property BlackMarkers As New List(Of UPointF)

    Public Sub New()
    End Sub

    Public Sub New(blackMarkers As IEnumerable(Of UPointF))
      Me.BlackMarkers.AddRange(blackMarkers)
    End Sub
  End Class
End Namespace
