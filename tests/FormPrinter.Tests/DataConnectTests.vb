' Exercises DataConnect through the shared MainWindowFixture, whose Ui method runs code on the
' window's thread. Each test instance writes a fresh Kunden.xlsx into its own temp folder: header
' row 11 with Name, Ort and Nummer, and three records in rows 12 to 14. The constructor then
' switches to a Business demo license and builds a form with two text boxes mapped to columns 0
' and 1. Tests act through the main window's combo, menu items and dialogs, or through tasks, and
' most read the workbook back with ClosedXML after Context.Formular.Save. Dispose releases the
' form, sets the Professional demo license and deletes the folder.
Imports System.Xml.Linq
Imports AppWorkspace
Imports ClosedXML.Excel
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Print
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.License
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls

''' <summary>
''' DataConnect: a workbook (.xlsx, opened through the spreadsheet stand-in) linked to a form whose
''' two text boxes are mapped to its columns Name and Ort; records chosen in the records combo,
''' edited, added and deleted; the consecutive records of the update macro; serial PDF export.
''' </summary>
Public Class DataConnectTests
   Implements IClassFixture(Of MainWindowFixture), IDisposable

   Private ReadOnly fx As MainWindowFixture
   ''' <summary>
   ''' A Guid keeps each instance's workbook, PDFs and saved form apart.
   ''' </summary>
   Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "fp-dataconnect-" & Guid.NewGuid().ToString("N"))
   Private ReadOnly book As String
   ''' <summary>
   ''' Set by ConnectWorkbook and used by every test to read or change the mapped fields.
   ''' </summary>
   Private tbName, tbOrt As SelTextBox

   Public Sub New(fixture As MainWindowFixture)
      fx = fixture
      Directory.CreateDirectory(tmp)
      book = Path.Combine(tmp, "Kunden.xlsx")
      Using wb As New XLWorkbook()
         Dim ws = wb.Worksheets.Add("Tabelle1")
         ' The header starts at B11, which is the Startzelle given to DataConnect; column indexes
         ' below count from B, so 0 is Name, 1 is Ort and 2 is Nummer.
         ws.Cell("B11").Value = "Name" : ws.Cell("C11").Value = "Ort" : ws.Cell("D11").Value = "Nummer"
         ws.Cell("B12").Value = "Anna" : ws.Cell("C12").Value = "Bonn" : ws.Cell("D12").Value = 7
         ' D13 holds a formula that gives 8; one test checks that typing into this cell keeps the
         ' formula.
         ws.Cell("B13").Value = "Bert" : ws.Cell("C13").Value = "Köln" : ws.Cell("D13").FormulaA1 = "=D12+1"
         ws.Cell("B14").Value = "Carla" : ws.Cell("C14").Value = "Ulm" : ws.Cell("D14").Value = 9
         wb.SaveAs(book)
      End Using
      ' DataConnect needs the Business edition; the test tries it as its demo, as the program
      ' offers it (TestFeatureInDemoModus).
      fx.Ui(Sub()
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.BusinessEdition))
               ' Fails here, rather than later inside DataConnect, if the demo license does not
               ' grant the feature.
               Assert.True(Context.LicenseManager.HasPermission(Features.DataConnect))
               ConnectWorkbook()
            End Sub)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      fx.Ui(Sub()
               Context.Formular = Nothing
               ' Leaves the fixture on the Professional demo license for the next test that shares
               ' it.
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.ProfessionalEdition))
            End Sub)
      ' Runs after the form holding the workbook link has been released.
      Directory.Delete(tmp, True)
   End Sub

   ''' <summary>What the DataConnect wizard leaves: the link to Tabelle1!B11 and the mapping of two fields.</summary>
   Private Sub ConnectWorkbook()
      fx.NewFormularWithPage()
      tbName = fx.DropNewElement(Of SelTextBox)()
      tbOrt = fx.DropNewElement(Of SelTextBox)()
      ' on the page, one under the other (the drop point lies above the page's top edge)
      tbName.Top = 100
      tbOrt.Top = 150
      ' LastSelectedIndex 0 makes Anna, in row 12, the record shown at first.
      Dim node = SerXMLFileFormat.CreateFromXElement(New XElement("DataConnect",
                                                                 New XAttribute("Path", book),
                                                                 New XAttribute("Startzelle", "Tabelle1!B11"),
                                                                 New XAttribute("LastSelectedIndex", "0")))
      Context.Formular.DataConnect = DataConnectManager.FromXml(Context.Formular.UndoRedoManager, node, tmp)
      ' Zero-based from the start column: 0 is Name in B, 1 is Ort in C.
      tbName.DataConnectColumnIndex = 0
      tbOrt.DataConnectColumnIndex = 1
      ' Needed after every change of mapping; the consecutive-records test calls it again after
      ' remapping tbOrt.
      Context.Formular.SetDataConnectUsedColumnRange()
      Context.Modus(SelectableControlBase.Modie.Edit) = False
   End Sub

   ''' <summary>
   ''' Opens the saved file anew on each call, so it sees only what a save has written; an empty
   ''' cell gives "".
   ''' </summary>
   Private Function CellText(address As String) As String
      Using wb As New XLWorkbook(book)
         Return wb.Worksheet("Tabelle1").Cell(address).GetFormattedString()
      End Using
   End Function

   <Fact>
   Public Sub ChoosingRecord2_ShowsItsValuesInTheMappedFields()
      fx.Ui(Sub()
               ' The combo shows each record by the value of its first column.
               Assert.Equal({"Anna", "Bert", "Carla"}, fx.Form.ECB_Datensatz.Items.Cast(Of Object).Select(Function(x) x.ToString()))
               ' Index 1 is Bert, in row 13.
               fx.Form.ECB_Datensatz.SelectedIndex = 1
               Assert.Equal("Bert", tbName.Text)
               Assert.Equal("Köln", tbOrt.Text)
            End Sub)
   End Sub

   <Fact>
   Public Sub MappingTab_ListsTheColumnsOverTheFields_AndTheChosenColumnFillsTheField()
      fx.Ui(Sub()
               ' The wizard's last step: its "Weiter" on the data range page shows the mapping tab.
               Dim setup As New SetupWindowFile_DataConnect(fx.Form)
               setup.CompleteSetup()
               Dim columns = [Global].ControlDataConnectComboBox
               ' The list begins with "(keine Spalte)", so a combo index is the column index plus
               ' one: index 3 is Nummer, column 2.
               Assert.Equal({"(keine Spalte)", "Name", "Ort", "Nummer"}, columns.Items.Cast(Of Object).Select(Function(x) x.ToString()))
               ' A click on the field's list button, then the column chosen from the list.
               tbOrt.EditDataConectRelation = True
               columns.SelectedIndex = 3
               columns.DroppedDown = False
               fx.Form.B_DC_FertigStellen.PerformClick()
               Assert.Equal(2, tbOrt.DataConnectColumnIndex)
               ' Anna, record 0, is still shown, and her Nummer is 7.
               Assert.Equal("7", tbOrt.Text)
            End Sub)
   End Sub

   <Fact>
   Public Sub ColumnsFoundAtOtherPositions_AreRelinkedByName_WhenTheUserAgrees()
      fx.Ui(Sub()
               ' As saved when the workbook had Ort before Name: Ort in column 0, Name in column 1.
               Dim node = SerXMLFileFormat.CreateFromXElement(New XElement("DataConnect",
                                                                          New XAttribute("Path", book),
                                                                          New XAttribute("Startzelle", "Tabelle1!B11"),
                                                                          New XAttribute("LastSelectedIndex", "0"),
                                                                          New XElement("SavedColumnNames", {"Ort", "Name", "Nummer"}.Select(Function(n) New XElement("Column", New XAttribute("value", n))))))
               ' Loaded with the old names, so the mapping below points at the columns where Ort
               ' and Name stood before.
               Context.Formular.DataConnect = DataConnectManager.FromXml(Context.Formular.UndoRedoManager, node, tmp)
               tbName.DataConnectColumnIndex = 1
               tbOrt.DataConnectColumnIndex = 0
               Dim before = Context.Interactions
               ' The correction asks the user first; this answers yes, and the Finally block puts
               ' the previous interactions back for the other tests.
               Context.Interactions = New AgreeingInteractions()
               Try
                  Context.Formular.DataConnect.CheckAndCorrectColumnOrder(Context.Formular.SelControls.ToArray())
               Finally
                  Context.Interactions = before
               End Try
               ' Relinked by name: Name is found at column 0 and Ort at column 1 of the current
               ' header.
               Assert.Equal(0, tbName.DataConnectColumnIndex)
               Assert.Equal(1, tbOrt.DataConnectColumnIndex)
            End Sub)
   End Sub

   <Fact>
   Public Sub TypedValue_IsWrittenToTheWorkbook_WhenTheFormIsSaved()
      fx.Ui(Sub()
               fx.Form.ECB_Datensatz.SelectedIndex = 1
               ' Setting the text of the underlying control stands for typing, and losing focus
               ' commits the value to the record.
               DirectCast(tbOrt, SelectableControl).RefControl.Text = "Berlin"
               tbOrt.Focused = False
               ' The workbook keeps its old value until the form is saved.
               Assert.Equal("Köln", CellText("C13"))

               Context.Formular.Save(Path.Combine(tmp, "Kunden.fmpx"))
            End Sub)
      ' Read outside Ui, after Save has written the workbook.
      Assert.Equal("Berlin", CellText("C13"))
   End Sub

   <Fact>
   Public Sub TypingIntoAFieldMappedToAFormulaCell_LeavesTheFormula()
      fx.Ui(Sub()
               ' Maps tbOrt to Nummer, so it edits D13, the formula cell.
               tbOrt.DataConnectColumnIndex = 2
               fx.Form.ECB_Datensatz.SelectedIndex = 1
               DirectCast(tbOrt, SelectableControl).RefControl.Text = "99"
               tbOrt.Focused = False
               Context.Formular.Save(Path.Combine(tmp, "Kunden.fmpx"))
            End Sub)
      Using wb As New XLWorkbook(book)
         Assert.True(wb.Worksheet("Tabelle1").Cell("D13").HasFormula)
      End Using
   End Sub

   <Fact>
   Public Sub RecordDuplicatedAndDeleted_ThroughTheRecordCommands()
      fx.Ui(Sub()
               fx.Form.ECB_Datensatz.SelectedIndex = 0
               ' The copy is appended as record 3 with the title "<title> - Kopie" and the same
               ' values; RecordItem(1) is the Ort column.
               fx.Form.TSM_DCD_Duplicate.PerformClick()
               Dim records = Context.Formular.DataConnect.Datensätze
               Assert.Equal(4, records.Count)
               Assert.Equal("Anna - Kopie", records(3).Title)
               Assert.Equal("Bonn", records(3).RecordItem(1))

               ' Index 1 is Bert, so Delete removes him.
               records.SelectedDatensatzIndex = 1
               fx.Form.TSM_DCD_Delete.PerformClick()
               Assert.Equal({"Anna", "Carla", "Anna - Kopie"}, records.Select(Function(r) r.Title))
               Context.Formular.Save(Path.Combine(tmp, "Kunden.fmpx"))
            End Sub)
      ' The rows below move up: Carla goes to row 13, the copy to row 14, and row 15 ends up
      ' empty.
      Assert.Equal("Carla", CellText("B13"))
      Assert.Equal("Anna - Kopie", CellText("B14"))
      Assert.Equal("", CellText("B15"))
   End Sub

   <Fact>
   Public Sub RecordMovedInTheOrderDialog_MovesItsRowInTheWorkbook()
      fx.Ui(Sub()
               Using dialog As New DataConnectRecordOrder()
                  dialog.Show()
                  dialog.LB_RecordSequence.SelectedIndex = 0
                  ' Down on Anna swaps her with Bert.
                  dialog.B_Down.PerformClick()
                  dialog.B_OK.PerformClick()
               End Using
               Assert.Equal({"Bert", "Anna", "Carla"}, Context.Formular.DataConnect.Datensätze.Select(Function(r) r.Title))
               Context.Formular.Save(Path.Combine(tmp, "Kunden.fmpx"))
            End Sub)
      Assert.Equal("Bert", CellText("B12"))
      Assert.Equal("Anna", CellText("B13"))
      ' Bonn moved with Anna, so the whole row moves, not only the title.
      Assert.Equal("Bonn", CellText("C13"))
   End Sub

   <Fact>
   Public Sub FourRecordsReorderedInTheOrderDialog_KeepTheOrderShown()
      fx.Ui(Sub()
               fx.Form.ECB_Datensatz.SelectedIndex = 0
               fx.Form.TSM_DCD_Duplicate.PerformClick()
               Using dialog As New DataConnectRecordOrder()
                  dialog.Show()
                  ' Anna, Bert, Carla, Anna - Kopie becomes Carla, Anna - Kopie, Bert, Anna.
                  For Each index In {2, 1, 3, 2, 3}
                     ' Each Up swaps the selected entry with the one above it: 2 gives Anna,
                     ' Carla, Bert, Kopie; 1 gives Carla, Anna, Bert, Kopie; 3, 2 and 3 then move
                     ' Bert and Anna down past the copy.
                     dialog.LB_RecordSequence.SelectedIndex = index
                     dialog.B_Up.PerformClick()
                  Next
                  dialog.B_OK.PerformClick()
               End Using
               Assert.Equal({"Carla", "Anna - Kopie", "Bert", "Anna"}, Context.Formular.DataConnect.Datensätze.Select(Function(r) r.Title))
            End Sub)
   End Sub

   <Fact>
   Public Sub SerialPdfExport_WritesOnePdfPerMarkedRecord_WithItsValues()
      Dim folder = Path.Combine(tmp, "pdf")
      Directory.CreateDirectory(folder)
      fx.Ui(Sub()
               ' What the Seriendruck window exports: the records marked for serial print, one file each,
               ' named by the pattern with the record title for {0}.
               Dim records = Context.Formular.DataConnect.Datensätze
               ' Only Anna and Bert stay marked, so two files are expected.
               records(2).PrintByMergePrint = False
               PdfExportTask.CreateForExportPdfPerRecord(folder, "Brief {0}").ExecuteExportTask(Context.Formular.Pages, records.Where(Function(r) r.PrintByMergePrint).Cast(Of IRecord)().ToArray())
            End Sub)
      ' The names are sorted so the check does not depend on the order in which the directory
      ' lists them.
      Assert.Equal({"Brief Anna.pdf", "Brief Bert.pdf"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
      Dim text = PdfText(Path.Combine(folder, "Brief Bert.pdf"))
      Assert.Contains("Bert", text)
      Assert.Contains("Köln", text)
      Assert.DoesNotContain("Anna", text)
   End Sub

   <Fact>
   Public Sub SerialPrint_ToTheCupsPdfPrinter_GivesEachRecordItsPage_WithItsValues()
      ' The PDF folder in the home directory, where the test looks for what cups-pdf writes.
      Dim cupsPdfFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
      Directory.CreateDirectory(cupsPdfFolder)
      ' Files that are already there are remembered, so only the new PDF is read.
      Dim before = Directory.GetFiles(cupsPdfFolder, "*.pdf")
      fx.Ui(Sub()
               ' Creates the paper size service only when the context has none.
               If Context.PaperSizeService Is Nothing Then
                  Context.PaperSizeService = New PaperSizeService(New SystemPaperSizeConfigurator(New SystemPaperSizeCoreService(), Context.Config))
               End If
               Context.Config.PrinterPaperAlign("PDF") = FormPrinter.App.Core.Configuration.Settings.PaperAligns.Center
               Dim task = PrintTask.CreatePrintTaskForSerialPrint(Context.Formular)
               task.PrinterName = "PDF"
               ' Turned off so that no window opens after printing.
               task.ShowPrintOptimizationAfterPrint = False
               Assert.True(task.ExecutePrintTask(Context.Formular.DataConnect.Datensätze.Cast(Of IRecord)()))
            End Sub)
      ' pdftotext ends each page with a form feed: three pages give four parts once cups-pdf is done.
      Dim pages As String() = {}
      ' Polls every half second for up to 60 seconds, parsing the new file again until it has four
      ' parts.
      Dim deadline = DateTime.Now.AddSeconds(60)
      Do Until pages.Length = 4 OrElse DateTime.Now > deadline
         Threading.Thread.Sleep(500)
         Dim printed = Directory.GetFiles(cupsPdfFolder, "*.pdf").Except(before).FirstOrDefault()
         If printed IsNot Nothing Then pages = PdfText(printed).Split(ChrW(12))
      Loop
      Assert.Equal(4, pages.Length)
      ' Zip stops at the shorter sequence, so the empty part after the last form feed is left out.
      For Each page In pages.Zip({"Anna Bonn", "Bert Köln", "Carla Ulm"}, Function(text, values) New With {text, values})
         ' The first two words of each page, split on spaces and newlines, must be that record's
         ' name and place; "Bert Köln" gives Bert and Köln.
         Assert.Equal(page.values.Split(" "c), page.text.Split({" "c, ChrW(10)}, StringSplitOptions.RemoveEmptyEntries).Take(2))
      Next
   End Sub

   Private Shared Function PdfText(file As String) As String
      ' "-" sends the text to standard output; the quotes keep paths with spaces, such as "Brief
      ' Bert.pdf", in one argument.
      Dim info As New ProcessStartInfo("pdftotext", """" & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
      Using p = Process.Start(info)
         Dim output = p.StandardOutput.ReadToEnd()
         p.WaitForExit()
         Return output
      End Using
   End Function

   <Fact>
   Public Sub ConsecutiveRecords_AreReadBetweenRunsOfTheUpdateMacro()
      fx.Ui(Sub()
               tbOrt.DataConnectColumnIndex = 2
               Context.Formular.SetDataConnectUsedColumnRange()
               Dim seed = Context.Formular.DataConnect.Datensätze(0)
               ' Three records built from Anna, titled with #1 to #3.
               Dim consecutive = Context.Formular.DataConnect.GetConescutiveService().CreateCosecutiveRecords(seed, 3).ToArray()
               Assert.Equal({"Anna#1", "Anna#2", "Anna#3"}, consecutive.Select(Function(r) r.Title))
               ' The stand-in's update macro counts the numbers of the seed row up by one per run.
               Assert.Equal({"7", "8", "9"}, consecutive.Select(Function(r) r(2)))
            End Sub)
   End Sub

   ''' <summary>Answers yes to every question.</summary>
   Private Class AgreeingInteractions
      Implements IUserInteractions

      Public Sub InformUser(msg As String, level As NotificationLevel) Implements IUserInteractions.InformUser
      End Sub

      ''' <summary>
      ''' Returns False to every call.
      ''' </summary>
      Public Function InformUserWithAbort(msg As String, level As NotificationLevel) As Boolean Implements IUserInteractions.InformUserWithAbort
         Return False
      End Function

      Public Function AskUser(question As String, Optional level As NotificationLevel = NotificationLevel.Normal) As Boolean Implements IUserInteractions.AskUser
         Return True
      End Function

      Public Function AskUserWithAbort(question As String, level As NotificationLevel) As Object Implements IUserInteractions.AskUserWithAbort
         Return True
      End Function

      Public Sub RequestUserToRetry(msg As String, level As NotificationLevel) Implements IUserInteractions.RequestUserToRetry
      End Sub
   End Class
End Class
