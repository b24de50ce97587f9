' Tests the licence manager by edition, the demo mark on printed output, loading licence files at
' start, and the network paths for activation, update check and error reports against a local
' server. Each test gets its own EditionBasedLicenseManager, starting on the free licence, and a
' RecordingInteractions that keeps every message, so assertions read what the user would be told.
' Tests that need program-wide state replace Context.LicenseManager, Context.HttpClientFactory or
' the Weblinks URLs. The fields capture those values when the instance is built, and Dispose
' restores them and deletes the three licence files.
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Core.License
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports Stubs.Servers

''' <summary>
''' Licence (editions, demo, start-up loading), activation against the refusing stand-in licence
''' server, the update check against the update stand-in and error reports to the report stand-in.
''' The licence files are written to the program folder (as the program reads them) and removed
''' again, so the tests of this class run one after the other.
''' </summary>
Public Class LicenseTests
   Implements IDisposable

   Private ReadOnly config As New LicenseModulConfiguration()
   Private ReadOnly interactions As New RecordingInteractions()
   ''' <summary>
   ''' Starts on FreeLicense, so a fresh manager reports the Free edition.
   ''' </summary>
   Private ReadOnly manager As New EditionBasedLicenseManager(Editions.AllEditions, New FreeLicense())
   ' Program-wide state some tests set; given back afterwards for the other test classes.
   Private ReadOnly previousLicenseManager As ILicenseManager = Context.LicenseManager
   Private ReadOnly previousHttpClientFactory As App.Common.IOTools.IHttpClientFactory = Context.HttpClientFactory
   Private ReadOnly previousUrls As String() = {Weblinks.UrlApi, Weblinks.UrlUpdates, Weblinks.PHP_ReportError}

   Public Sub Dispose() Implements IDisposable.Dispose
      Context.LicenseManager = previousLicenseManager
      Context.HttpClientFactory = previousHttpClientFactory
      Weblinks.UrlApi = previousUrls(0)
      Weblinks.UrlUpdates = previousUrls(1)
      Weblinks.PHP_ReportError = previousUrls(2)
      ' Deleting a missing file is not an error for File.Delete, so all three paths are cleared
      ' whether a test wrote them or not.
      File.Delete(config.DemoLicensePath)
      File.Delete(config.FplxLicensePath)
      File.Delete(config.FplLicensePath)
   End Sub

#Region "Editions and features"
   <Fact>
   Public Sub FreeEdition_DeniesExport_AndOffersItAsDemoOfProfessional()
      Dim offered As New List(Of Feature)
      ' The manager calls PromotionAction when it can offer a denied feature. Here the action only
      ' records the feature, so the licence does not change.
      manager.PromotionAction = Sub(feature, licenseManager) offered.Add(feature)

      Assert.Equal("Free", manager.EditionName)
      Assert.False(manager.HasPermission(App.Core.License.Features.Export))
      ' Still denied because the action granted nothing, though Export was offered exactly once.
      Assert.False(manager.HasPermissionAfterPromotion(App.Core.License.Features.Export))
      Assert.Equal({App.Core.License.Features.Export}, offered)
      ' Sorting NeededEditions by Key and taking the first yields the needed edition with the
      ' smallest Key.
      Assert.Equal("Professional", manager.NeededEditions(App.Core.License.Features.Export).OrderBy(Function(e) e.Key).First().Name)
      Assert.Equal("Business", manager.NeededEditions(App.Core.License.Features.RemoteControl).OrderBy(Function(e) e.Key).First().Name)
   End Sub

   <Fact>
   Public Sub TryingAFeatureAsDemo_GrantsItWithTheDemoLicenseOfTheNeededEdition()
      ' As TestFeatureInDemoModus does when the user chooses to test.
      manager.PromotionAction = Sub(feature, licenseManager) licenseManager.SetLicense(DemoLicense.CreateForEdition(licenseManager.NeededEditions(feature).OrderBy(Function(e) e.Key).First()))

      Assert.True(manager.HasPermissionAfterPromotion(App.Core.License.Features.Export))
      Assert.True(manager.License.IsDemo)
      Assert.Equal("Professional", manager.EditionName)
   End Sub

   <Fact>
   Public Sub FeatureNotPromotedByTheEdition_IsNotOffered()
      Dim offered = False
      manager.SetLicense(DemoLicense.CreateForEdition(Editions.ProfessionalEdition))
      manager.PromotionAction = Sub(feature, licenseManager) offered = True

      ' Professional does not promote RemoteControl, so the action is never called even though it
      ' is set.
      Assert.False(manager.HasPermissionAfterPromotion(App.Core.License.Features.RemoteControl))
      Assert.False(offered)
   End Sub

   <Fact>
   Public Sub CompanyKey_GrantsDatabaseConnection_OnlyWithDataConnect()
      Dim settings = TestSettings()
      ' The decorator reads the key from the settings on every check, which is why changing the
      ' settings later takes effect at once.
      Dim decorated As New CompanySpecificFeaturesLicenseManagerDecorator(manager, settings)
      manager.SetLicense(DemoLicense.CreateForEdition(Editions.BusinessEdition))
      Assert.False(decorated.HasPermission(App.Core.License.Features.DatabaseConnection))

      settings.EnableFeaturesForCompanyKey = "Pelrebex"
      Assert.True(decorated.HasPermission(App.Core.License.Features.DatabaseConnection))
      ' The key adds only the database link, not every feature missing from Business.
      Assert.False(decorated.HasPermission(App.Core.License.Features.ConsecutiveRecordPrint))

      manager.SetLicense(DemoLicense.CreateForEdition(Editions.ProfessionalEdition))
      ' Without DataConnect, as in Professional, the key grants nothing.
      Assert.False(decorated.HasPermission(App.Core.License.Features.DatabaseConnection))
   End Sub

   <Fact>
   Public Sub DemoLicense_MarksTheOutput_FreeLicenseDoesNot()
      Assert.True(IsMarked(DemoLicense.CreateForEdition(Editions.ProfessionalEdition)))
      Assert.False(IsMarked(New FreeLicense()))
   End Sub

   ''' <summary>Renders an empty 200x200 page through the demo decorator of the output chains.</summary>
   Private Shared Function IsMarked(license As ILicense) As Boolean
      ' The page starts white and the inner renderer draws nothing, so any non-white pixel at
      ' (20,20) was drawn by the demo decorator.
      Using page As New Bitmap(200, 200), g = Graphics.FromImage(page)
         g.Clear(Color.White)
         Dim renderer As New DemoNotificationRenderer(Of TestPage)(New EmptyPageRenderer(), license)
         renderer.Perform(New TestPage(), New RenderGraphics(g))
         ' A point on the diagonal of the cross.
         Return page.GetPixel(20, 20).ToArgb() <> Color.White.ToArgb()
      End Using
   End Function

   Private Class TestPage
      Implements IDimensions
      ''' <summary>
      ''' Reports 200 by 200, matching the bitmap the output is drawn on.
      ''' </summary>
      Public ReadOnly Property Dimensions As USizeF Implements IDimensions.Dimensions
         Get
            Return New USizeF(200, 200)
         End Get
      End Property
   End Class

   ''' <summary>
   ''' Does nothing on every call, so only the decorator around it can change pixels.
   ''' </summary>
   Private Class EmptyPageRenderer
      Implements IChainTask(Of TestPage, IRenderable, VoidValue)
      Public Sub InitializePerform(allData As IEnumerable(Of TestPage)) Implements IChainTask(Of TestPage, IRenderable, VoidValue).InitializePerform
      End Sub
      Public Function Perform(data As TestPage, arg As IRenderable) As VoidValue Implements IChainTask(Of TestPage, IRenderable, VoidValue).Perform
         Return Nothing
      End Function
      Public Sub Close(success As Boolean) Implements IChainTask(Of TestPage, IRenderable, VoidValue).Close
      End Sub
   End Class
