Namespace App.Common.Scan
	''' <summary>
	''' The most general scanner types supported by FormPrinter.
	''' </summary>
	Public Enum GeneralScannerType
		''' <summary>
		''' Unknown is 0, so an unset scanner type reads as Unknown.
		''' </summary>
		Unknown
		''' <summary>
		''' A flatbed scanner.
		''' </summary>
		Flatbed
		''' <summary>
		''' A sheet feed scanner. May contain a flatbed additionally!
		''' </summary>
		SheetFeed
	End Enum
End Namespace
