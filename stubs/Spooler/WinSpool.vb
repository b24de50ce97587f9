' Stand-in for the Windows spooler calls behind FPHelper32's PrinterPaperSizes (winspool.drv:
' OpenPrinter, ClosePrinter, AddForm, DeleteForm). Only those members. A printer is found among
' the printers the system knows (PrinterSettings.InstalledPrinters, CUPS under Mono). Forms are
' kept, as the spooler does for the whole machine, in a file: forms.txt under
' LocalApplicationData/FPHelper32, one form a line (name, then size and imageable area in
' thousandths of a millimetre, tab-separated).
Imports System.Drawing.Printing
Imports System.IO

Friend Module WinSpool

   Public Const FORM_USER As Integer = 0

   Public Structure SIZEL
      Public cx As Integer
      Public cy As Integer
   End Structure

   Public Structure RECTL
      Public left As Integer
      Public top As Integer
      Public right As Integer
      Public bottom As Integer
   End Structure

   Public Structure FORM_INFO_1
      Public Flags As Integer
      Public pName As String
      Public Size As SIZEL
      Public ImageableArea As RECTL
   End Structure

   Private ReadOnly openPrinters As New Dictionary(Of IntPtr, String)

   Private ReadOnly Property FormsFile As String
      Get
         Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "FPHelper32", "forms.txt")
      End Get
   End Property

   Public Function OpenPrinter(pPrinterName As String, ByRef phPrinter As IntPtr, pDefault As IntPtr) As Boolean
      If Not PrinterSettings.InstalledPrinters.Cast(Of String)().Contains(pPrinterName) Then Return False
      phPrinter = New IntPtr(openPrinters.Count + 1)
      openPrinters(phPrinter) = pPrinterName
      Return True
   End Function

   Public Function ClosePrinter(hPrinter As IntPtr) As Boolean
      Return openPrinters.Remove(hPrinter)
   End Function

   ''' <summary>Fails for an unknown handle or a form name already there.</summary>
   Public Function AddForm(hPrinter As IntPtr, Level As Integer, ByRef pForm As FORM_INFO_1) As Boolean
      If Not openPrinters.ContainsKey(hPrinter) OrElse Level <> 1 Then Return False
      Dim forms = ReadForms()
      Dim name = pForm.pName
      If forms.Any(Function(f) f(0) = name) Then Return False
      Dim a = pForm.ImageableArea
      forms.Add({name, CStr(pForm.Size.cx), CStr(pForm.Size.cy), CStr(a.left), CStr(a.top), CStr(a.right), CStr(a.bottom)})
      WriteForms(forms)
      Return True
   End Function

   ''' <summary>Fails for an unknown handle or form name.</summary>
   Public Function DeleteForm(hPrinter As IntPtr, pFormName As String) As Boolean
      If Not openPrinters.ContainsKey(hPrinter) Then Return False
      Dim forms = ReadForms()
      If forms.RemoveAll(Function(f) f(0) = pFormName) = 0 Then Return False
      WriteForms(forms)
      Return True
   End Function

   Private Function ReadForms() As List(Of String())
      If Not File.Exists(FormsFile) Then Return New List(Of String())
      Return File.ReadAllLines(FormsFile).Select(Function(l) l.Split(ControlChars.Tab)).ToList()
   End Function

   Private Sub WriteForms(forms As List(Of String()))
      Directory.CreateDirectory(Path.GetDirectoryName(FormsFile))
      File.WriteAllLines(FormsFile, forms.Select(Function(f) String.Join(ControlChars.Tab, f)))
   End Sub
End Module