#End Region

#Region "Licence at start"
   ''' <summary>
   ''' Builds the loaders in the order fplx, fpl, demo, all reading the file paths of this
   ''' instance's config.
   ''' </summary>
   Private Function CreateBootstrapper() As LicenseBootstrapper
      ' The loaders as the composition root registers them (machine identification by MAC).
      Dim machineIdentification As New MachineIdentificationService({New MacIdentificator()})
      Dim loaders As ILicenseLoader() = {
         New LicenseLoaderFplx({New FplxLoaderForSingleUserLicense(machineIdentification, interactions)}, config),
         New LicenseLoaderFpl(config, machineIdentification, interactions),
         New LicenseLoaderDemo(config)}
      Return New LicenseBootstrapper(loaders, manager, interactions)
   End Function

   <Fact>
   Public Sub NoLicenseFile_RunsAsFree()
      ' With no licence file present, loading succeeds and the manager stays on the free licence
      ' without any message.
      Assert.True(CreateBootstrapper().LoadLicense())
      Assert.Equal("Free", manager.EditionName)
      Assert.False(manager.License.IsDemo)
      Assert.Empty(interactions.Messages)
   End Sub

   <Fact>
   Public Sub DemoXmlPastItsTenDays_Refuses()
      ' The start date is MaxLicenseDays + 1 days before today: with 10 days allowed it lies 11
      ' days back, one day past the end. Unspecified writes the date without a time zone.
      Dim startDate = XmlConvert.ToString(Date.Today.AddDays(-DemoLicense.MaxLicenseDays - 1), XmlDateTimeSerializationMode.Unspecified)
      File.WriteAllText(config.DemoLicensePath, $"<demo version=""1"" StartDate=""{startDate}""/>")

      ' The refused demo makes LoadLicense return False and leaves the manager on Free.
      Assert.False(CreateBootstrapper().LoadLicense())

      Assert.Contains("Der Testzeitraum ist abgelaufen", interactions.Messages.Single())
      Assert.False(manager.License.IsDemo)
      Assert.Equal("Free", manager.EditionName)
   End Sub

   <Fact>
   Public Sub DemoXmlNotMatchingTheSchema_Refuses()
      ' An edition attribute instead of version and StartDate does not fit the demo schema.
      File.WriteAllText(config.DemoLicensePath, "<demo edition=""1""/>")

      Assert.False(CreateBootstrapper().LoadLicense())
      Assert.Contains("ungültig oder beschädigt", interactions.Messages.Single())
   End Sub

   <Fact>
   Public Sub FplxWithoutValidSignature_Refuses()
      ' The verification element cannot match the data, so the fplx loader refuses the file.
      File.WriteAllText(config.FplxLicensePath, "<license><data><edition>2</edition></data><verification>AAAA</verification></license>")
      Dim startDate = XmlConvert.ToString(Date.Today.AddDays(-DemoLicense.MaxLicenseDays - 1), XmlDateTimeSerializationMode.Unspecified)
      File.WriteAllText(config.DemoLicensePath, $"<demo version=""1"" StartDate=""{startDate}""/>")

      Assert.False(CreateBootstrapper().LoadLicense())
      ' Single shows that the user sees exactly one message, even though the expired demo file is
      ' also present.
      Assert.Contains("ungültig oder beschädigt", interactions.Messages.Single())
      Assert.Equal("Free", manager.EditionName)
   End Sub
