Imports FormPrinter.App.Common.Bridge32
Imports FormPrinter.App.Common.Utils

Namespace App.Common.Print
	''' <summary>
	''' The system call behind adding and removing a paper size: the spooler form is added or deleted
	''' by the helper FPHelper32 (commands Printer.AddPaperSize / Printer.RemovePaperSize, size in
	''' centimetres).
	''' </summary>
	Public Class SystemPaperSizeCoreService

		''' <param name="format">The size in hundredths of an inch.</param>
		Public Overridable Sub AddSystemWidePaperSize(pSizeMeta As CustomPaperSizeMeta, format As USizeF)
			Dim widthCm = Context.ConvertToCm(format.Width, False)
			Dim heightCm = Context.ConvertToCm(format.Height, False)
			SendPrinterCommand($"Printer.AddPaperSize {Quote(pSizeMeta.PrinterName)} {Quote(pSizeMeta.PaperName)} {widthCm} {heightCm}")
		End Sub

		Public Overridable Sub RemoveSystemWidePaperSize(pSizeMeta As CustomPaperSizeMeta)
			SendPrinterCommand($"Printer.RemovePaperSize {Quote(pSizeMeta.PrinterName)} {Quote(pSizeMeta.PaperName)}")
		End Sub

		Private Shared Sub SendPrinterCommand(args As String)
			Dim result = Bridge32Service.SendToHelper32(args)
			If result.MsgType <> Bridge32ResultType.OK Then
				Throw New InvalidOperationException("Das Papierformat konnte nicht geändert werden: " & result.MsgContent)
			End If
		End Sub

		Private Shared Function Quote(value As String) As String
			Return """" & value.Replace("""", "") & """"
		End Function
	End Class
End Namespace
