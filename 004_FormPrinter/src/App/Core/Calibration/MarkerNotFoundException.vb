Namespace App.Core.Calibration
  ''' <summary>
  ''' Auf dem gescannten Kalibrierungsblatt wurde an einer erwarteten Stelle kein (oder mehr als
  ''' ein) Marker gefunden.
  ''' </summary>
  Public Class MarkerNotFoundException
    Inherits Exception

    Public Sub New()
      MyBase.New("Auf dem eingescannten Kalibrierungsblatt konnten nicht alle Markierungen gefunden werden.")
    End Sub

    Public Sub New(message As String)
      MyBase.New(message)
    End Sub
  End Class
End Namespace
