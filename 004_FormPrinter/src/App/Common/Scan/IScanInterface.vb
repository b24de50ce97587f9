Namespace App.Common.Scan
	''' <summary>
	''' An interface used to scan for a certain target interface.
	''' </summary>
	Public Interface IScanInterface
		''' <summary>
		''' The interface enum as int. Must be unique.
		''' </summary>
		ReadOnly Property InterfaceCode As Integer

		''' <summary>
		''' Scans the image but does not convert it to an image, only returns
		''' the full path to a created image.
		''' </summary>
		''' <returns>The full path to the scanned image.</returns>
		Function ScanImage() As String
	End Interface
End Namespace
