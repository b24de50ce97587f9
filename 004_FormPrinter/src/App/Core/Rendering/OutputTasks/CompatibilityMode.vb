Namespace App.Core.Rendering.OutputTasks
	''' <summary>
	''' Represents the rendering compatibility to older program versions.
	''' </summary>
	Public Enum CompatibilityMode
		''' <summary>
		''' None is 0, so an unset mode means no compatibility mode.
		''' </summary>
		None
		FormPrinter_2_0_0
	End Enum
End Namespace
