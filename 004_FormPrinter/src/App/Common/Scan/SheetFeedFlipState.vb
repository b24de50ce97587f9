Namespace App.Common.Scan
	''' <summary>
	''' Whether a sheet is fed face up or face down into a sheet feed scanner.
	''' </summary>
	Public Enum SheetFeedFlipState
		''' <summary>
		''' Invalid, not Unknown, is 0 and therefore the default value.
		''' </summary>
		Invalid
		Unknown
		FaceUp
		FaceDown
	End Enum
End Namespace
