' Tests the program's outputs from end to end through the shared main window. Most tests build a
' two-page A4 form on the UI thread and run a print or export task. They then check the result
' from outside with command-line tools and image readers. Printed PDFs are found by taking a
' snapshot of the cups-pdf folder before the job and waiting for a new, readable file after it.
' Each test class instance has its own temporary folder, made in the constructor and deleted in
' Dispose. Dispose also restores the Professional demo licence that the print-command tests
' change.
Imports System.Drawing.Imaging
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Print
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.License
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.Bootstrap.PrintCommand
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.Gui_FP.GuiLogic

''' <summary>
''' Output: print to the CUPS PDF printer (printed pages land as PDF files in ~/PDF), the preview,
''' PDF and image export, the print command line behind the RemoteControl licence, page and record
''' ranges. Reading the PDFs back uses poppler's pdfinfo and pdftotext.
''' </summary>
Public Class OutputTests
   Implements IClassFixture(Of MainWindowFixture), IDisposable

   ''' <summary>
   ''' The name of the CUPS queue, also used as the key for that printer's paper alignment setting.
   ''' </summary>
   Private Const PdfPrinter As String = "PDF"
   Private ReadOnly fx As MainWindowFixture
   ''' <summary>
   ''' xUnit creates a new class instance for each test, so each test gets its own folder.
   ''' </summary>
   Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "fp-output-" & Guid.NewGuid().ToString("N"))
   Private ReadOnly cupsPdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

   Public Sub New(fixture As MainWindowFixture)
      fx = fixture
      Directory.CreateDirectory(tmp)
      fx.Ui(Sub()
               ' Created only once, because Context outlives each test instance.
               If Context.PaperSizeService Is Nothing Then
                  Context.PaperSizeService = New PaperSizeService(New SystemPaperSizeConfigurator(New SystemPaperSizeCoreService(), Context.Config))
               End If
               ' The PDF printer has no paper of the form's exact size; where the form sits on the
               ' paper is known, so no alignment question comes up.
               Context.Config.PrinterPaperAlign(PdfPrinter) = Settings.PaperAligns.Center
            End Sub)
   End Sub

   ''' <summary>
   ''' Restores the licence that RunPrintCommand replaces, then deletes the temporary folder and
   ''' everything in it.
   ''' </summary>
   Public Sub Dispose() Implements IDisposable.Dispose
      fx.Ui(Sub()
               Context.Formular = Nothing
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.ProfessionalEdition))
            End Sub)
      Directory.Delete(tmp, True)
   End Sub

   ''' <summary>Two pages with a template (blue box at the top left) and "Mustermann" on page 1.</summary>
   Private Sub MakeTwoPageForm()
      ' Field at (100, 100), that is one inch from the corner, 200 units (two inches) wide; the
      ' second page has only the template.
      Dim page = fx.NewFormularWithPage()
      ' A4 portrait, the paper the PDF printer holds.
      Context.Formular.Format = New USize(827, 1169)
      ' The first page was created with the previous format, so its canvas is set to A4 here. The
      ' second page is created after the change and gets A4 directly.
      page.CanvasSize = Context.Formular.Format
      page.BackgroundImage = Template()
      Dim field = fx.DropNewElement(Of SelTextBox)()
      field.Text = "Mustermann"
      field.Location = New PointF(100, 100)
      field.Width = 200
      Dim second As New AppWorkspace.AppWorkspace.AppWorkspacePage(Context.Formular.Format, Context.CanvasMargin)
      second.BackgroundImage = Template()
      Context.Formular.Pages.Add(second)
   End Sub

   ''' <summary>
   ''' Template of 200 × 280 pixels: white, with a blue box 100 × 60 in the top left. When stretched
   ''' over the page, the box covers half its width and 60/280 of its height.
   ''' </summary>
   Private Shared Function Template() As Bitmap
      Dim bg As New Bitmap(200, 280)
      Using g = Graphics.FromImage(bg)
         g.Clear(Color.White)
         g.FillRectangle(Brushes.Blue, 0, 0, 100, 60)
      End Using
      Return bg
   End Function

   Private Function CupsPdfs() As HashSet(Of String)
      ' Creating the folder lets GetFiles return an empty snapshot before cups-pdf has written
      ' anything.
      Directory.CreateDirectory(cupsPdfFolder)
      Return New HashSet(Of String)(Directory.GetFiles(cupsPdfFolder, "*.pdf"))
   End Function

   ''' <summary>The PDF that cups-pdf wrote after before was taken, once it is complete.</summary>
   Private Function WaitForNewCupsPdf(before As HashSet(Of String)) As String
      Dim deadline = DateTime.Now.AddSeconds(60)
      Do
         Dim added = CupsPdfs().Except(before).FirstOrDefault()
         If added IsNot Nothing AndAlso PdfPageCount(added) > 0 Then Return added
         Threading.Thread.Sleep(500)
      Loop While DateTime.Now < deadline
      Throw New TimeoutException("Der CUPS-PDF-Drucker hat keine PDF-Datei geschrieben")
   End Function

   Private Shared Function RunTool(tool As String, args As String) As String
      ' Standard output is read for the result. Standard error is redirected so that the tools'
      ' messages do not reach the console.
      Dim info As New ProcessStartInfo(tool, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
      Using p = Process.Start(info)
         ' The output is read to its end before WaitForExit, so the tool cannot block on a full
         ' output pipe.
         Dim output = p.StandardOutput.ReadToEnd()
         p.WaitForExit()
         Return output
      End Using
   End Function

   Private Shared Function PdfPageCount(file As String) As Integer
      ' Takes the "Pages:" line of pdfinfo's output and skips its 6 characters: "Pages:
      ' 2" gives 2. With no such line, for example for an unfinished file, the count is 0.
      Dim line = RunTool("pdfinfo", """" & file & """").Split({vbLf}, StringSplitOptions.None).FirstOrDefault(Function(l) l.StartsWith("Pages:"))
      Return If(line Is Nothing, 0, CInt(line.Substring(6).Trim()))
   End Function

   Private Shared Function PdfText(file As String) As String
      ' The "-" argument makes pdftotext write the text to standard output.
      Return RunTool("pdftotext", """" & file & """ -")
   End Function

   ''' <summary>The word's box on its PDF page (top left corner and width), in points.</summary>
   Private Shared Function PdfWordBox(file As String, word As String, Optional page As Integer = 1) As RectangleF
      ' pdftotext -bbox lists each word with its box. The regex takes xMin, yMin and xMax of the
      ' first element whose text is the word. The word is inserted into the pattern as given. If
      ' nothing matches, the groups are empty and Single.Parse throws.
      Dim box = Text.RegularExpressions.Regex.Match(RunTool("pdftotext", $"-f {page} -l {page} -bbox """ & file & """ -"), "xMin=""([\d.]+)"" yMin=""([\d.]+)"" xMax=""([\d.]+)""[^>]*>" & word & "<")
      Dim n = Function(i As Integer) Single.Parse(box.Groups(i).Value, Globalization.CultureInfo.InvariantCulture)
      ' Height is left at 0 because only the left edge, the top edge and the width are compared.
      Return New RectangleF(n(1), n(2), n(3) - n(1), 0)
   End Function

#Region "Print"
   <Fact>
   Public Sub TwoPageForm_PrintedToTheCupsPdfPrinter_ComesOutAsTwoPages()
      Dim before = CupsPdfs()
      fx.Ui(Sub()
               MakeTwoPageForm()
               ' Selecting page 2 makes DropNewElement put the second field there.
               fx.Form.Workspace.SelectedPage = Context.Formular.Pages(1)
               fx.DropNewElement(Of SelTextBox)().Text = "Mustermann"
               Context.Formular.Pages(1).Objects.OfType(Of SelTextBox).Single().Location = New PointF(100, 100)
               ' The print goes to the cups-pdf queue without the optimisation question
               ' afterwards. ExecutePrintTask returns True when the job was printed.
               Dim task = PrintTask.CreateSimplePrintTask(Context.Formular)
               task.PrinterName = PdfPrinter
               task.ShowPrintOptimizationAfterPrint = False
               Assert.True(task.ExecutePrintTask(Nothing))
            End Sub)
      Dim printed = WaitForNewCupsPdf(before)
      Assert.Equal(2, PdfPageCount(printed))
      Assert.Contains("Mustermann", PdfText(printed))
      ' The field sits one inch (72 pt) from the form's corner; the form is centred on the paper.
      Dim fieldText = PdfWordBox(printed, "Mustermann")
      ' 72 pt is the field's inch. The A4 form is centred on A4 paper, so it has no extra offset,
      ' and 90 leaves room for the text's inset within the field.
      Assert.InRange(fieldText.X, 72, 90)
      Assert.InRange(fieldText.Y, 72, 90)
      ' Page 2's field, at the same place, lands where page 1's does.
      Assert.Equal(fieldText.Location, PdfWordBox(printed, "Mustermann", 2).Location)
      ' The text is as wide on paper as the program measures it (a unit is 1/100 inch, 0.72 pt).
      Dim measured As Single
      fx.Ui(Sub()
               Using bmp As New Bitmap(2, 2), g = Graphics.FromImage(bmp)
                  ' The font's measured width of the word, converted with the factor the comment
                  ' above gives.
                  measured = g.MeasureString("Mustermann", Context.Formular.SelControls.OfType(Of SelTextBox).First().Font).Width * 0.72F
               End Using
            End Sub)
      ' The printed width must lie within 10 % of the measured width.
      Assert.InRange(fieldText.Width, measured * 0.9F, measured * 1.1F)
   End Sub

   <Fact>
   Public Sub PrintDialog_CurrentPage_PrintsOnlyThePageShown()
      Dim before = CupsPdfs()
      ' In the print dialog "Aktuelle Seite drucken" is chosen, then Drucken.
      Dim answer = Function(f As Form) As Boolean
                      Dim dialog = TryCast(f, PrintDialogView)
                      ' Acts only on the print dialog once it is visible; any other form returns
                      ' False and is cancelled.
                      If dialog Is Nothing OrElse Not dialog.Visible Then Return False
                      dialog.RC_SelectedPages.SelectedItem = dialog.PrintRangeItemCurrentPage
                      dialog.B_Print.PerformClick()
                      Return True
                   End Function
      fx.Ui(Sub()
               MakeTwoPageForm()
               Dim task = PrintTask.CreateSimplePrintTask(Context.Formular)
               task.PrinterName = PdfPrinter
               task.ShowPrintOptimizationAfterPrint = False
               task.ShowPrinterSettings = True
               ' Page 2 is the page shown. It has no field, so the one printed page holds no
               ' "Mustermann".
               task.SelectedPage = Context.Formular.Pages(1)
               Assert.True(task.ExecutePrintTask(Nothing))
            End Sub, answer)
      Dim printed = WaitForNewCupsPdf(before)
      Assert.Equal(1, PdfPageCount(printed))
      Assert.DoesNotContain("Mustermann", PdfText(printed))
   End Sub

   <Fact>
   Public Sub PrintPreview_ShowsEachPage_AndPrintsFromIt()
      Dim before = CupsPdfs()
      ' -1 stays if the inspector never sees a ready preview, and the count assert then fails.
      Dim pageCount = -1
      Dim templatePixel As Color
      Dim err As Exception = Nothing
      ' Not through fx.Ui: its dialog closer would race the inspector and close the preview.
      fx.Form.Invoke(
         Sub()
            Try
               MakeTwoPageForm()
               Dim task = PrintTask.CreateSimplePrintTask(Context.Formular)
               task.PrinterName = PdfPrinter
               task.ShowPrintOptimizationAfterPrint = False
               task.ShowPrintPreview = True
               ' Looks at the preview once it is shown, draws its first page, then prints from it;
               ' cancels it if it does not come up ready.
               Dim deadline = DateTime.Now.AddSeconds(30)
               ' A WinForms timer ticks on the UI thread inside the preview's modal loop, so it
               ' can read and click the preview.
               Dim inspector As New Timer With {.Interval = 50}
               AddHandler inspector.Tick,
                  Sub()
                     Dim view = Application.OpenForms.OfType(Of PrintPreviewView)().FirstOrDefault(Function(v) v.Visible)
                     ' The preview counts as ready once its print button is enabled. Until the
                     ' deadline it simply waits; after it, the preview is aborted if it exists.
                     If view Is Nothing OrElse Not view.B_Print.Enabled Then
                        If DateTime.Now > deadline Then
                           inspector.Stop()
                           view?.B_AbortOrClose.PerformClick()
                        End If
                        Return
                     End If
                     inspector.Stop()
                     pageCount = view.PC_Preview.Pages.Count
                     Dim firstPage = view.PC_Preview.Pages(0)
                     Using bmp As New Bitmap(firstPage.CanvasSize.Width, firstPage.CanvasSize.Height)
                        Using g = Graphics.FromImage(bmp)
                           ' Renders the first page into a bitmap of its canvas size, through the
                           ' preview's own renderer.
                           view.PC_Preview.Renderer.Invoke(g, firstPage)
                        End Using
                        ' (100, 100) lies inside the template's blue box once the template is
                        ' stretched over the page.
                        templatePixel = bmp.GetPixel(100, 100)
                     End Using
                     ' Printing from the preview lets ExecutePrintTask continue and send both
                     ' pages to the printer.
                     view.B_Print.PerformClick()
                  End Sub
               inspector.Start()
               Try
                  Assert.True(task.ExecutePrintTask(Nothing))
               Finally
                  inspector.Dispose()
               End Try
            Catch ex As Exception
               err = ex
            End Try
         End Sub)
      If err IsNot Nothing Then Throw New Exception(err.Message, err)
      Assert.Equal(2, pageCount)
      ' Blue means a strong blue channel well above red.
      Assert.True(templatePixel.B > 200 AndAlso templatePixel.B - templatePixel.R > 100, "Schablone in der Vorschau: " & templatePixel.ToString())
      Assert.Equal(2, PdfPageCount(WaitForNewCupsPdf(before)))
   End Sub
#End Region

#Region "Export"
   <Fact>
   Public Sub PdfExport_HoldsEveryPage_TheFieldText_AndTheDemoNotice()
      Dim file = Path.Combine(tmp, "Formular.pdf")
      fx.Ui(Sub()
               MakeTwoPageForm()
               Dim label = fx.DropNewElement(Of SelLabel)()
               label.Text = "Beschriftung"
               ' The label at (100, 600): one inch from the left edge, six inches down.
               label.Location = New PointF(100, 600)
               Dim export = PdfExportTask.CreateForExportPdfAllDataInOneFile(file)
               Assert.True(export.ExecuteExportTask(Context.Formular.Pages, Nothing))
            End Sub)
      Assert.Equal(2, PdfPageCount(file))
      Dim text = PdfText(file)
      Assert.Contains("Mustermann", text)
      ' The program runs the export as the demo of the needed edition: the notice is on the page.
      Assert.Contains("FormPrinter Demo", text)
      ' Drawn, not only in the text layer: the label (page 1 at 50 dpi, half a pixel a unit) and
      ' the notice's orange title.
      RunTool("pdftoppm", "-r 50 -f 1 -l 1 -png """ & file & """ """ & Path.Combine(tmp, "Seite") & """")
      Using png As New Bitmap(Directory.GetFiles(tmp, "Seite*.png").Single())
         ' A 60 × 15 pixel area from (50, 300): some pixel with little red marks the label's dark
         ' text.
         Dim labelPixels = From x In Enumerable.Range(50, 60) From y In Enumerable.Range(300, 15) Select png.GetPixel(x, y)
         Assert.Contains(labelPixels, Function(c) c.R < 100)
         Dim titlePixels = From x In Enumerable.Range(0, png.Width) From y In Enumerable.Range(250, 50) Select png.GetPixel(x, y)
         ' Orange somewhere in rows 250 to 299 across the full width: strong red, lower green,
         ' little blue.
         Assert.Contains(titlePixels, Function(c) c.R > 200 AndAlso c.G < 150 AndAlso c.B < 80)
      End Using
   End Sub

   <Fact>
   Public Sub ImageExport_OnePngPerPageAt300Dpi_AndOneTiffWithAllPages()
      Dim canvas As Size
      fx.Ui(Sub()
               MakeTwoPageForm()
               canvas = Context.Formular.Pages(0).CanvasSize
               ' With the default grouping, PNG export writes one file per page. The assert below
               ' shows the names "Bild (1).png" and "Bild (2).png".
               Assert.True(ImageExportTask.CreateImageExport(Path.Combine(tmp, "Bild.png"), ImageFormat.Png).ExecuteExportTask(Context.Formular.Pages, Nothing))
               Dim tiff = ImageExportTask.CreateImageExport(Path.Combine(tmp, "Bild.tif"), ImageFormat.Tiff)
               ' TIFF grouped as one file for all pages, which gives one multi-page file.
               tiff.Grouping = GroupingBehaviour.OneFileForAll
               Assert.True(tiff.ExecuteExportTask(Context.Formular.Pages, Nothing))
            End Sub)

      Dim pngs = Directory.GetFiles(tmp, "*.png").OrderBy(Function(f) f).ToArray()
      Assert.Equal({"Bild (1).png", "Bild (2).png"}, pngs.Select(Function(f) Path.GetFileName(f)))
      Using png As New Bitmap(pngs(0))
         ' The canvas is in hundredths of an inch; 300 dpi give three pixels for each.
         Assert.Equal(canvas.Width * 3, png.Width)
         ' At 300 dpi, (300, 300) is one inch in from each edge, inside the stretched blue box.
         Dim px = png.GetPixel(300, 300)
         Assert.True(px.B > 200 AndAlso px.B - px.R > 100, "Schablone im Bild: " & px.ToString())
         ' The template's blue box ends at 4.1 inches: beyond it the page is white.
         Assert.Equal(Color.White.ToArgb(), png.GetPixel(1500, 300).ToArgb())
         ' The field's text (at one inch) is dark on the blue box.
         Dim fieldPixels = From x In Enumerable.Range(300, 240) From y In Enumerable.Range(300, 60) Select png.GetPixel(x, y)
         ' Pixels in x 300–539 and y 300–359 cover the field's start. Any pixel low in blue there
         ' is dark text on the blue box.
         Assert.Contains(fieldPixels, Function(c) c.B < 100)
      End Using

      Using tif = BitMiracle.LibTiff.Classic.Tiff.Open(Path.Combine(tmp, "Bild.tif"), "r")
         ' Each TIFF directory holds one page, so two directories mean two pages.
         Assert.Equal(2, CInt(tif.NumberOfDirectories()))
         ' The X resolution tag holds 300, matching the PNG export.
         Assert.Equal(300, CInt(tif.GetField(BitMiracle.LibTiff.Classic.TiffTag.XRESOLUTION)(0).ToFloat()))
      End Using
   End Sub

   <Fact>
   Public Sub ImageExportDialog_PngWithAllPagesInOneFile_WritesOnePngPerPage()
      ' Reads a private instance field declared on the base class of the object's type.
      Dim field = Function(owner As Object, name As String) owner.GetType().BaseType.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(owner)
      ' Mono's save dialog: PNG and the file name chosen; then the tick "Alle Seiten in eine Datei".
      Dim answer = Function(f As Form) As Boolean
                      ' Mono's save dialog is a form holding a private "owner" field with the
                      ' SaveFileDialog. Forms without that field give Nothing through the ?.
                      ' operator.
                      Dim dialog = f.GetType().GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(f)
                      If TypeOf dialog Is SaveFileDialog Then
                         ' Index 0 is taken as the PNG file type.
                         DirectCast(field(dialog, "fileTypeComboBox"), ComboBox).SelectedIndex = 0
                         DirectCast(field(dialog, "fileNameComboBox"), ComboBox).Text = Path.Combine(tmp, "Bild.png")
                         DirectCast(field(dialog, "openSaveButton"), Button).PerformClick()
                         Return True
                      End If
                      ' The second dialog offers the "all pages in one file" tick as the first
                      ' check box in a FlowLayoutPanel. Forms without such a check box return
                      ' False and are cancelled.
                      Dim tick = f.Controls.OfType(Of FlowLayoutPanel).SelectMany(Function(p) p.Controls.OfType(Of CheckBox)).FirstOrDefault()
                      If tick Is Nothing Then Return False
                      tick.Checked = True
                      DirectCast(f.AcceptButton, Button).PerformClick()
                      Return True
                   End Function
      fx.Ui(Sub()
               MakeTwoPageForm()
               ' The export command's private handler is invoked directly, as the menu would run
               ' it.
               GetType(MainWorkspaceForm).GetMethod("Formular_Export_Bild", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(fx.Form, Nothing)
            End Sub, answer)
      ' Even with the tick set, a PNG export still writes one file per page.
      Assert.Equal(2, Directory.GetFiles(tmp, "*.png").Length)
   End Sub
#End Region

#Region "Print command"
   ''' <summary>
   ''' Stands in for the user: every text the command shows or asks is recorded. AskUser returns
   ''' Answer, and the abort variants return False.
   ''' </summary>
   Private Class RecordingInteractions
      Implements IUserInteractions

      Public ReadOnly Messages As New List(Of String)
      Public Answer As Boolean

      Public Sub InformUser(msg As String, level As NotificationLevel) Implements IUserInteractions.InformUser
         Messages.Add(msg)
      End Sub

      Public Function InformUserWithAbort(msg As String, level As NotificationLevel) As Boolean Implements IUserInteractions.InformUserWithAbort
         Messages.Add(msg)
         Return False
      End Function

      Public Function AskUser(question As String, Optional level As NotificationLevel = NotificationLevel.Normal) As Boolean Implements IUserInteractions.AskUser
         Messages.Add(question)
         Return Answer
      End Function

      Public Function AskUserWithAbort(question As String, level As NotificationLevel) As Object Implements IUserInteractions.AskUserWithAbort
         Messages.Add(question)
         Return False
      End Function

      Public Sub RequestUserToRetry(msg As String, level As NotificationLevel) Implements IUserInteractions.RequestUserToRetry
         Messages.Add(msg)
      End Sub
   End Class

   ''' <summary>Runs "FormPrinter print …" for a saved two-page form, with the given edition.</summary>
   Private Function RunPrintCommand(edition As Edition, interactions As RecordingInteractions, ParamArray options As String()) As Integer
      ' The form is saved here and the project is cleared, so the command must load it from the
      ' file.
      Dim file = Path.Combine(tmp, "Druck.fmpx")
      Dim exitCode As Integer
      fx.Ui(Sub()
               MakeTwoPageForm()
               Context.Formular.Save(file)
               Context.Formular = Nothing
               ' A demo licence for the given edition decides which commands the handler allows.
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(edition))
               Dim before = Context.Interactions
               ' The recorder replaces the user interactions only for this call. The previous ones
               ' are restored in Finally, even if the command throws.
               Context.Interactions = interactions
               Try
                  ' Every option's "{form}" placeholder is replaced with the saved file's path.
                  Dim args = {"print"}.Concat(options.Select(Function(o) o.Replace("{form}", file))).ToArray()
                  exitCode = New PrintCommandHandler(Context.LicenseManager).HandlePrintCommand(args)
               Finally
                  Context.Interactions = before
               End Try
            End Sub)
      Return exitCode
   End Function

   <Fact>
   Public Sub PrintCommand_PrintsTheForm_OnlyWithTheRemoteControlLicence()
      Dim refused As New RecordingInteractions()
      ' With the Professional edition the command is refused with -1, and the message points to
      ' another edition.
      Assert.Equal(-1, RunPrintCommand(Editions.ProfessionalEdition, refused, "--path", "{form}", "--printer-name", PdfPrinter))
      Assert.Contains(refused.Messages, Function(m) m.Contains("andere Edition"))

      Dim before = CupsPdfs()
      Dim granted As New RecordingInteractions()
      ' The Business edition prints with exit code 0 and shows no message. The range "2" prints
      ' one page.
      Assert.Equal(0, RunPrintCommand(Editions.BusinessEdition, granted, "--path", "{form}", "--printer-name", PdfPrinter, "--print-range", "2"))
      Assert.Empty(granted.Messages)
      Assert.Equal(1, PdfPageCount(WaitForNewCupsPdf(before)))
   End Sub

   <Fact>
   Public Sub PrintCommand_PreviewClosedWithoutPrinting_AnswersOne()
      ' The preview is closed (as the fixture closes dialogs) and the user confirms the cancel.
      Dim interactions As New RecordingInteractions With {.Answer = True}
      ' The fixture closes the preview without printing. The cancel question is then answered
      ' True, and the command answers 1.
      Assert.Equal(1, RunPrintCommand(Editions.BusinessEdition, interactions, "--path", "{form}", "--printer-name", PdfPrinter, "--show-printpreview"))
      Assert.Contains("Druckvorgang abbrechen?", interactions.Messages)
   End Sub

   ''' <summary>
   ''' The cases: an unknown printer is not found; "2-3" exceeds the form's 2 pages; "2-1" runs
   ''' backwards; records require DataConnect. Each ends with -1 and a message containing the given
   ''' part.
   ''' </summary>
   <Theory>
   <InlineData("--printer-name", "GibtEsNicht", "nicht gefunden")>
   <InlineData("--print-range", "2-3", "zwischen 1 und 2")>
   <InlineData("--print-range", "2-1", "print-range")>
   <InlineData("--print-records", "1", "DataConnect")>
   Public Sub PrintCommand_WrongArguments_AnswerMinusOne(optionName As String, value As String, expectedMessagePart As String)
      Dim interactions As New RecordingInteractions()
      Assert.Equal(-1, RunPrintCommand(Editions.BusinessEdition, interactions, "--path", "{form}", optionName, value))
      Assert.Contains(interactions.Messages, Function(m) m.Contains(expectedMessagePart))
   End Sub

   <Fact>
   Public Sub PrintCommand_WithoutPath_IsAParseError()
      Dim interactions As New RecordingInteractions()
      ' Without --path the command line cannot be parsed, and the message names the start
      ' parameters and "path".
      Assert.Equal(-1, RunPrintCommand(Editions.BusinessEdition, interactions, "--printer-name", PdfPrinter))
      Assert.Contains(interactions.Messages, Function(m) m.Contains("Startparameter") AndAlso m.Contains("path"))
   End Sub
#End Region

#Region "Ranges"
   <Fact>
   Public Sub RecordList_ResolvesNumbersAndRanges_InTheirOrder()
      ' Numbers and ranges are resolved in the order written, with spaces ignored and duplicates
      ' kept: "1, 3-5,3" gives 1, 3, 4, 5, 3. An empty text gives no numbers. A non-number throws
      ' FormatException.
      Assert.Equal({1, 3, 4, 5, 3}, RangeResolver.ParseAndResolveRanges("1, 3-5,3"))
      Assert.Empty(RangeResolver.ParseAndResolveRanges(""))
      Assert.Throws(Of FormatException)(Function() RangeResolver.ParseAndResolveRanges("1,x"))
   End Sub

   <Fact>
   Public Sub PageRange_IsANumberOrAForwardRange()
      ' Spaces around the bounds are ignored. A single number gives a range with both bounds
      ' equal, so "3" has the upper bound 3.
      Dim range = RangeResolver.ParseRange(" 2 - 4 ")
      Assert.Equal(2, range.LowerBound)
      Assert.Equal(4, range.UpperBound)
      Assert.Equal(3, RangeResolver.ParseRange("3").UpperBound)

      Dim parsed As Range(Of Integer) = Nothing
      ' Rejected: a backward range, a range with a missing upper bound, and a text starting with a
      ' dash.
      Assert.False(RangeResolver.TryParseRange("4-2", parsed))
      Assert.False(RangeResolver.TryParseRange("2-", parsed))
      Assert.False(RangeResolver.TryParseRange("-1", parsed))
   End Sub
#End Region

End Class
