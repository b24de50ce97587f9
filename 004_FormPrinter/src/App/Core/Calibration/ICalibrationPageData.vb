Imports System.Collections.Generic
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.OutputTasks

Namespace App.Core.Calibration
	''' <summary>
	''' Provides settings for the TargetPage used to calibrate the printer settings.
	''' </summary>
	Public Interface ICalibrationPageData
		Inherits IDimensions

		''' <summary>
		''' The corner markers' locations.
		''' </summary>
		ReadOnly Property Markers() As IEnumerable(Of UPointF)
		''' <summary>
		''' Returns the big elipse's <see cref="USizeF"/> in centimeters.
		''' </summary>
		ReadOnly Property BigElipseSize() As USizeF
		''' <summary>
		''' Returns the small elipse's <see cref="USizeF"/> in centimeters.
		''' </summary>
		ReadOnly Property SmallElipseSize() As USizeF
	End Interface
End Namespace
