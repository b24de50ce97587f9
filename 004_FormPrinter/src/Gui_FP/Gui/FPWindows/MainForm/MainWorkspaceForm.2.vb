' Constructor and startup wiring for the main workspace window. The constructor seeds the state
' shared by the other partial parts: a signaled close gate, empty per-page sets of auto-recognized
' controls, the cursor tool and the page-slider width limits. InitializeComponentsPublic then
' builds the controls and the page slider, and Initialize loads the thumbnail cache and hooks
' license changes to the UI.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.AutoRecognition
Imports FormPrinter.App.Core.Components
Imports FormPrinter.App.Core.Data
Imports FormPrinter.Gui_FP.Gui.DiaboxesFP.v_SaveQuery
Imports FormPrinter.My.Resources
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports FormPrinter.Gui_FP.Gui.Controls
Imports System.ComponentModel
Imports AppWorkspace.AdditionalControls
Imports AppWorkspace.AdditionalControls.Canvas.HelperForms.PageTwins
Imports AppWorkspace.AppWorkspace.Decorators.CanvasBg
Imports FormPrinter.App.Common.Utils.LinearAlgebra
Imports FormPrinter.App.Common.Utils.SystemUtils
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Bootstrap
Imports FormPrinter.Gui_FP.Gui.Diagbox_FP
Imports FormPrinter.Gui_FP.Gui.FPWindows.MiscTbForm
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports MoreLinq
Imports Log4NetExtensions.Log
Imports AppWorkspace


Namespace Gui_FP.Gui.FPWindows.MainForm
Partial Public NotInheritable Class MainWorkspaceForm
	Inherits System.Windows.Forms.Form
	Implements IDataConnectMappingTab

	Private _LicenseActivationService As FplxLicenseActivationService

	Public Property LicenseActivationService As FplxLicenseActivationService
		Set(value As FplxLicenseActivationService)
			_LicenseActivationService = value

		End Set
		Get
			Return _LicenseActivationService
		End Get
	End Property

	''' <summary>
	''' Exposes the designer-created AWS_Main, so it is only available once InitializeComponent has
	''' run.
	''' </summary>
	Public ReadOnly Property Workspace As AppWorkspace.AppWorkspace
		Get
			Return AWS_Main
		End Get
	End Property

	Private ReadOnly _titleBuilder As New TitleBuilder

	Sub New(startupTasks As StartupTasks)
		Me.startupTasks = startupTasks
		' Created signaled (True), so anything waiting on the gate passes until it is reset.
		closeGate = New System.Threading.ManualResetEvent(True)
		_databaseViewModel = New DatabaseViewModel()
		mergeObjects = New HashSet(Of SelectableControlBase)()
		' Keyed by workspace page, so each page keeps its own set of auto-recognized controls;
		' every map starts empty.
		autoRecognizedCheckboxes = New Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))()
		autoRecognizedLineTBs = New Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))()
		autoRecognizedRectTBs = New Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))()
		_GP_NE_HoverTab = NEAT_Tab.None
		_SelectedTool = Tool.Cursor
		_SelectedFocusedControls = New SelectableControlBase() {}
		' Slider limits are set here because Max_PageSlider_Width (250) is passed to the
		' PageSlider constructor in InitializeComponentsPublic.
		Collapsed_PageSlider_Threshold = 20
		Min_PageSlider_Width = 63
		Max_PageSlider_Width = 250
	End Sub

	''' <summary>
	''' Erzeugt die Steuerelemente des Fensters. Wird beim Start als eigener (STA-)Schritt nach dem Konstruktor aufgerufen.
	''' </summary>
	Public Sub InitializeComponentsPublic()
		InitializeComponent()
		PGH_LeftBar.DisplayPanelIndex = 0
		PS_PageSlider = New PageSlider(AWS_Main, Max_PageSlider_Width) With {.Dock = DockStyle.Fill, .Parent = SC_Pages_Workspace.Panel1}
		' Eine Spalte: Mono bricht das mitwachsende Panel sonst an seiner aktuellen Höhe um
		FLP_ElementProperties.WrapContents = False
		KeyPreview = True
	End Sub

	Private Sub Initialize()
		Try
			Visible = False
			' Thumbnails muessen frueh initialisiert werden, damit sie allen, hauptsaechlich den Pagetwins, verfuegbar sind.
			Try
				' If loading the cache file fails for any reason, an empty cache at the same path
				' takes its place.
				Context.Thumbnails = ThumbnailCache.FromFile(Context.ThumbnailCachePath)
			Catch ex As Exception
				Context.Thumbnails = ThumbnailCache.CreateEmptyThumbnailCache(Context.ThumbnailCachePath)
			End Try

			InitializeLicenseBehavour()
		Catch ex As Exception
			initializationLogger.Error("MainForm Initialization fehlgeschlagen", ex)
		End Try
	End Sub

	Private Sub InitializeLicenseBehavour()
		' Handlers are attached first, then both updates run once so the current license state
		' applies immediately.
		AddHandler Context.LicenseManager.LicenseChanged, Sub() UpdateLicenseApereance()
		AddHandler Context.SelControlTypeMapping.AllowedSelControlsChanged, Sub() UpdateAccepedClipboardTypes()

		UpdateLicenseApereance()
		UpdateAccepedClipboardTypes()
	End Sub
End Class
End Namespace