#End Region

#Region "Activation, updates, error reports against the stand-ins"
   ''' <summary>
   ''' The port is released again before use, so nothing listens on it unless a server binds it.
   ''' </summary>
   Private Shared Function FreePort() As Integer
      Dim listener As New TcpListener(IPAddress.Loopback, 0)
      listener.Start()
      Dim port = DirectCast(listener.LocalEndpoint, IPEndPoint).Port
      listener.Stop()
      Return port
   End Function

   Private Shared Function StartServer() As StubServer
      ' The server offers version 99.0.0, which the update test expects to see as newer. Error
      ' reports go to a fresh temp folder.
      Dim server As New StubServer(FreePort(), New Version(99, 0, 0), Path.Combine(Path.GetTempPath(), "FormPrinter.Tests.Reports", Guid.NewGuid().ToString()))
      server.Start()
      Return server
   End Function

   Private Shared Function TestSettings() As Settings
      ' Each call gets a new settings file, so tests neither share settings nor touch real ones.
      Return New Settings(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml"))
   End Function

   Private Function CreateActivationService() As FplxLicenseActivationService
      Dim machineIdentification As New MachineIdentificationService({New MacIdentificator()})
      Return New FplxLicenseActivationService(
         New FplxLicenseFetchService(New HttpClientFactory(TestSettings()), machineIdentification),
         New LicenseLoaderFplx({New FplxLoaderForSingleUserLicense(machineIdentification, interactions)}, config),
         manager, interactions)
   End Function

   <Fact>
   Public Async Function Activation_AgainstTheRefusingServer_ReportsTheRefusal() As Task
      Using server = StartServer()
         Weblinks.UrlApi = server.BaseUrl & "api"

         ' The service fetches from UrlApi, which now points at the local server that refuses the
         ' key.
         Dim license = Await CreateActivationService().ActivateLicenseAsync("123-456-789")

         Assert.Null(license)
         ' The server's refusal text reaches the user unchanged, and no licence file is written.
         Assert.Equal(LicenseServerStandIn.RefusalText, interactions.Messages.Single())
         Assert.Equal("Free", manager.EditionName)
         Assert.False(File.Exists(config.FplxLicensePath))
      End Using
   End Function

   <Fact>
   Public Async Function Activation_WithoutServer_ReportsTheNetworkError() As Task
      ' A port just freed has no listener, so the connection fails.
      Weblinks.UrlApi = $"http://127.0.0.1:{FreePort()}/api"

      Dim license = Await CreateActivationService().ActivateLicenseAsync("123-456-789")

      Assert.Null(license)
      Assert.Contains("Aktivierungsserver konnte nicht erreicht werden", interactions.Messages.Single())
   End Function

   <Fact>
   Public Sub UpdateCheck_ShowsTheNewerVersionOfTheServer()
      Using server = StartServer()
         Weblinks.UrlUpdates = server.BaseUrl & "updates/"
         ' Updates is expected to use the licence manager and HTTP factory from Context, so both
         ' are set here and restored in Dispose.
         Context.LicenseManager = manager
         Context.HttpClientFactory = New HttpClientFactory(TestSettings())

         Using updates As New Updates()
            ' Without owner the dialog is prepared but not shown.
            Assert.True(updates.CheckForNewUpdates(Nothing, False, False))
            ' The heading label, found by name, shows the version the server offered.
            Assert.Contains("Version 99.0.0", updates.Controls.Find("L_Überschrift", True).Single().Text)
         End Using
      End Using
   End Sub

   <Fact>
   Public Sub CriticalErrorReport_ReachesTheReportReceiver()
      Using server = StartServer()
         Weblinks.PHP_ReportError = server.BaseUrl & "report/error"
         Context.LicenseManager = manager
         ' The appender as log4net.config sets it up (<target value="Network"/>); the crash handler logs FATAL "AppCrash".
         Dim appender As New ErrorReportAppender With {.Target = "Network"}
         ' ActivateOptions applies the Target setting before any event is appended.
         appender.ActivateOptions()
         Try
            appender.DoAppend(New log4net.Core.LoggingEvent(GetType(LicenseTests), Nothing, "AppCrash", log4net.Core.Level.Fatal, "AppCrash", New InvalidOperationException("Testfehler")))
         Finally
            ' Sets the static ErrorReport target to one that sends nothing, so later tests send no
            ' reports.
            ErrorReport.ReportTarget = New NoReportTarget()
         End Try

         ' Single requires exactly one report file to have arrived.
         Dim report = XElement.Load(server.ReceivedReports.Single())
         Assert.Equal("0", report.@Edition)
         Assert.Contains("Testfehler", report.Element("Error").Element("ExceptionMessage").Value)
      End Using
   End Sub
#End Region

   ''' <summary>Records what the program tells the user.</summary>
   Private Class RecordingInteractions
      Implements IUserInteractions

      ''' <summary>
      ''' Every call adds its text here in order, and questions are answered False.
      ''' </summary>
      Public ReadOnly Messages As New List(Of String)

      Public Sub InformUser(msg As String, level As NotificationLevel) Implements IUserInteractions.InformUser
         Messages.Add(msg)
      End Sub

      Public Function InformUserWithAbort(msg As String, level As NotificationLevel) As Boolean Implements IUserInteractions.InformUserWithAbort
         Messages.Add(msg)
         Return True
      End Function

      Public Function AskUser(question As String, Optional level As NotificationLevel = NotificationLevel.Normal) As Boolean Implements IUserInteractions.AskUser
         Messages.Add(question)
         Return False
      End Function

      Public Function AskUserWithAbort(question As String, level As NotificationLevel) As Object Implements IUserInteractions.AskUserWithAbort
         Messages.Add(question)
         Return False
      End Function

      Public Sub RequestUserToRetry(msg As String, level As NotificationLevel) Implements IUserInteractions.RequestUserToRetry
         Messages.Add(msg)
      End Sub
   End Class
End Class
