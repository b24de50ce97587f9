''' <summary>
''' Adds and removes custom paper sizes (spooler forms) for a printer. Sizes are in centimetres, as
''' FormPrinter hands them on (ICustomPaperSizeService); the spooler takes thousandths of a
''' millimetre. The whole sheet is the imageable area.
''' </summary>
Public Class PrinterPaperSizes

   Public Shared Sub AddCustomPaperSize(printerName As String, paperName As String, width As Single, height As Single)
      Dim hPrinter = OpenPrinter(printerName)
      Try
         Dim cx = CInt(width * 10000), cy = CInt(height * 10000)
         Dim form As New WinSpool.FORM_INFO_1 With {
            .Flags = WinSpool.FORM_USER,
            .pName = paperName,
            .Size = New WinSpool.SIZEL With {.cx = cx, .cy = cy},
            .ImageableArea = New WinSpool.RECTL With {.right = cx, .bottom = cy}
         }
         If Not WinSpool.AddForm(hPrinter, 1, form) Then
            Throw New InvalidOperationException($"Das Papierformat ""{paperName}"" konnte dem Drucker ""{printerName}"" nicht hinzugefügt werden")
         End If
      Finally
         WinSpool.ClosePrinter(hPrinter)
      End Try
   End Sub

   Public Shared Sub RemoveCustomPaperSize(printerName As String, paperName As String)
      Dim hPrinter = OpenPrinter(printerName)
      Try
         If Not WinSpool.DeleteForm(hPrinter, paperName) Then
            Throw New InvalidOperationException($"Das Papierformat ""{paperName}"" konnte vom Drucker ""{printerName}"" nicht entfernt werden")
         End If
      Finally
         WinSpool.ClosePrinter(hPrinter)
      End Try
   End Sub

   Private Shared Function OpenPrinter(printerName As String) As IntPtr
      Dim hPrinter As IntPtr
      If Not WinSpool.OpenPrinter(printerName, hPrinter, IntPtr.Zero) Then Throw New PrinterNotFoundException(printerName)
      Return hPrinter
   End Function
End Class

''' <summary>
''' The printer named in a Printer command is not installed.
''' </summary>
<Serializable>
Public Class PrinterNotFoundException : Inherits Exception
   Public Sub New(printerName As String)
      MyBase.New($"Drucker ""{printerName}"" nicht gefunden")
   End Sub
End Class
