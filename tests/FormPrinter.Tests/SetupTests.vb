Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Scan
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls

''' <summary>
''' Setup jobs: scanner calibration from a scanned calibration sheet, printer calibration from the
''' measured markers, auto-recognition of the fields of a drawn form, a scan through the scanner
''' stand-in as page template, and the options saved to the settings file.
''' </summary>
Public Class SetupTests
   Implements IClassFixture(Of MainWindowFixture), IDisposable

   Private ReadOnly fx As MainWindowFixture
   Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "fp-setup-" & Guid.NewGuid().ToString("N"))

   Public Sub New(fixture As MainWindowFixture)
      fx = fixture
      Directory.CreateDirectory(tmp)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      Environment.SetEnvironmentVariable("FP_SCANNER_IMAGE", Nothing)
      fx.Ui(Sub() Context.Formular = Nothing)
      Directory.Delete(tmp, True)
   End Sub

   ''' <summary>
   ''' The sheet is printed with the correction stored so far, so a second calibration adds to it.
   ''' </summary>
   <Fact>
   Public Sub PrinterCalibration_StoresCorrection_AddedToThePreviousOne()
      fx.Ui(Sub()
               Dim printer = "Testdrucker " & Guid.NewGuid().ToString("N")
               Dim expected = ScannerCalibrationTests.ExpectedMarkers()
               Calibration.CalibratePrinter(printer, expected, expected.Translated(New UPointF(10, 5)))
               Dim first = Context.Config.Calibration(printer, CalibrationDevice.Printer)
               Assert.False(first.IsDummy)
               Assert.Equal(-10, first.Offset.X, 2)
               Assert.Equal(-5, first.Offset.Y, 2)

               Calibration.CalibratePrinter(printer, expected, expected.Translated(New UPointF(1, 0)))
               Dim second = Context.Config.Calibration(printer, CalibrationDevice.Printer)
               Assert.Equal(-11, second.Offset.X, 2)
               Assert.Equal(-5, second.Offset.Y, 2)
               Context.Config.Calibrations.Remove(second)
            End Sub)
   End Sub

   ''' <summary>
   ''' The correction of the print-result optimisation is stored in the form as one undo step.
   ''' </summary>
   <Fact>
   Public Sub PrintResultOptimization_CorrectionStoredInTheForm_AndUndone()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim formular = Context.Formular
               formular.Calibrations.SetCalibration(New CalibrationMatrix("PDF", "Tray", formular.Format, New Single() {1, 0, 0, 1, -4, 2}, False))
               Assert.Equal(-4, formular.Calibrations.GetCalibrationForPrinter("PDF", "Tray", formular.Format).Elements(4))

               formular.UndoRedoManager.Undo(1)
               Assert.True(formular.Calibrations.GetCalibrationForPrinter("PDF", "Tray", formular.Format).IsIdentity)
            End Sub)
   End Sub

   <Fact>
   Public Sub AutoRecognition_PlacesFieldsOnTheBoxesAndLinesOfADrawnForm()
      fx.Ui(Sub()
               Dim page = fx.NewFormularWithPage()
               ' the form drawn at the page's size: two lines, a box and two check boxes
               Dim form As New Bitmap(CInt(page.CanvasSize.Width), CInt(page.CanvasSize.Height), Imaging.PixelFormat.Format24bppRgb)
               Using g = Graphics.FromImage(form), pen As New Pen(Color.Black, 2)
                  g.Clear(Color.White)
                  g.DrawLine(pen, 60, 100, 300, 100)
                  g.DrawLine(pen, 60, 160, 360, 160)
                  g.DrawRectangle(pen, 60, 220, 300, 40)
                  g.DrawRectangle(pen, 60, 300, 18, 18)
                  g.DrawRectangle(pen, 200, 300, 18, 18)
               End Using
               page.BackgroundImage = form

               MainWindowFixture.RaiseProtected(fx.Form.RMB_AutoRecognition, "OnClick", EventArgs.Empty)

               Dim textBoxes = page.Objects.OfType(Of SelTextBox)().ToList()
               Dim checkBoxes = page.Objects.OfType(Of SelCheckBox)().ToList()
               Assert.Equal(3, textBoxes.Count)
               Assert.Equal(2, checkBoxes.Count)
               ' The fields of the lines stand on them, the field of the box inside it.
               Assert.Contains(textBoxes, Function(t) Math.Abs(t.Rect.Bottom - 100) < 15 AndAlso t.Rect.Left < 70)
               Assert.Contains(textBoxes, Function(t) Math.Abs(t.Rect.Bottom - 160) < 15)
               Assert.Contains(textBoxes, Function(t) t.Rect.Top >= 215 AndAlso t.Rect.Bottom <= 265)
               Assert.Contains(checkBoxes, Function(c) c.CheckBoxRect.IntersectsWith(New RectangleF(60, 300, 18, 18)))
            End Sub)
   End Sub

   <Fact>
   Public Sub ScanThroughTheStandIn_BecomesThePageTemplate()
      Dim scanFile = Path.Combine(tmp, "scan.png")
      Environment.SetEnvironmentVariable("FP_SCANNER_IMAGE", scanFile)

      fx.Ui(Sub()
               Dim page = fx.NewFormularWithPage()
               ' The sheet lies upright on a scan bed 20 px larger than the paper (96 dpi), a blue
               ' patch in its middle.
               Dim paper As New Size(CInt(Math.Min(page.CanvasSize.Width, page.CanvasSize.Height) * 0.96), CInt(Math.Max(page.CanvasSize.Width, page.CanvasSize.Height) * 0.96))
               Using scan As New Bitmap(paper.Width + 20, paper.Height + 20, Imaging.PixelFormat.Format24bppRgb)
                  scan.SetResolution(96, 96)
                  Using g = Graphics.FromImage(scan)
                     g.Clear(Color.White)
                     g.FillRectangle(Brushes.Blue, paper.Width \ 2 - 40, paper.Height \ 2 - 40, 80, 80)
                  End Using
                  scan.Save(scanFile, Imaging.ImageFormat.Png)
               End Using
               Context.Config.UsedScanInterface = ScanFacade.AvailableScanInterfaces.First()
               Context.Config.ScannerTyp = ScannerType.FlatbedTopLeft
               Using window As New SetupWindowFormular(Dialogs.GetSetupFile_FormularSchablone())
                  window.Show()
                  MainWindowFixture.RaiseProtected(window.T3_CL_einscannen, "OnClick", EventArgs.Empty)
                  ' the scan moved on to the rotation page; "Fertig stellen" takes the template
                  window.BT_Weiter.PerformClick()
               End Using
               Dim template = DirectCast(page.BackgroundImage, Bitmap)
               Assert.NotNull(template)
               ' cut to the paper and turned like the page
               Assert.Equal(paper.Height, template.Width, 1.0)
               Assert.Equal(paper.Width, template.Height, 1.0)
               Dim px = template.GetPixel(template.Width \ 2, template.Height \ 2)
               Assert.True(px.B > 180 AndAlso px.R < 80, "Vorlage: " & px.ToString())
            End Sub)
   End Sub

   ''' <summary>
   ''' With the scanner type unknown the scan first asks for it; cancelling that scans nothing,
   ''' though the scanner has a sheet.
   ''' </summary>
   <Fact>
   Public Sub ScanWithUnknownScannerType_AsksForTheTypeFirst()
      Dim scanFile = Path.Combine(tmp, "blatt.png")
      Using sheet As New Bitmap(100, 140)
         sheet.Save(scanFile, Imaging.ImageFormat.Png)
      End Using
      Environment.SetEnvironmentVariable("FP_SCANNER_IMAGE", scanFile)
      fx.Ui(Sub()
               Dim oldType = Context.Config.ScannerTyp
               Try
                  Context.Config.ScannerTyp = ScannerType.Unknown
                  Context.Config.UsedScanInterface = ScanFacade.AvailableScanInterfaces.First()
                  Assert.Null(Dialogs.ShowDialog_Scan(False, fx.Form))
                  Assert.True(Context.Config.ScannerTyp = ScannerType.Unknown)
               Finally
                  Context.Config.ScannerTyp = oldType
               End Try
            End Sub)
   End Sub

   <Fact>
   Public Sub IndexedImage_LikeAGif_IsZoomedIntoTheBox()
      Using gif As New Bitmap(40, 20, Imaging.PixelFormat.Format8bppIndexed)
         Assert.Equal(New Size(20, 10), gif.Zoom(New Size(20, 20)).Size)
      End Using
   End Sub

   <Fact>
   Public Sub Options_AreSavedToTheSettingsFile_AndReadBack()
      fx.Ui(Sub()
               Dim oldInterface = Context.Config.UsedScanInterface
               Dim oldResolution = Context.Config.PrintingResolution
               Try
                  Using dialog As New Optionen
                     dialog.Show()
                     dialog.CB_Scaneinweisung.Checked = False
                     dialog.CB_Scanninterface.SelectedItem = ScanInterfaceTWAIN.GetInstance()
                     dialog.CB_Druckqualität.SelectedIndex = 4
                     dialog.RB_P_Manuell.Checked = True
                     dialog.TB_P_Server.Text = "127.0.0.1"
                     dialog.TB_P_Port.Text = "3128"
                     dialog.B_OK.PerformClick()
                  End Using
                  Context.Config.Save(SyncSaveOnly:=True)

                  Dim reread As New Settings(Context.Config.SourcePath)
                  reread.Load()
                  Assert.False(reread(Settings.FlagProperties.ShowScanneinweisung))
                  Assert.Same(ScanInterfaceTWAIN.GetInstance(), reread.UsedScanInterface)
                  Assert.Equal(4, reread.PrintingResolution)
                  Assert.False(reread.UseDefaultProxy)
                  Assert.Equal(3128, reread.CustomProxy.Address.Port)
               Finally
                  ' the other tests reach their stand-in servers without a proxy
                  Context.Config.UseDefaultProxy = True
                  Context.Config.CustomProxy = Nothing
                  Context.Config.UsedScanInterface = oldInterface
                  Context.Config.PrintingResolution = oldResolution
                  Context.Config(Settings.FlagProperties.ShowScanneinweisung) = True
                  Context.Config.Save(SyncSaveOnly:=True)
               End Try
            End Sub)
   End Sub

End Class

''' <summary>
''' Scanner calibration from a scanned calibration sheet (pure image work, no window).
''' </summary>
Public Class ScannerCalibrationTests
   Private Shared ReadOnly A4 As New USize(827, 1169)

   ''' <summary>
   ''' The calibration page as the calibration print draws it (marker renderer of CalibrationTasks),
   ''' "scanned" at 150 dpi on a scan bed a bit wider than the paper, the sheet lying shifted by offset.
   ''' </summary>
   Private Shared Function ScannedCalibrationSheet(markers As MarkerGroup, offset As UPointF) As Bitmap
      Dim page As New CalibrationPageData(A4, markers, New ScanCalibrationProperties())
      Dim scan As New Bitmap(1275, 1754, Imaging.PixelFormat.Format24bppRgb)
      scan.SetResolution(150, 150)
      Using g = Graphics.FromImage(scan)
         g.Clear(Color.White)
         g.ScaleTransform(1.5F, 1.5F)
         g.TranslateTransform(offset.X, offset.Y)
         Dim renderer As New CalibrationMarkerRenderer(Of ICalibrationPageData)(New ChainTaskVoidResultTail(Of ICalibrationPageData, IRenderable))
         renderer.Perform(page, New RenderGraphics(g))
      End Using
      Return scan
   End Function

   Friend Shared Function ExpectedMarkers() As MarkerGroup
      Return MarkerGroup.FromRectangle(New URectangleF(UPointF.Empty, A4).Widen(-New ScanCalibrationProperties().MarkerMargin))
   End Function

   <Fact>
   Public Sub ScannedCalibrationSheet_YieldsCorrectionOfKnownOffset_AndCorrectsScans()
      Dim markers = ExpectedMarkers()
      Dim device As New ScannerDevice(CalibrationDevice.ScannerLeft, ScannerType.FlatbedTopLeft)
      Using scan = ScannedCalibrationSheet(markers, New UPointF(12, -7))
         Dim correction = New ScannerCalibration(device, New ScannedImageMarkerFinder()).GenerateScannerCalibration(scan, A4, markers)

         Assert.Equal("DefaultScanner", correction.Name)
         Assert.Equal(-12, correction.Offset.X, 0)
         Assert.Equal(7, correction.Offset.Y, 0)
         Assert.Equal(1, correction.DiffSizeFaktor.X, 2)
         Assert.Equal(1, correction.DiffSizeFaktor.Y, 2)

         ' A scan cut to the paper with this correction has its markers where the sheet has them.
         Using corrected = DirectCast(Calibration.CuttedAndCorrectedScannedImage(New AutoDisposableImage(scan, False), A4, device, correction), Bitmap)
            Assert.Equal(New Size(1240, 1754), corrected.Size)
            Dim found = New ScannedImageMarkerFinder().FindMarkers(corrected, markers.TopLeft).BlackMarkers.Single()
            Assert.Equal(markers.TopLeft.X, found.X, 0)
            Assert.Equal(markers.TopLeft.Y, found.Y, 0)
         End Using
      End Using
   End Sub

   <Fact>
   Public Sub ScanWithoutMarkers_ThrowsMarkerNotFound()
      Using blank As New Bitmap(1275, 1754, Imaging.PixelFormat.Format24bppRgb)
         blank.SetResolution(150, 150)
         Using g = Graphics.FromImage(blank)
            g.Clear(Color.White)
         End Using
         Dim calibration As New ScannerCalibration(New ScannerDevice(CalibrationDevice.ScannerLeft, ScannerType.FlatbedTopLeft), New ScannedImageMarkerFinder())
         Assert.Throws(Of MarkerNotFoundException)(Sub() calibration.GenerateScannerCalibration(blank, A4, ExpectedMarkers()))
      End Using
   End Sub

End Class
