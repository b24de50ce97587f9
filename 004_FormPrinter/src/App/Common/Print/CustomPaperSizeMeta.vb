Namespace App.Common.Print
	''' <summary>
	''' Names a custom paper size that FormPrinter added to a printer: the paper name and the printer
	''' it was added to. Two metas are equal when both names are equal.
	''' </summary>
	Public NotInheritable Class CustomPaperSizeMeta
		Public ReadOnly Property PaperName As String
		Public ReadOnly Property PrinterName As String

		Public Sub New(paperName As String, printerName As String)
			If paperName Is Nothing Then Throw New ArgumentNullException(NameOf(paperName))
			If printerName Is Nothing Then Throw New ArgumentNullException(NameOf(printerName))
			Me.PaperName = paperName
			Me.PrinterName = printerName
		End Sub

		Public Overrides Function Equals(obj As Object) As Boolean
			Dim other = TryCast(obj, CustomPaperSizeMeta)
			Return other IsNot Nothing AndAlso other.PaperName = PaperName AndAlso other.PrinterName = PrinterName
		End Function

		Public Overrides Function GetHashCode() As Integer
			Return PaperName.GetHashCode() Xor PrinterName.GetHashCode()
		End Function

		Public Overrides Function ToString() As String
			Return $"{PaperName} ({PrinterName})"
		End Function
	End Class
End Namespace
