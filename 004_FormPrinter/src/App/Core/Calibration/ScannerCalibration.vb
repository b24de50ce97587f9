' Builds a scanner calibration correction by comparing where black markers should appear in a
' scanned page with where a marker finder actually locates them. GenerateScannerCalibration
' derives the expected marker frame from image size, paper format and device, FindMarkersInImage
' searches near each expected marker, and CalculateScannerCalibration then computes size factor,
' shear and offset in that order. A search that does not yield exactly one black marker aborts
' with MarkerNotFoundException.
Imports FormPrinter.App.Common.Scan
Imports FormPrinter.App.Common.Utils
Imports System.Drawing

Namespace App.Core.Calibration
Public Class ScannerCalibration
    Private ReadOnly scanDevice As ScannerDevice
    Private ReadOnly finder As IMarkerFinder

    Sub New(ByVal device As ScannerDevice, ByVal finder As IMarkerFinder)
        If (device Is Nothing) Then
            Throw New ArgumentNullException("device")
        End If

        If (finder Is Nothing) Then
            Throw New ArgumentNullException("finder")
        End If

        Me.scanDevice = device
        Me.finder = finder
    End Sub

    Public Function GenerateScannerCalibration(ByVal rawScannedImage As Image, ByVal paperFormat As USize, ByVal expectedMarkerPos As MarkerGroup) As CalibrationCorrection
        Dim expectedMarkerData As MarkerFrame = MarkerFrame.CreateForScanner(rawScannedImage.USize, paperFormat, scanDevice.Device, expectedMarkerPos)
        Dim actualMarkerData As MarkerFrame = FindMarkersInImage(rawScannedImage, expectedMarkerData)
        Return CalculateScannerCalibration(actualMarkerData, expectedMarkerPos)
    End Function

    Private Function FindMarkersInImage(ByVal rawScannedImage As Image, ByVal expectedMarkerData As MarkerFrame) As MarkerFrame
        Dim expectedMarkerPos As MarkerGroup = expectedMarkerData.FrameOrginMarkerPos

        Dim markerPos As MarkerGroup
        ' Only top-left, top-right and bottom-left are searched.
        markerPos.TopLeft = FindMarkerAtExpectedPos(rawScannedImage, expectedMarkerPos.TopLeft)
        markerPos.TopRight = FindMarkerAtExpectedPos(rawScannedImage, expectedMarkerPos.TopRight)
        markerPos.BottomLeft = FindMarkerAtExpectedPos(rawScannedImage, expectedMarkerPos.BottomLeft)

        ' The measured positions replace FrameOrginMarkerPos on a frame from CreateCopy rather
        ' than on expectedMarkerData itself.
        Dim actualMarkerData = MarkerFrame.CreateCopy(expectedMarkerData)
        actualMarkerData.FrameOrginMarkerPos = markerPos
        Return actualMarkerData
    End Function

    Private Function FindMarkerAtExpectedPos(ByVal imgSource As Image, ByVal expectedPos As UPointF) As UPointF
        Dim finderResult As MarkerFinderResult = finder.FindMarkers(imgSource, expectedPos)

        ' Both zero and several candidates count as failure, so an ambiguous hit is never silently
        ' resolved.
        If finderResult.BlackMarkers.Count <> 1 Then
            Throw New MarkerNotFoundException
        End If

        Return finderResult.BlackMarkers.First
    End Function

    Private Function CalculateScannerCalibration(ByVal measuredMarkerData As MarkerFrame, ByVal expectedPaperOrginMarkerPos As MarkerGroup) As CalibrationCorrection
        Dim result = New CalibrationCorrection("DefaultScanner", scanDevice.Device)

        'Achtung: Für jede berechnung markierte Daten neu erzeugen, sonst kommt unsinn zustande
        With measuredMarkerData
            With result
                ' Scale is measured on the uncorrected markers.
                .DiffSizeFaktor = CalculateSizeFactor(measuredMarkerData.PaperOrginMarkerPos, expectedPaperOrginMarkerPos)
            End With

            ' Here result holds only the size factor, so shear is measured on scaled markers; the
            ' next block also applies the shear, so the offset sees both corrections.
            With measuredMarkerData.WithCalibrationCorrection(result)
                result.ShearFactor = CalculateShearFactor(.PaperOrginMarkerPos, expectedPaperOrginMarkerPos)
            End With

            With measuredMarkerData.WithCalibrationCorrection(result)
                result.Offset = CalculateOffset(.PaperOrginMarkerPos, expectedPaperOrginMarkerPos)
            End With
        End With

        Return result
    End Function

    Private Shared Function CalculateSizeFactor(ByVal actualMarkerPos As MarkerGroup, ByVal expectedMarkerPos As MarkerGroup) As PointF
        Dim result As PointF
        ' Example: expected width 1000, measured 980 gives 1000 / 980 ≈ 1.0204. A measured
        ' distance of zero gives Infinity or NaN from floating division, not an exception.
        result.X = expectedMarkerPos.HorizontalDistanceBetweenMarkers.Width / actualMarkerPos.HorizontalDistanceBetweenMarkers.Width
        result.Y = expectedMarkerPos.VerticalDistanceBetweenMarkers.Height / actualMarkerPos.VerticalDistanceBetweenMarkers.Height
        Return result
    End Function

    Private Shared Function CalculateShearFactor(ByVal actualMarkerPos As MarkerGroup, ByVal expectedMarkerPos As MarkerGroup) As PointF
        Dim actualShear As UPointF
        ' Horizontal drift per unit of vertical distance, e.g. width 5 over height 1000 gives
        ' 0.005.
        actualShear.X = actualMarkerPos.VerticalDistanceBetweenMarkers.Width / actualMarkerPos.VerticalDistanceBetweenMarkers.Height
        actualShear.Y = actualMarkerPos.HorizontalDistanceBetweenMarkers.Height / actualMarkerPos.HorizontalDistanceBetweenMarkers.Width
        Dim expectedShear As UPointF
        expectedShear.X = expectedMarkerPos.VerticalDistanceBetweenMarkers.Width / expectedMarkerPos.VerticalDistanceBetweenMarkers.Height
        expectedShear.Y = expectedMarkerPos.HorizontalDistanceBetweenMarkers.Height / expectedMarkerPos.HorizontalDistanceBetweenMarkers.Width

        Dim result As UPointF = (actualShear - expectedShear)
        ' Negated so the result is expected minus actual, e.g. actual 0.005 and expected 0 give
        ' -0.005.
        Return -result
    End Function

    Private Shared Function CalculateOffset(ByVal actualMarkerPos As MarkerGroup, ByVal expectedMarkerPos As MarkerGroup) As UPointF
        Dim result As UPointF = actualMarkerPos.TopLeft - expectedMarkerPos.TopLeft
        ' Expected minus measured top-left, e.g. expected (100, 100) and measured (103, 98) give
        ' (-3, 2).
        Return -result
    End Function
End Class
End namespace
