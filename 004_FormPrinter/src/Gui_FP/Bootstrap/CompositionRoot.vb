Imports System.Reflection
Imports Autofac
Imports Autofac.Builder

Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.License
Imports FormPrinter.App.Core.Advertising
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Print
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports FormPrinter.Gui_FP.GuiLogic

Namespace Gui_FP.Bootstrap

    ''' <summary>
    ''' Builds the Autofac container. Custom registrations come after the convention scans, and
    ''' Autofac uses the last registration of a service as the default, so custom ones win.
    ''' </summary>
    Public Class CompositionRoot
        ''' <summary>
        ''' Registers all components of the application assemblies and builds the container.
        ''' </summary>
        Public Shared Function Load(mainForm As MainWorkspaceForm) As IContainer
            Dim builder = New ContainerBuilder
            ' E.g. OpenFormularServiceImpl maps to IOpenFormularService. Every public concrete
            ' class also registers as itself, except MainWorkspaceForm, which is added as the
            ' given instance.
            With builder
                ' Exact simple assembly names; any name that cannot be found aborts the build with
                ' InvalidOperationException.
                Dim assemblies = GetAssembliesByName({"FormPrinter", "AppWorkspace", "FormPrinter.App.Common", "UndoRedo"})

                ' Components which implement an interface named "I" & their own name
                .RegisterAssemblyTypes(assemblies).
                    Where(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso t.GetInterfaces().Any(Function(i) i.Name = "I" & t.Name)).
                    As(Function(t) t.GetInterfaces().Single(Function(i) i.Name = "I" & t.Name))

                ' components which implements an interface and ends with "Impl"                    
                .RegisterAssemblyTypes(assemblies).
                    Where(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso t.GetInterfaces().Any(Function(i) t.Name.EndsWith("Impl") AndAlso i.Name = "I" & t.Name.Substring(0, t.Name.Length - 4))).
                    As(Function(t) t.GetInterfaces().Single(Function(i) i.Name = "I" & t.Name.Substring(0, t.Name.Length - 4)))

                ' Public classes, except the main form
                .RegisterAssemblyTypes(assemblies).Where(
                    Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso t.IsVisible).Where(
                    Function(t) t.Name <> "MainWorkspaceForm")

                ' custom registrations
                CustomRegistrations(builder, mainForm)
            End With


            Dim container = builder.Build()
            ' Can only run after Build, because the link is made on resolved instances.
            ResolveCircularProperties(container)
            Return container
        End Function

        Private Shared Sub ResolveCircularProperties(container As IContainer)
            ' Circular Dependencies not possible with constructor injection
            ' Resolve this cirular dependency manually
            Dim editionBasedLicenseManager = container.Resolve(Of EditionBasedLicenseManager)
            Dim testFeatureInDemoModusAdapter = container.Resolve(Of TestFeatureInDemoModusAdapter)
            ' The assignment reaches every consumer only because both types are single instances.
            editionBasedLicenseManager.PromotionAction = AddressOf testFeatureInDemoModusAdapter.ShowPromotionFor
        End Sub


        Private Shared Sub CustomRegistrations(builder As ContainerBuilder, mainForm As MainWorkspaceForm)
            With builder
                ' known interface implementation                
                .RegisterType(Of MsgBoxInteractions).As(Of IUserInteractions).SingleInstance()

                ' SingleInstance is required so the adapter wired in ResolveCircularProperties is
                ' the one injected everywhere.
                .RegisterType(Of TestFeatureInDemoModusAdapter).SingleInstance()
                .RegisterType(Of PaperSizeService)().SingleInstance()


                ' register Identificators
                .RegisterTypes(
                    GetType(DriveIdentificator),
                    GetType(MacIdentificator),
                    GetType(ProcessorIdentificator)).
                    Named(Of IMachineIdentificator)("MachineIdentificator").
                    SingleInstance()

                ' IMachineIdentificator is decorated with IdentificatorCacheDecorator
                .RegisterDecorator(Of IMachineIdentificator)(
                    Function(identificator) New IdentificatorCacheDecorator(identificator),
                    fromKey:="MachineIdentificator")


                ' Register a licence loader which can load the license from resources (FPLX or FPL) 
                .RegisterTypes(
                    GetType(FplxLoaderForSingleUserLicense)).
                    As(Of IFplxLicenseLoader).
                    SingleInstance()

                ' File based LicenseManager
                .RegisterTypes(
                    GetType(LicenseLoaderFplx),
                    GetType(LicenseLoaderFpl),
                    GetType(LicenseLoaderDemo)).
                    As(Of ILicenseLoader).
                    SingleInstance()

                ' No SingleInstance, so each resolve creates a new hook.
                .RegisterTypes(GetType(PostLoadLicenseHookForDemoLicense)).
                    As(Of IPostLoadLicenseHook)

                ' EditionBasedLicenseManager will be decorated by CompanySpecificFeaturesLicenseManagerDecorator,
                ' else, the decorator will trigger an Stackoverflow in the di Logic 
                .RegisterInstance(New EditionBasedLicenseManager(Editions.AllEditions, New FreeLicense()))
                ' The decorator takes the concrete instance registered above. Only the decorator
                ' is exposed as ILicenseManager.
                .Register(Of CompanySpecificFeaturesLicenseManagerDecorator)(
                    Function(c) New CompanySpecificFeaturesLicenseManagerDecorator(c.Resolve(Of EditionBasedLicenseManager), c.Resolve(Of Settings))).As(Of ILicenseManager)

                .RegisterType(Of DisplayAdvertisingTrigger)()
                .RegisterType(Of OpenFormularServiceImpl).As(Of IOpenFormularService).SingleInstance()

                ' MainWorkspaceForm resolves to the instance registered below; lambdas run at
                ' resolve time, so registration order does not matter here.
                .Register(Of HtmlAdvertisingViewModel)(Function(c) HtmlAdvertisingViewModel.CreateWithDefaultView(c.Resolve(Of IOpenFormularService), c.Resolve(Of IUserInteractions), c.Resolve(Of MainWorkspaceForm))).As(Of IHtmlAdvertisingDisplayService)

                ' Application State
                .Register(Function(c) mainForm).AsSelf().SingleInstance()

                ' COMPOSITION ROOT: configuration from cmd config file
                .RegisterInstance(Context.Config)

                ' configuration settings
                .RegisterType(Of HttpClientFactory).SingleInstance()
            End With
        End Sub

        ''' <summary>
        ''' Keeps input order. Already loaded assemblies are reused, and only missing ones are
        ''' loaded by name.
        ''' </summary>
        Private Shared Function GetAssembliesByName(assemblyNames As IEnumerable(Of String)) As Assembly()
            Dim appDomainAssemblies() = AppDomain.CurrentDomain.GetAssemblies()
            Dim assemblies = New List(Of Assembly)()

            For Each name As String In assemblyNames
                ' If several loaded assemblies share the name, the first one wins.
                Dim foundAssembly As Assembly = appDomainAssemblies.FirstOrDefault(Function(a) a.GetName().Name = name)

                ' Not loaded yet: load it by name.
                If foundAssembly Is Nothing Then
                    Try
                        foundAssembly = Assembly.Load(name)
                    Catch ex As Exception
                        Throw New InvalidOperationException($"Die DLL mit den Namen {name} konnte nicht gefunden werden")
                    End Try
                End If

                assemblies.Add(foundAssembly)
            Next

            Return assemblies.ToArray()
        End Function

        Private Shared Sub RegisterAll(Of T)(builder As ContainerBuilder, instances As IEnumerable(Of T))
            For Each instance In instances
                ' Copied per iteration so each registration returns its own instance.
                Dim locClosure = instance
                builder.Register(Function(c) locClosure).[As](Of T)()
            Next
        End Sub

    End Class

End Namespace
