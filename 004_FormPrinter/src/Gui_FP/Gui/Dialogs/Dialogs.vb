Imports System.Drawing.Imaging
Imports FormPrinter.App.Common.Filesystem
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports log4net

Namespace Gui_FP.Gui.Dialogs
   ''' <summary>
   ''' The common dialogs of the program: file dialogs for forms, images and DataConnect sources,
   ''' font and colour, the setup wizards, scanning, and opening web pages.
   ''' </summary>
   Public Module Dialogs
      Private ReadOnly logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "Dialogs")

      Public Const FormularFileFilter As String = "FormPrinter-Formulare (*.fmpx;*.fmpz;*.fmp)|*.fmpx;*.fmpz;*.fmp|Alle Dateien (*.*)|*.*"
      Public Const FormularSaveFilter As String = "FormPrinter-Formular (*.fmpx)|*.fmpx|Komprimiertes FormPrinter-Formular (*.fmpz)|*.fmpz"
      Public Const DataConnectSourceFilter As String = "Arbeitsmappen (*.xlsx;*.xlsm;*.xls;*.ods;*.csv)|*.xlsx;*.xlsm;*.xls;*.ods;*.csv|Alle Dateien (*.*)|*.*"

      ''' <summary> Registers the temporary files of the dialogs (scans). Set by the main window. </summary>
      Public Property TmpFileManager As TmpFileManager.TmpFileManager

      Private Function Owner(window As IWin32Window) As IWin32Window
         Return If(window, Context.MainForm)
      End Function

#Region "Web"
      ''' <summary> Opens the address in the default browser. A failure is told to the user. </summary>
      Public Sub OpenUrl(url As String)
         If String.IsNullOrEmpty(url) Then Return
         Try
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
         Catch ex As Exception
            logger.Warn("Die Webseite konnte nicht geöffnet werden: " & url, ex)
            MsgBox("Die Webseite konnte nicht geöffnet werden. Bitte öffnen Sie sie von Hand:" & vbCrLf & vbCrLf & url,
                   MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
         End Try
      End Sub
#End Region

#Region "Formulare"
      ''' <summary> The chosen form file, or Nothing. </summary>
      Public Function ShowDialog_OpenFormular() As String
         Using dialog As New OpenFileDialog With {
            .Title = "Formular öffnen",
            .Filter = FormularFileFilter,
            .CheckFileExists = True,
            .InitialDirectory = CStr(App.Core.Configuration.DefaultPath.DefaultFormularDirectoryPath)}
            If IO.Directory.Exists(dialog.InitialDirectory) = False Then dialog.InitialDirectory = ""
            If dialog.ShowDialog(Context.MainForm) = DialogResult.OK Then Return dialog.FileName
         End Using
         Return Nothing
      End Function

      ''' <summary> The path to save the form to (proposed: path), or Nothing. </summary>
      Public Function ShowDialog_SaveFormular(path As String) As String
         Using dialog As New SaveFileDialog With {
            .Title = "Formular speichern unter",
            .Filter = FormularSaveFilter,
            .AddExtension = True,
            .OverwritePrompt = True}
            If Not String.IsNullOrEmpty(path) Then
               dialog.FileName = IO.Path.GetFileName(path)
               Dim directory = IO.Path.GetDirectoryName(path)
               If Not String.IsNullOrEmpty(directory) AndAlso IO.Directory.Exists(directory) Then dialog.InitialDirectory = directory
               dialog.FilterIndex = If(IO.Path.GetExtension(path).Equals(".fmpz", StringComparison.OrdinalIgnoreCase), 2, 1)
            End If
            If dialog.ShowDialog(Context.MainForm) = DialogResult.OK Then Return dialog.FileName
         End Using
         Return Nothing
      End Function
#End Region

#Region "Setup-Assistenten"
      ''' <summary> Shows the setup window of the file (its SetupWindowClass, built with the file). </summary>
      Public Function ShowDialog_SetupWindow(setupFile As Gui_FP.Gui.SetupWindow.SetupWindowFile, ownerWindow As IWin32Window) As DialogResult
         Return ShowSetupWindow(setupFile.SetupWindowClass, setupFile, ownerWindow)
      End Function

      ''' <summary> Shows the setup window of the file (its SetupWindowClass, built with the file). </summary>
      Public Function ShowDialog_SetupWindow(setupFile As SetupWindowFile, ownerWindow As IWin32Window) As DialogResult
         Return ShowSetupWindow(setupFile.SetupWindowClass, setupFile, ownerWindow)
      End Function

      Private Function ShowSetupWindow(windowClass As Type, setupFile As Object, ownerWindow As IWin32Window) As DialogResult
         Using window = DirectCast(Activator.CreateInstance(windowClass, setupFile), Form)
            Return window.ShowDialog(Owner(ownerWindow))
         End Using
      End Function

      ''' <summary>
      ''' Runs the DataConnect or database setup of the current form; its mapping step is the tab
      ''' of the main window (the setup file's constructor takes the IDataConnectMappingTab).
      ''' </summary>
      Public Function ShowDialog_DataConnect(Of T As Gui_FP.Gui.SetupWindow.SetupWindowFile)() As DialogResult
         Return ShowDialog_SetupWindow(DirectCast(Activator.CreateInstance(GetType(T), Context.MainForm), T), Nothing)
      End Function

      Public Function GetSetupFile_NewFormular() As SetupWindowFile_NewFormular
         Return New SetupWindowFile_NewFormular(Context.Formular)
      End Function

      Public Function GetSetupFile_Format() As SetupWindowFile_Format
         Return New SetupWindowFile_Format(Context.Formular)
      End Function

      Public Function GetSetupFile_FormularSchablone() As SetupWindowFile_Formularschablone
         Return New SetupWindowFile_Formularschablone(Context.Workspace.SelectedPage)
      End Function

      Public Function GetSetupFile_Kalibrierung() As SetupWindowFile_Kalibrierung
         Return New SetupWindowFile_Kalibrierung()
      End Function

      ''' <summary> The print calibration wizard for the form. </summary>
      Public Function ShowDialog_PrintResultOptimization(formular As FormularProject, ownerWindow As IWin32Window) As DialogResult
         Return ShowDialog_SetupWindow(New SetupWindowFile_PrintResultOptimization(formular), ownerWindow)
      End Function

      ''' <summary> The print calibration wizard after a print, which starts from the print's log. </summary>
      Public Function ShowDialog_PrintResultOptimizationAfterPrint(formular As FormularProject, lastPrintLog As Object, ownerWindow As IWin32Window) As DialogResult
         Return ShowDialog_SetupWindow(New SetupWindowFile_PrintResultOptimization(formular, lastPrintLog), ownerWindow)
      End Function
#End Region

#Region "Scannen"
      ''' <summary>
      ''' Scans one page with the scan interface of the settings (another one if that fails and the
      ''' user agrees) and returns the path of the image file, registered as temporary file, or
      ''' Nothing. isHorizontal: the page is in landscape format.
      ''' </summary>
      Public Function ShowDialog_Scan(isHorizontal As Boolean, ownerWindow As IWin32Window) As String
         ' Ist der Scannertyp unbekannt, legt der Benutzer ihn zuerst fest (Bauart und Anlage des Blattes).
         If Context.Config.ScannerTyp = App.Common.Scan.ScannerType.Unknown Then
            If ShowDialog_SetupWindow(New SetupWindowFile_ScannerAlign(), ownerWindow) <> DialogResult.OK Then Return Nothing
         End If
         ' Einweisung, wie das Formular in den Scanner gelegt wird (in den Optionen abschaltbar)
         Using instruction As New MsgCheckBox
            instruction.ShowDialog(Settings.FlagProperties.ShowScanneinweisung)
         End Using
         Dim scanInterface = Context.Config.UsedScanInterface
         If scanInterface Is Nothing Then scanInterface = App.Common.Scan.ScanFacade.AvailableScanInterfaces.First()
         Dim usedInterface = scanInterface
         Dim ownerForm = TryCast(Owner(ownerWindow), Form)
         Dim oldCursor = If(ownerForm Is Nothing, Cursors.Default, ownerForm.Cursor)
         Try
            If ownerForm IsNot Nothing Then ownerForm.Cursor = Cursors.WaitCursor
            logger.InfoFormat("Scanne (Querformat: {0}) mit {1}", isHorizontal, usedInterface)
            Dim path = App.Common.Scan.ScanFacade.ScanImageWithErrorHandling(usedInterface)
            If path IsNot Nothing Then
               If TmpFileManager IsNot Nothing Then TmpFileManager.RegisterTmpFile(path)
               ' Die funktionierende Schnittstelle merken
               If usedInterface IsNot scanInterface Then
                  Context.Config.UsedScanInterface = usedInterface
                  Context.Config.save_async()
               End If
            End If
            Return path
         Finally
            If ownerForm IsNot Nothing Then ownerForm.Cursor = oldCursor
         End Try
      End Function
#End Region

#Region "Schrift und Farbe"
      ''' <summary> The chosen font, or Nothing. </summary>
      Public Function ShowDialog_Font(font As Font) As Font
         Using dialog As New FontDialog With {.ShowColor = False, .FontMustExist = True}
            If font IsNot Nothing Then dialog.Font = font
            If dialog.ShowDialog(Context.MainForm) = DialogResult.OK Then Return dialog.Font
         End Using
         Return Nothing
      End Function

      ''' <summary> The chosen colour, or Nothing. </summary>
      Public Function ShowDialog_Color(color As Color) As Color?
         Using dialog As New ColorDialog With {.Color = color, .FullOpen = True}
            If dialog.ShowDialog(Context.MainForm) = DialogResult.OK Then Return dialog.Color
         End Using
         Return Nothing
      End Function
#End Region

#Region "Dateien"
      ''' <summary> The chosen spreadsheet for DataConnect, or Nothing. </summary>
      Public Function ShowDialog_OpenDataConnectSource() As String
         Using dialog As New OpenFileDialog With {
            .Title = "Arbeitsmappe für DataConnect auswählen",
            .Filter = DataConnectSourceFilter,
            .CheckFileExists = True}
            If dialog.ShowDialog(Context.MainForm) = DialogResult.OK Then Return dialog.FileName
         End Using
         Return Nothing
      End Function

      ''' <summary>
      ''' Asks where to export the pages as images: filepath and encoder are set from the chosen
      ''' file and type (filepath stays Nothing on cancel), groupPages from the option groupText.
      ''' </summary>
      Public Sub SaveImageDialog(ownerWindow As IWin32Window, ByRef filepath As String, ByRef encoder As ImageFormat, ByRef groupPages As Boolean, title As String, groupText As String)
         Dim formats = {ImageFormat.Png, ImageFormat.Jpeg, ImageFormat.Bmp, ImageFormat.Tiff, ImageFormat.Gif}
         Dim group As Boolean = groupPages
         Dim dialog As New SaveFileDialogEx(
            Function() New CheckBox With {.Text = groupText, .AutoSize = True, .Checked = group},
            Sub(control) group = DirectCast(control, CheckBox).Checked) With {
            .Title = title,
            .Filter = "PNG (*.png)|*.png|JPEG (*.jpg)|*.jpg|Bitmap (*.bmp)|*.bmp|TIFF (*.tif)|*.tif|GIF (*.gif)|*.gif",
            .FileName = If(Context.Formular Is Nothing, "", Context.Formular.FormularName(False))}
         Dim lastType = Array.IndexOf({".png", ".jpg", ".bmp", ".tif", ".gif"}, Context.Config.LastExportImageFileType)
         dialog.FilterIndex = If(lastType < 0, 1, lastType + 1)

         Dim result = ShowDialog_SaveDialogEx(dialog, ownerWindow)
         If result Is Nothing Then Return
         filepath = result
         encoder = formats(dialog.FilterIndex - 1)
         ' Only TIFF holds several pages in one file.
         groupPages = group AndAlso encoder Is ImageFormat.Tiff
         Context.Config.LastExportImageFileType = IO.Path.GetExtension(result)
      End Sub

      ''' <summary> Shows the save dialog with its extra options; the chosen path, or Nothing. </summary>
      Public Function ShowDialog_SaveDialogEx(dialog As SaveFileDialogEx, ownerWindow As IWin32Window) As String
         Return dialog.ShowDialog(Owner(ownerWindow))
      End Function
#End Region
   End Module
End Namespace
