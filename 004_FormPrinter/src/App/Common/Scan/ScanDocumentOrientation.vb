Namespace App.Common.Scan
	''' <summary>
	''' Represents the three possible orientations while scanning a document
	''' without checking the source document's scan-info first.
	''' </summary>
	Public Enum ScanDocumentOrientation
		Unknown
		''' <summary>
		''' Explicit numbers, not declaration order, define these members; only Unknown stays 0.
		''' </summary>
		Left = 3
		Center = 4
		Right = 2
	End Enum
End Namespace
