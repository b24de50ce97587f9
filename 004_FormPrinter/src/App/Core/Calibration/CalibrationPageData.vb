' Bundles the paper size, a marker group and the scan calibration properties into the data that a
' calibration page render chain reads. Dimensions drives the layout, Markers yields four centres,
' and the two ellipse sizes are passed straight through from the properties. Nothing is copied or
' checked, and each getter reads the held objects again on every access.
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
  ''' <summary>
  ''' Daten der Kalibrierungsseite: Papiergröße und die vier Eckmarker (die untere rechte Ecke
  ''' ergänzt das Parallelogramm der drei gemessenen Ecken).
  ''' </summary>
  Public Class CalibrationPageData
    Implements ICalibrationPageData

    Private ReadOnly _dimensions As USizeF
    Private ReadOnly _markerGroup As MarkerGroup
    Private ReadOnly _properties As ScanCalibrationProperties

    Public Sub New(paperSize As USizeF, markers As MarkerGroup, properties As ScanCalibrationProperties)
      _dimensions = paperSize
      _markerGroup = markers
      _properties = properties
    End Sub

    Public ReadOnly Property Dimensions As USizeF Implements OutputTasks.IDimensions.Dimensions
      Get
        Return _dimensions
      End Get
    End Property

    Public ReadOnly Property Markers As IEnumerable(Of UPointF) Implements ICalibrationPageData.Markers
      Get
        ' The fourth corner is TopRight plus VerticalDistanceBetweenMarkers, cast to a point. For
        ' example, TopRight (650, 80) with a distance of (0, 940) puts the lower right corner at
        ' (650, 1020).
        Dim bottomRight = _markerGroup.TopRight + CType(_markerGroup.VerticalDistanceBetweenMarkers, UPointF)
        ' The order is top left, top right, bottom left, bottom right, and the marker renderer
        ' draws them in this order.
        Return New UPointF() {_markerGroup.TopLeft, _markerGroup.TopRight, _markerGroup.BottomLeft, bottomRight}
      End Get
    End Property

    Public ReadOnly Property BigElipseSize As USizeF Implements ICalibrationPageData.BigElipseSize
      Get
        Return _properties.BigElipseSize
      End Get
    End Property

    Public ReadOnly Property SmallElipseSize As USizeF Implements ICalibrationPageData.SmallElipseSize
      Get
        Return _properties.SmallElipseSize
      End Get
    End Property
  End Class
End Namespace
