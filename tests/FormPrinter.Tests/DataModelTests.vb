' Tests that forms survive saving and reopening, using the program's single static Context on the
' UI thread of a shared main-window fixture. A typical test builds a form with MakeForm and saves
' it under a per-instance temp folder. It then clears Context.Formular, reopens the file through
' the main window's open routine and checks the result with AssertFormIntact. Old binary files are
' written by WriteFmp with BinaryFormatter in the object order the reader expects. The web case
' zips a saved form, serves it over local HTTP and passes a campaign link to the ad view model.
' Dispose clears the open form, then deletes the temp folder with everything in it.
Imports System.IO.Compression
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Core.Configuration
Imports Stubs.Servers

' All tests drive the one static Context of the program, so they run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Form files: a form saved as .fmpx and .fmpz and opened again, an old .fmp converted on open,
''' the refused and the corrupt file, a form opened from the web (stand-in server).
''' </summary>
Public Class DataModelTests
   Implements IClassFixture(Of MainWindowFixture), IDisposable

   Private ReadOnly fx As MainWindowFixture
   ''' <summary>
   ''' xUnit builds a new instance for each test, so each test gets its own folder and files never
   ''' collide across tests.
   ''' </summary>
   Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "fp-datamodel-" & Guid.NewGuid().ToString("N"))

   Public Sub New(fixture As MainWindowFixture)
      fx = fixture
      Directory.CreateDirectory(tmp)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      ' The form is cleared through fx.Ui, on the fixture's UI thread like every other Context
      ' access here, so the next test starts with no form open.
      fx.Ui(Sub() Context.Formular = Nothing)
      Directory.Delete(tmp, True)
   End Sub

   ''' <summary>A form of one page with a background (blue box at 10,10) and a text box "Mustermann".</summary>
   Private Sub MakeForm()
      ' NewFormularWithPage leaves the new one-page form in Context.Formular, which the tests save
      ' right after MakeForm returns.
      Dim page = fx.NewFormularWithPage()
      Dim bg As New Bitmap(200, 280)
      Using g = Graphics.FromImage(bg)
         g.Clear(Color.White)
         ' The box covers x 10 to 59 and y 10 to 39, so the pixel (30,20) that AssertFormIntact
         ' reads lies inside it and must come back blue.
         g.FillRectangle(Brushes.Blue, 10, 10, 50, 30)
      End Using
      page.BackgroundImage = bg
      ' AssertFormIntact checks for exactly this text in the form's only text box.
      fx.DropNewElement(Of SelTextBox)().Text = "Mustermann"
   End Sub

   ''' <summary>
   ''' Single throws on zero or several text boxes, so a duplicated or lost control fails here as
   ''' well.
   ''' </summary>
   Private Shared Sub AssertFormIntact(formular As FormularProject)
      Assert.Equal(1, formular.Pages.Count)
      Assert.Equal("Mustermann", formular.SelControls.OfType(Of SelTextBox)().Single().Text)
      Dim bg = DirectCast(formular.Pages(0).BackgroundImage, Bitmap)
      Assert.Equal(New Size(200, 280), bg.Size)
      Dim px = bg.GetPixel(30, 20)
      ' The check is a range (blue above 180, red below 80), not an exact colour, so a pixel
      ' slightly off pure blue still passes.
      Assert.True(px.B > 180 AndAlso px.R < 80, "Hintergrund: " & px.ToString())
   End Sub

   <Fact>
   Public Sub FormSavedAsFmpxAndFmpz_IsOpenedAgainIntact()
      fx.Ui(Sub()
               ' Each container gets the same round trip, and MakeForm runs again on each pass
               ' because the form is cleared after saving.
               For Each ext In {".fmpx", ".fmpz"}
                  MakeForm()
                  Dim file = Path.Combine(tmp, "Formular" & ext)
                  Context.Formular.Save(file)
                  ' Clearing first ensures the assertions read the reloaded form, not the one just
                  ' saved.
                  Context.Formular = Nothing

                  Assert.True(fx.Form.Formular_Open(file))
                  AssertFormIntact(Context.Formular)
                  ' The reopened form remembers the file it came from as its save path.
                  Assert.Equal(file, Context.Formular.SavePath)
               Next
               ' .fmpz is the zip container: the XML and the background image are its entries.
               Using zip = ZipFile.OpenRead(Path.Combine(tmp, "Formular.fmpz"))
                  Assert.True(zip.Entries.Count >= 2)
               End Using
            End Sub)
   End Sub

   <Fact>
   Public Sub FormPrintingTwoPagesPerConfirmation_IsSavedAndOpenedWithThatSetting()
      fx.Ui(Sub()
               MakeForm()
               ' Only this one flag is set, so the round trip shows that this exact flag survives
               ' saving as .fmpx.
               Context.Formular.Flags(FormularProject.FormularProjectFlags.PrintPagesIndividuallyEveryTwoPagesOnly) = True
               Dim file = Path.Combine(tmp, "Zweiseitig.fmpx")
               Context.Formular.Save(file)
               Context.Formular = Nothing

               Assert.True(fx.Form.Formular_Open(file))
               Assert.True(Context.Formular.Flags(FormularProject.FormularProjectFlags.PrintPagesIndividuallyEveryTwoPagesOnly))
            End Sub)
   End Sub

   <Fact>
   Public Sub ExternalChangeOfTheOpenFile_IsReportedOnce_OwnSaveIsNot()
      fx.Ui(Sub()
               MakeForm()
               Dim file = Path.Combine(tmp, "Beobachtet.fmpx")
               Context.Formular.Save(file)
               ' PopFileSourceChanged reports an outside change once and then clears it, so right
               ' after the program's own save it must be False.
               Assert.False(Context.Formular.PopFileSourceChanged())
               ' Waits just over a second so the next write has a clearly later timestamp; a
               ' second save by the program must still not count as an outside change.
               Threading.Thread.Sleep(1100)
               Context.Formular.Save(file)
               Assert.False(Context.Formular.PopFileSourceChanged())

               Threading.Thread.Sleep(1100)
               ' Setting the write time directly, outside the form, is the external change. The
               ' first pop reports it, and the second returns False because the first consumed it.
               IO.File.SetLastWriteTimeUtc(file, DateTime.UtcNow)
               Assert.True(Context.Formular.PopFileSourceChanged())
               Assert.False(Context.Formular.PopFileSourceChanged())
            End Sub)
   End Sub

#Region "FMP (old binary format)"
   ''' <summary>
   ''' The attribute lists of an old control, serialized under the type name the old program used
   ''' (FormPrinter.SelectableControlPanel+SerializeableCopyAttributes).
   ''' </summary>
   <Serializable>
   Private Class OldCopyAttributes
      Implements ISerializable
      ''' <summary>
      ''' Both lists are written unchanged, under the member names the old reader looks up.
      ''' </summary>
      Private ReadOnly general, special As List(Of Object)
      Public Sub New(general As List(Of Object), special As List(Of Object))
         Me.general = general
         Me.special = special
      End Sub
      Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
         ' Overriding AssemblyName and FullTypeName makes BinaryFormatter store the old program's
         ' type identity instead of this private test class, so the loader meets the type it
         ' knows.
         info.AssemblyName = "FormPrinter, Version=1.1.0.0, Culture=neutral, PublicKeyToken=null"
         info.FullTypeName = "FormPrinter.SelectableControlPanel+SerializeableCopyAttributes"
         info.AddValue("_GeneralProperties", general)
         info.AddValue("_SpecialProperties", special)
      End Sub
   End Class

   ''' <summary>Writes a .fmp of version 1.0: A4, a template image and one label "Kundennummer".</summary>
   Private Shared Sub WriteFmp(file As String, Optional firstObject As Object = "Altes Formular")
      ' BinaryFormatter writes each Serialize call as its own record in the stream. The order and
      ' count of the calls below therefore are the layout of the old file.
      Dim bf As New BinaryFormatter()
      Using fs = IO.File.Create(file)
         ' The first record is normally the form name. Passing another object lets a test put a
         ' type the format does not allow at the very start.
         bf.Serialize(fs, firstObject)                                    ' Formularname
         ' PaperSize counts in hundredths of an inch, so 827 by 1169 is A4.
         bf.Serialize(fs, New Drawing.Printing.PaperSize("A4", 827, 1169))        ' Papierformat
         bf.Serialize(fs, False)                                          ' Querformat
         Using template As New Bitmap(83, 117)
            bf.Serialize(fs, template)                                    ' Vorlage
         End Using
         bf.Serialize(fs, True)                                           ' Vorlage vorhanden
         bf.Serialize(fs, HorizontalAlignment.Left)                       ' Textausrichtung
         bf.Serialize(fs, New Font("Arial", 10))                          ' Formulartext
         ' The count of 1 means exactly one type record and one attribute record follow.
         bf.Serialize(fs, 1)                                              ' Anzahl Controls
         bf.Serialize(fs, GetType(Label))
         ' The general list holds the label's position, size and text among other values. The open
         ' test expects the label text to come from here.
         bf.Serialize(fs, New OldCopyAttributes(
            New List(Of Object) From {New Point(100, 120), New Size(150, 20), "Kundennummer", New Size(0, 0), New Size(0, 0),
                                      0, New Font("Arial", 10), 0, 0, Color.Black},
            New List(Of Object) From {0}))
         bf.Serialize(fs, True)                                           ' mit Schablone drucken
         bf.Serialize(fs, False)                                          ' ab Hardmargin
         bf.Serialize(fs, New Version("1.0"))                             ' Dateiversion
      End Using
   End Sub

   <Fact>
   Public Sub OldFmpFile_IsConvertedOnOpen()
      Dim file = Path.Combine(tmp, "Alt.fmp")
      WriteFmp(file)
      fx.Ui(Sub()
               ' Opening must convert the old file into a normal form. The label keeps its text,
               ' and the template image, the only image written, ends up as the page background.
               Assert.True(fx.Form.Formular_Open(file))
               Assert.Equal("Kundennummer", Context.Formular.SelControls.OfType(Of SelLabel)().Single().Text)
               Assert.NotNull(Context.Formular.Pages(0).BackgroundImage)
            End Sub)
   End Sub

   <Fact>
   Public Sub FmpWithATypeOutsideTheFormat_IsRefusedAsInvalidData()
      Dim file = Path.Combine(tmp, "Fremd.fmp")
      ' A Hashtable as the first record is outside the format, so Load must refuse it instead of
      ' deserializing on.
      WriteFmp(file, New Hashtable From {{"a", 1}})
      fx.Ui(Sub()
               ' Load is called directly so the exception and its Reason can be examined; Dispose
               ' runs only if loading succeeds.
               Dim ex = Assert.Throws(Of FormularLoadException)(Sub() FormularProject.Load(file, Context.LicenseManager, New FormularAttributes).Dispose())
               Assert.Equal(LoadExceptionReason.InvalidData, ex.Reason)
            End Sub)
   End Sub
#End Region

   <Fact>
   Public Sub CorruptFile_TakesTheLoadErrorPath_AndLeavesNoForm()
      Dim file = Path.Combine(tmp, "Kaputt.fmpx")
      ' Plain text under the .fmpx extension cannot be read as a form.
      IO.File.WriteAllText(file, "kein Formular")
      fx.Ui(Sub()
               Context.Formular = Nothing
               Assert.False(fx.Form.Formular_Open(file))
               ' After the failed open Context holds no form. The form is cleared first so a
               ' leftover form cannot mask a wrong result.
               Assert.Null(Context.Formular)
            End Sub)
   End Sub

   <Fact>
   Public Sub FormFromTheWeb_IsDownloadedUnzippedAndOpened()
      ' The local HTTP server hands out files from this folder.
      Dim served = Path.Combine(tmp, "served")
      Directory.CreateDirectory(served)
      fx.Ui(Sub()
               MakeForm()
               ' The form is saved on the UI thread and zipped afterwards off it. The download
               ' therefore has to unpack the zip to reach Web.fmpx.
               Context.Formular.Save(Path.Combine(tmp, "Web.fmpx"))
               Context.Formular = Nothing
            End Sub)
      Using zip = ZipFile.Open(Path.Combine(served, "Web.zip"), ZipArchiveMode.Create)
         zip.CreateEntryFromFile(Path.Combine(tmp, "Web.fmpx"), "Web.fmpx")
      End Using

      Using server As New FormServerStandIn(FreePort(), served)
         ' The link of a campaign page, as the ad window hands it on.
         Dim service As New OpenFormularServiceImpl(fx.Form, New HttpClientFactory(Context.Config))
         ' The link uses the same key=value query form the ad window passes on, and its url points
         ' at the zip on the local server.
         Dim link = App.Core.Advertising.ApplicationLinkClickEventArgs.Parse("command=1&closeAdvertisingWindow=1&url=" & server.FormsUrl & "Web.zip")
         Dim viewModel As New App.Core.Advertising.HtmlAdvertisingViewModel(service, Context.Interactions)
         ' Waits up to 30 seconds for download, unzip and open. The wait sits inside the Using, so
         ' the server stays up the whole time.
         viewModel.HandleApplicationEvent(link).Wait(TimeSpan.FromSeconds(30))
      End Using

      fx.Ui(Sub()
               AssertFormIntact(Context.Formular)
               ' The opened file is the unpacked .fmpx, placed under a Downloads folder.
               Assert.EndsWith("Web.fmpx", Context.Formular.SavePath)
               Assert.Contains("Downloads", Context.Formular.SavePath)
            End Sub)
   End Sub

   Private Shared Function FreePort() As Integer
      ' Port 0 lets the system pick a free loopback port. The listener is stopped at once so the
      ' server can bind that port.
      Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
      l.Start()
      Dim port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
      l.Stop()
      Return port
   End Function
End Class
