Namespace App.Common.Scan
	''' <summary>
	''' The direction in which a sheet is fed into a sheet feed scanner.
	''' </summary>
	Public Enum SheetFeedFeedDirection
		''' <summary>
		''' Invalid, not Unknown, is 0 and therefore the default value.
		''' </summary>
		Invalid
		Unknown
		Front
		Left
		Rear
		Right
	End Enum
End Namespace
