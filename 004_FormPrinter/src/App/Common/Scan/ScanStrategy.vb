Namespace App.Common.Scan
	''' <summary>
	''' The technique used to access a scanner.
	''' </summary>
	Friend Enum ScanStrategy
		''' <summary>
		''' Friend limits use to this assembly; TWAIN is 0, the default.
		''' </summary>
		TWAIN
		WIA_XP
	End Enum
End Namespace
