' Sets up the application's startup as three dependency graphs of named actions, which the
' constructor builds and exposes as DependencyTaskRunner fields: work before the main window is
' visible, work after it is visible, and background work. The actions share state through the
' instance fields container and MainForm and through the global Context. A task that reads one of
' these must therefore be declared After the task that sets it: mainFormCreate sets MainForm,
' registerIoC_Container sets container, and later steps publish container-built services into
' Context. Dependencies are named by string, so renaming a task means renaming it in every After
' list. Many tasks are marked SkipOnFailure and catch or log their own exceptions, while the
' license step can end the whole process.
Imports System.IO
Imports System.Web
Imports log4net
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports FormPrinter.Gui_FP.Gui.Theme.Global
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.DependencyTasks
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Print
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Bootstrap

Namespace Gui_FP.Bootstrap

    Public Class StartupTasks

        ''' <summary>
        ''' Only _registerIoCContainer sets this, so it is Nothing until then. The before-GUI
        ''' actions that resolve from it are declared After registerIoC_Container for that reason.
        ''' </summary>
        Private container As Autofac.IContainer
        ''' <summary>
        ''' Set by mainFormCreate. registerIoC_Container, setMainFormAsOwnerForm and the update
        ''' check all read it, so they need that task to have run first.
        ''' </summary>
        Public Property MainForm As MainWorkspaceForm
        Private ReadOnly logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "StartupTasks")

        ''' <summary>
        ''' The constructor only builds these runners. Running them is left to whoever holds this
        ''' instance.
        ''' </summary>
        Public StartupTasksBeforeGuiVisible As DependencyTaskRunner
        Public StartupTasksAfterGuiVisible As DependencyTaskRunner
        Public StartupTasksBackground As DependencyTaskRunner


        Private Shared ReadOnly InitializeEncodings As New Action(Sub()

                                                                  End Sub)

        ''' <summary>
        ''' It is Public and Shared, so it can be called without an instance. In the before-GUI
        ''' graph it waits for the security and encoding steps.
        ''' </summary>
        Public Shared ReadOnly InitializeLogger As New Action(Sub()
                                                                  Try
                                                                      ' Removes the previous run's log before log4net
                                                                      ' opens it. If the file is locked or cannot be
                                                                      ' deleted, the error is ignored and the existing
                                                                      ' file stays.
                                                                      File.Delete(Context.LogFile)
                                                                  Catch ex As Exception
                                                                  End Try

                                                                  Dim repo = log4net.LogManager.GetRepository(GetType(Context).Assembly) ' the repository the loggers of the program use
                                                                  Dim logFileConfig As String = "log4net.config"
                                                                  ' log4net.config is a relative path, so FileInfo
                                                                  ' resolves it against the process's current
                                                                  ' directory.
                                                                  log4net.Config.XmlConfigurator.Configure(repo, New IO.FileInfo(logFileConfig))

                                                                  Dim props = GlobalContext.Properties
                                                                  props("Application") = Context.AppName   ' Generic Logger not available
                                                                  props("Version") = Context.AppVersion.ToString(4)
                                                                  ' These properties hold objects, not strings.
                                                                  ' log4net calls their ToString when it renders an
                                                                  ' event, so edition and demo state are read for each
                                                                  ' log event and show the fallback text until the
                                                                  ' license manager exists.
                                                                  props("Edition") = New EditionActiveLogProperty()
                                                                  props("Demo") = New IsDemoLicenseActiveLogProperty()

                                                                  props("ProjectPath") = "C:\Users\mustermann\Dropbox\FormPrinter\Programieren\FormPrinter"

                                                                  LogManager.GetLogger(GetType(Context).Assembly, "Initialization")
                                                              End Sub)


        Public Shared ReadOnly InitializeSecurityLayer As New Action(Sub()
                                                                         ' ORs TLS 1.1 and 1.2 into the protocols that are
                                                                         ' already enabled, rather than replacing them.
                                                                         Net.ServicePointManager.SecurityProtocol = Net.ServicePointManager.SecurityProtocol Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
                                                                     End Sub)

        ''' <summary>
        ''' Needs a built container, which is why initializeGlobalContext runs After
        ''' registerIoC_Container. initializePaperSizeCache later reads the PaperSizeService
        ''' published here.
        ''' </summary>
        Private ReadOnly resolveGlobalContextIndependendInstances As New Action(Sub()
                                                                                    Context.HttpClientFactory = container.Resolve(Of IHttpClientFactory)
                                                                                    Context.PaperSizeService = container.Resolve(Of PaperSizeService)
                                                                                End Sub)

        Private ReadOnly setMainFormAsOwnerForm As New Action(Sub()
                                                                  ' Needs both MainForm and container, which is why
                                                                  ' setMainFormAsOwnerForm depends on mainFormCreate
                                                                  ' and registerIoC_Container.
                                                                  container.Resolve(Of TestFeatureInDemoModusAdapter).OwnerWindow = MainForm
                                                                  MainForm.LicenseActivationService = container.Resolve(Of FplxLicenseActivationService)
                                                              End Sub)

        Private ReadOnly initializeLicenseManager As New Action(
        Sub()
            Dim licenseBootstrapper As LicenseBootstrapper = container.Resolve(Of LicenseBootstrapper)
            ' If the license cannot be loaded, End stops the whole process at once and no later
            ' task runs. Context.LicenseManager is only assigned when loading succeeds.
            If Not licenseBootstrapper.LoadLicense Then End
            Context.LicenseManager = container.Resolve(Of ILicenseManager)
            Context.SelControlTypeMapping = container.Resolve(Of SelControlTypeMapping)
        End Sub)

        Private ReadOnly loadConfigAndConfigureErrorReporting As New Action(
            Sub()
                Dim config = Context.Config
                ' The flag is read after Load, so the error-reporting setting reflects the loaded
                ' configuration.
                config.Load()
                Context.LogConfigurator.SetSendNonCriticalErrorReports(config(Settings.FlagProperties.SendImplizitErrorReport))
            End Sub)

        Private ReadOnly _registerIoCContainer As New Action(
        Sub()
            ' CompositionRoot receives the form, which is why this task depends on mainFormCreate.
            container = CompositionRoot.Load(MainForm)
        End Sub)


        Private ReadOnly deleteUnusedTmpFiles As New Action(Sub()
                                                                Try
                                                                    Context.TmpFileManagerInstance.ReleaseUnusedTmpFiles(False)
                                                                Catch ex As Exception
                                                                    logger.Warn("Fehler beim freigeben der unused TmpFiles. Task wird übersprungen.", ex)
                                                                End Try
                                                            End Sub)

        Private ReadOnly mainFormCreate As New Action(
            Sub()
                ' The form receives this StartupTasks instance. Creating it and calling
                ' InitializeComponentsPublic are STA-only because WinForms controls need a
                ' single-threaded apartment.
                MainForm = New MainWorkspaceForm(Me)
                Context.MainForm = MainForm
            End Sub)

        Private ReadOnly mainFormInitializeComponents As New Action(Sub() MainForm.InitializeComponentsPublic())


        Private ReadOnly initializeAdvertising As New Action(
            Sub()
                Try
                    ' Autofac's TypedParameter supplies MainForm to a constructor parameter of
                    ' type Form when the trigger is resolved. The resolved object is not kept
                    ' here, and any failure is ignored.
                    Dim parameterMainForm As New Autofac.TypedParameter(GetType(Form), MainForm)
                    container.Resolve(Of Gui.FPWindows.DisplayAdvertisingTrigger)(parameterMainForm)
                Catch ex As Exception
                End Try
            End Sub)

        Private ReadOnly initializeStyleManagement As New Action(
            Sub()
                ' The handler is attached before the first style lookup. That way a later SkinKey
                ' change still applies a style even if the initial lookup throws, in which case
                ' only RefreshTargets runs.
                AddHandler Context.Config.PropertyChanged, Sub(sender, e) If e.PropertyName = NameOf(Context.Config.SkinKey) Then Style.CurrentStyle = Style.GetStyleBySkinKey(Context.Config.SkinKey)
                Try
                    Style.CurrentStyle = Style.GetStyleBySkinKey(Context.Config.SkinKey)
                Catch ex As Exception
                    Style.RefreshTargets()
                End Try
            End Sub)


        Private ReadOnly checkFpIsUpdated As New Action(Sub()
                                                            Try
                                                                Gui.FPWindows.Updates.CheckIfProgrammUpdated()
                                                            Catch ex As Exception
                                                                logger.Error("Überprüfung der aktualisierten Version nicht erfolgreich", ex)
                                                            End Try
                                                        End Sub)

        Private ReadOnly checkForFormPrinterUpdates As New Action(Sub()
                                                                      Try
                                                                          If Context.Config.UpdateSettings.AutoCheckUpdate AndAlso Gui.FPWindows.Updates.ShouldSearchForUpdates() Then
                                                                              ' This runs on a background runner thread. It waits
                                                                              ' one second, then uses Invoke to show the update
                                                                              ' check on the thread that owns MainForm, and Invoke
                                                                              ' blocks until that call returns.
                                                                              System.Threading.Thread.Sleep(1000)

                                                                              MainForm.Invoke(Sub() Gui.FPWindows.Updates.CheckForNewUpdates(MainForm, False, False))
                                                                          End If
                                                                      Catch ex As Exception
                                                                          logger.Info("Suche nach Updates nicht erfolgreich", ex)
                                                                      End Try
                                                                  End Sub)


        Private ReadOnly deleteLocalTmpFiles As New Action(Sub()
                                                               ' Cleanup is skipped unless exactly one program
                                                               ' process is counted, so tmp files belonging to
                                                               ' another running instance are left alone. "tmp" is
                                                               ' relative to the current directory, and each file
                                                               ' that cannot be deleted is skipped on its own.
                                                               If Context.GetFormPrinterProcessCount() <> 1 Then Exit Sub
                                                               If Directory.Exists("tmp") Then
                                                                   For Each f As String In Directory.GetFiles("tmp")
                                                                       Try
                                                                           File.Delete(f)
                                                                       Catch ex As Exception
                                                                       End Try
                                                                   Next
                                                               End If
                                                           End Sub)

        Private ReadOnly initializePaperSizeCache As New Action(
            Sub()
                Try
                    ' The property is read only for its effect inside PaperSizeService. The value
                    ' is discarded, and a failure is logged at Info level.
                    Dim unused = Context.PaperSizeService.AllSystemPaperSizes
                Catch ex As Exception
                    logger.Info("Fehler beim Laden von AllSystemPaperSizes", ex)
                End Try
            End Sub)

        ''' <summary>
        ''' The constructor only builds the three runners; no task runs here.
        ''' </summary>
        Public Sub New()
            InitializeTasksBeforeGuiVisible()
            InitializeTasksAfterGuiVisible()
            InitializeBackgroundTasks()
        End Sub

        Private Sub InitializeTasksBeforeGuiVisible()
            Dim builder = New DependencyTaskBuilder()

            ' After lists refer to tasks by the first argument of Perform. For example, loadConfig
            ' is registered under a literal rather than NameOf, so every reference must use
            ' exactly that string.
            builder.Perform(NameOf(mainFormCreate), mainFormCreate).StaThreadOnly()
            builder.Perform(NameOf(mainFormInitializeComponents), mainFormInitializeComponents).StaThreadOnly().After(NameOf(mainFormCreate))

            ' Waits for loadConfig because it reads Context.Config.SkinKey and subscribes to
            ' Config's PropertyChanged.
            builder.Perform(NameOf(initializeStyleManagement), initializeStyleManagement).After(NameOf(mainFormInitializeComponents), "loadConfig").StaThreadOnly().SkipOnFailure()
            builder.Perform("initializeEncodings", InitializeEncodings).SkipOnFailure()
            builder.Perform("initializeSecurityLayer", InitializeSecurityLayer).SkipOnFailure()
            ' Unlike the two steps it waits for, initializeLogger is not marked SkipOnFailure.
            builder.Perform("initializeLogger", InitializeLogger).After("initializeSecurityLayer", "initializeEncodings")
            builder.Perform(NameOf(deleteLocalTmpFiles), deleteLocalTmpFiles).After("initializeLogger").SkipOnFailure()
            builder.Perform("registerIoC_Container", _registerIoCContainer).After("initializeLogger", "mainFormCreate")
            ' Waiting for deleteLocalTmpFiles also places this step after initializeLogger. The
            ' resulting chain is: security and encodings, then logger, then tmp cleanup, then
            ' loadConfig.
            builder.Perform("loadConfig", loadConfigAndConfigureErrorReporting).After("deleteLocalTmpFiles").SkipOnFailure()
            builder.Perform("initializeGlobalContext", resolveGlobalContextIndependendInstances).After("registerIoC_Container", "loadConfig")
            ' License loading needs the container and the config, and it may end the process. See
            ' initializeLicenseManager. Its dialogs (demo notification, activation) await on the GUI thread.
            builder.Perform("initializeLicenseManager", initializeLicenseManager).After("registerIoC_Container", "loadConfig").StaThreadOnly()
            builder.Perform("setMainFormAsOwnerForm", setMainFormAsOwnerForm).After("registerIoC_Container", "mainFormCreate")
            ' Up to three ready tasks run at once. mainFormCreate, initializeEncodings and
            ' initializeSecurityLayer have no predecessors, so they can start together.
            StartupTasksBeforeGuiVisible = builder.GetRunnerWithMaxThreadCount(3)
        End Sub

        Private Sub InitializeTasksAfterGuiVisible()
            Dim builder = New DependencyTaskBuilder()
            builder.Perform(NameOf(checkFpIsUpdated), checkFpIsUpdated).SkipOnFailure()
            ' The single task here needs only one thread.
            StartupTasksAfterGuiVisible = builder.GetRunnerWithMaxThreadCount(1)
        End Sub

        Private Sub InitializeBackgroundTasks()
            Dim builder = New DependencyTaskBuilder()
            builder.Perform(NameOf(checkForFormPrinterUpdates), checkForFormPrinterUpdates).SkipOnFailure()
            builder.Perform(NameOf(initializePaperSizeCache), initializePaperSizeCache).SkipOnFailure()
            builder.Perform(NameOf(deleteUnusedTmpFiles), deleteUnusedTmpFiles).SkipOnFailure()
            builder.Perform(NameOf(initializeAdvertising), initializeAdvertising).SkipOnFailure()
            ' The four background tasks have no dependencies among themselves and all skip on
            ' failure. At most two of them run at a time.
            StartupTasksBackground = builder.GetRunnerWithMaxThreadCount(2)
        End Sub

        ' ReSharper disable once ClassNeverInstantiated.Local
        Private Class EditionActiveLogProperty
            ''' <summary>
            ''' Context.LicenseManager is Nothing until initializeLicenseManager has run. The
            ''' resulting exception becomes the fallback text instead of breaking the log call.
            ''' </summary>
            Public Overrides Function ToString() As String
                Try
                    Return Context.LicenseManager.EditionName
                Catch ex As Exception
                    Return "Unbekannt / nicht initialisiert"
                End Try
            End Function
        End Class

        ' ReSharper disable once ClassNeverInstantiated.Local
        Private Class IsDemoLicenseActiveLogProperty
            Public Overrides Function ToString() As String
                Try
                    ' The Boolean IsDemo becomes text through the implicit conversion to the
                    ' String return type.
                    Return Context.LicenseManager.License.IsDemo
                Catch ex As Exception
                    Return "Unbekannt / nicht initialisiert"
                End Try
            End Function
        End Class

    End Class

End Namespace
