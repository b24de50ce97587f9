Namespace App.Common.Scan
	''' <summary>
	''' Exceptions involved with scanning may have different causes.
	''' For some of this, instead of displaying an error to the user,
	''' we recommend another action.
	''' </summary>
	Public Enum ScanExceptionCategory
		''' <summary>
		''' Unknown is 0, so an unassigned category falls back to it.
		''' </summary>
		Unknown
		Abort
		NoScanner
		FormPrinterComponentMissing
		FixableError
		OtherError
		Bridge32Exception
	End Enum
End Namespace
