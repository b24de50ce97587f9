' Defines sheet orientations, with Invalid and Unknown separate from Left, Center and Right.
Imports System.Windows.Forms

Namespace App.Common.Scan
	Public Enum SheetFeedOrientation
		''' <summary>
		''' Invalid is zero, so an unassigned value reads as Invalid.
		''' </summary>
		Invalid
		Unknown
		Left
		Center
		Right
	End Enum
End Namespace
