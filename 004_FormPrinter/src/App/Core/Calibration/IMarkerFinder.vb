Imports FormPrinter.App.Common.Utils

Namespace App.Core.Calibration
	''' <summary>
	''' Scans a given bitmap for markers that can be specified in the <see cref="ICalibrationPageData"/>.
	''' </summary>
	Public Interface IMarkerFinder
		''' <summary>
		''' Finds the markers on a bitmap based on an expected center.
		''' </summary>
		''' <param name="source">The bitmap to look at.</param>
		''' <param name="expectedCenter">The expected center of a marker.</param>
		''' <returns>A list representing all markers (re-)found on the source.</returns>
		Function FindMarkers(source As System.Drawing.Bitmap, expectedCenter As UPointF) As MarkerFinderResult

		''' <summary>
		''' Finds the markers on a bitmap based a search rect. 
		''' </summary>
		''' <param name="source">The bitmap to look at.</param>
		''' <param name="searchRect">The search rect that has to contain the marker.</param>
		''' <returns>A list representing all markers (re-)found on the source.</returns>
		Function FindMarkers(source As System.Drawing.Bitmap, searchRect As System.Drawing.Rectangle) As MarkerFinderResult
	End Interface
End Namespace
