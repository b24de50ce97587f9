Imports FormPrinter.App.Common.Utils

Namespace App.Core.Rendering.OutputTasks
	''' <summary>
	''' Provides the dimensions of an output.
	''' </summary>
	Public Interface IDimensions
		''' <summary>
		''' Gets the dimensions.
		''' </summary>
		ReadOnly Property Dimensions() As USizeF
	End Interface
End Namespace
