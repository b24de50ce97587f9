Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  ''' <summary>
  ''' Korrektur eines Gerätes (Drucker oder Scanner), wie sie in den Einstellungen unter
  ''' &lt;Kalibrierung&gt; gespeichert wird. Baut auf <see cref="LegacyCalibrationCorrection"/> auf
  ''' (gleiche Daten und XML-Struktur); Name steht für DeviceName.
  ''' </summary>
  <Serializable()>
  Public Class CalibrationCorrection
    Inherits LegacyCalibrationCorrection

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal name As String, ByVal deviceType As CalibrationDevice)
      MyBase.New(name, deviceType)
    End Sub

    Public Sub New(ByVal name As String, ByVal deviceType As CalibrationDevice, ByVal matrix As Matrix)
      MyBase.New(name, deviceType, matrix)
    End Sub

    Public Sub New(ByVal name As String, ByVal deviceType As CalibrationDevice, ByVal diffStartPunkt As UPointF, ByVal diffSizeFaktor As PointF, ByVal shearFactor As PointF, Optional ByVal isDefault As Boolean = False)
      MyBase.New(name, deviceType, diffStartPunkt, diffSizeFaktor, shearFactor, isDefault)
    End Sub

    ''' <summary>
    ''' Gerätename, unter dem die Korrektur gespeichert ist (z.B. Druckername oder "DefaultScanner").
    ''' </summary>
    Public Property Name As String
      Get
        Return Me.DeviceName
      End Get
      Set(value As String)
        Me.DeviceName = value
      End Set
    End Property

    ''' <summary>
    ''' Schreibt die Korrektur in die übergebene Matrix (z.B. die aktuelle Transformation des
    ''' Zeichenziels) und gibt sie zurück.
    ''' </summary>
    Public Overloads Function GetMatrix(ByVal m As Matrix, landscape As Boolean, verticalPaperSize As USizeF) As Matrix
      Return Me.WriteToMatrix(m, landscape, verticalPaperSize)
    End Function

    Public Shared Shadows Function IdentityDummy(deviceType As CalibrationDevice) As CalibrationCorrection
      Return New CalibrationCorrection("", deviceType) With {
        .IsDummy = True
      }
    End Function

    Public Shared Shadows Function LoadFromXml(ByVal source As XElement) As CalibrationCorrection
      Dim legacy = LegacyCalibrationCorrection.LoadFromXml(source)
      Dim result = New CalibrationCorrection(legacy.DeviceName, legacy.DeviceTyp, legacy.Offset, legacy.DiffSizeFaktor, legacy.ShearFactor, legacy.IsDummy)
      result._IsLegacyStructureScannerRight = legacy.IsLegacyStructureScannerRight
      result.IsLegacyStructureLandscape = legacy.IsLegacyStructureLandscape
      Return result
    End Function

  End Class
End Namespace
