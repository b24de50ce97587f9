' Holds the application-wide state of the form designer in one module. This covers the main window
' and its workspace, the open form project, the editing mode flags and the zoom factor. It also
' holds lazily created services, file paths, version strings and unit helpers. Setting Formular
' drives the rest: it tells MainForm the old project is leaving, resets Modus to no flags,
' restores the project's saved zoom, announces the new project and only then disposes the old one.
' MainForm must be assigned before Formular, Modus or ScaleFactor are set, because their setters
' reach it.
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Common.Filesystem
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports System.Reflection
Imports log4net
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.SelectableControlBase
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.Print
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.Theme
Imports FormPrinter.Gui_FP.GuiLogic
Imports Log4NetExtensions

Public Module Context

	Public ReadOnly CanvasMargin As New Padding(16, 16, 18, 18)

	''' <summary>
	''' Zoom bounds that ScaleFactor clamps to; for example 5 becomes 4.0 and 0.05 becomes 0.1.
	''' </summary>
	Public ReadOnly ZoomRange As Range(Of Single) = Range.Create(0.1F, 4.0F)

	''' <summary>
	''' Backend changes share the undo system's default category instead of a category of their own.
	''' </summary>
	Public ReadOnly UndoCategory_BackendChange As String = UndoRedo.Constants.UndoCategory_Default
	Public ReadOnly UndoCategory_FontendChange As String = "FrontendChange"
	Public ReadOnly UndoCategory_DataConnectContent As String = "DataConnectContent"
	Public ReadOnly UndoCategory_PrintConfigration As String = "PrintConfiguration"


	''' <summary>
	''' Project attribute key under which each project keeps its zoom; Formular reads it and
	''' ScaleFactor writes it back.
	''' </summary>
	Public Const AttrZoomFactor As String = "ZoomFactor"
	Public Const AttrSavedZoomFactor As String = "SavedZoomFactor"
	Public Const AttrLastPrintLog As String = "LastPrintLog"

	''' <summary>
	''' These files sit in the application's base directory, not in a per-user folder.
	''' </summary>
	Public ReadOnly ThumbnailCachePath As String = AppDomain.CurrentDomain.BaseDirectory & "\Thumbnails.fpcz"
	Public Const LogFileSubPath As String = "\FormPrinter Log.log"
	Public ReadOnly LogFile As String = AppDomain.CurrentDomain.BaseDirectory & LogFileSubPath
	Private _LoadDialog As ProcessWindow
	''' <summary>
	''' Created on first read. Assigning a different instance first closes the current dialog, so at
	''' most one is open through this property. Assigning Nothing closes it, and the next read
	''' creates a fresh one.
	''' </summary>
	Public Property LoadDialog() As ProcessWindow
		Get
			If _LoadDialog Is Nothing Then _LoadDialog = New ProcessWindow
			Return _LoadDialog
		End Get
		Set(ByVal value As ProcessWindow)
			If Not value Is _LoadDialog AndAlso Not _LoadDialog Is Nothing Then _LoadDialog.CloseDialog()
			_LoadDialog = value
		End Set
	End Property

	Public Property MainForm As MainWorkspaceForm

	''' <summary>
	''' A pass-through to MainForm, so it needs MainForm to be set.
	''' </summary>
	Public ReadOnly Property Workspace() As AppWorkspace.AppWorkspace
		Get
			Return MainForm.Workspace
		End Get
	End Property

	Public ReadOnly TmpFileManagerInstance As TmpFileManager.TmpFileManager = New TmpFileManager.MemoryTmpFileManager

	Public ReadOnly LogConfigurator As New LogConfigurationService

	Public ReadOnly Log As New Diag.Logging

	Public HttpClientFactory As IHttpClientFactory

#Region "Formular"

	Private _Formular As FormularProject
	Public Property Formular() As FormularProject
		<DebuggerStepThrough()>
		Get
			Return _Formular
		End Get
		Set(ByVal newFormular As FormularProject)
			' The old project is first reported as removed and the new one is added afterwards, so
			' MainForm always sees a detach before an attach. The old project is disposed last,
			' after MainForm has let go of it.
			logger.Info("Beginne Setzen eines anderen Formulars... (Neues Formular Nothing: " & (newFormular Is Nothing) & ")")

			Dim oldFormular = _Formular
			MainForm.FormularChanged(oldFormular, Nothing)

			_Formular = newFormular
			' Clears all mode flags through the Modus setter, which still works against the
			' current workspace.
			Modus = 0

            ' The setter clamps the stored zoom to ZoomRange and writes the result back to the new
            ' project's attribute.
            If newFormular IsNot Nothing Then ScaleFactor = newFormular.GetAttribute(AttrZoomFactor) Else ScaleFactor = 1

			MainForm.FormularChanged(Nothing, newFormular)
			logger.Info("Anderes Formular im MainForm offen. (Neues Formular Nothing: " & (newFormular Is Nothing) & ")")
            If oldFormular IsNot Nothing Then oldFormular.Dispose()
		End Set
	End Property

#End Region

#Region "Modus"

	Private _Modus As Modie = Modie.Default
	Public Property Modus() As Modie
		Get
			Return _Modus
		End Get
		Set(ByVal value As Modie)
			' Up to the assignment of _Modus below, Modus still returns the old flags; lastModus
			' keeps them for the change tests afterwards.
			If value <> Modus Then
				Dim lastModus = Modus

				Gui_FP.Gui.SelControls.[Global].FlagChangeZoomFlag = (Not Modus(Modie.Zoom) AndAlso value <> 0) And Modie.Zoom
				' Alle nicht Selectable Control löschen
				If Workspace.SelectedPage IsNot Nothing AndAlso Not Workspace.SelectedPage Is Nothing Then
					' Iterates over a snapshot, because objects are removed from the page during
					' the loop.
					For Each Objekt As AppWorkspace.AppWorkspace.ISelectableObject In Workspace.SelPageObjects.ToArray
						If Not TypeOf Objekt Is SelectableControlBase Then
							Workspace.SelectedPage.Objects.Remove(Objekt)
						End If
					Next
				End If

				' Alle Selectable Control Focus wegnehmen
				If (_Modus And Modie.Edit) <> 0 AndAlso ((Not value) And Modie.Edit) <> 0 Then
					' Evt Rubberband entfernen (Nur bei Graphischen Mode)
					Workspace.SelectedObjects.Clear()
				ElseIf Not (_Modus And Modie.Edit) AndAlso (value And Modie.Edit) <> 0 Then
					If Not Workspace.SelectedPage Is Nothing Then
						For Each Obj As AppWorkspace.AppWorkspace.ISelectableObject In Workspace.SelPageObjects
							' The cast relies on the loop above having removed every object that
							' is not a SelectableControlBase.
							CType(Obj, SelectableControlBase).Focused = False
						Next
					End If
				End If

				_Modus = value

                ' Compares the old relation bit with the new state, so it fires only when
                ' data-connect relation mode is switched on or off. The same test gates the redraw
                ' and the control-visibility update below.
                If (lastModus And Modie.ConfigDataConnectRelation) <> 0 <> Modus(Modie.ConfigDataConnectRelation) Then
                    MainForm.ModusChanged_DataConenctMapping(Modus(Modie.ConfigDataConnectRelation))
                End If

				' Modus Ändern an alle Objekte weitergeben
				For Each obj As AppWorkspace.AppWorkspace.ISelectableObject In Workspace.GetAllObjects()
					Dim selObj = TryCast(obj, SelectableControlBase)
					If selObj IsNot Nothing Then selObj.Modus = Modus
				Next

				' Reset once every object has received the new mode, so the global flag is set
				' only during this propagation.
				Gui_FP.Gui.SelControls.[Global].FlagChangeZoomFlag = False

				Workspace.ClipboardObjectEnable = Modus(Modie.Edit) AndAlso Not Modus(Modie.ConfigDataConnectRelation)
				Workspace.AutoMoveViewPoint = Modus(Modie.Edit)

				' Rubberband visibility follows ClipboardObjectEnable, but is only recomputed when
				' the Edit or relation flag actually toggles.
				If ((lastModus And Modie.Edit) <> 0) <> Modus(Modie.Edit) OrElse (lastModus And Modie.ConfigDataConnectRelation) <> 0 <> Modus(Modie.ConfigDataConnectRelation) Then
					' Nur weichziechen, falls ModusConfigDataConnectContent neu dazu-kommt oder Entfernt wird
					Workspace.ShowRubberband = Workspace.ClipboardObjectEnable
				End If

                If (lastModus And Modie.ConfigDataConnectRelation) <> 0 <> Modus(Modie.ConfigDataConnectRelation) Then
                    Workspace.Redraw()
                End If


                If (lastModus And Modie.ConfigDataConnectRelation) <> 0 <> Modus(Modie.ConfigDataConnectRelation) Then
		        	MainForm.UpdateDataConnectControlsVisible(Formular)
		        End If
		        If (lastModus And Modie.Edit) <> 0 <> Modus(Modie.Edit) Then
					MainForm.ModusChanged_Edit(Modus(Modie.Edit))
                End If
			End If
		End Set
	End Property


	''' <summary>
	''' Reads or switches a single flag while leaving the others untouched; every change still goes
	''' through the full Modus setter above.
	''' </summary>
	Public Property Modus(ByVal flag As Modie) As Boolean
		Get
			If flag Mod 2 <> 0 And flag <> Modie.Edit Then Throw New InvalidOperationException("Es darf immer nur ein Flag zur Zeit gesetzt werden")

			Return (_Modus And flag) <> 0
		End Get
		Set(ByVal value As Boolean)
			' Setting a flag to the state it already has does nothing, so no mode side effects
			' run.
			If value = Modus(flag) Then Exit Property

			If value Then
				Modus = Modus Or flag
			Else
				' Clears just the given bit with a byte mask; for a flag value of 4 the mask is
				' 255 - 4 = 251.
				Modus = CByte(Modus) And Byte.MaxValue - flag
			End If

			' Runs after any flag change while edit mode is on, not only when Edit itself was
			' switched.
			If Modus(Modie.Edit) Then Config.SetPerformedAction(Advertising.PerformedActions.SwitchedToEditMode)

			' Needs Formular to be set, because SetShowNeedContent walks its controls.
			If flag = Modie.Edit OrElse flag = Modie.ConfigDataConnectRelation Then SetShowNeedContent(False)
		End Set
	End Property

#End Region

	Private _ScaleFactor As Single = 1

	Public Property ScaleFactor() As Single
		Get
			Return _ScaleFactor
		End Get
        Set(ByVal value As Single)
            ' The comparison happens before clamping. The attribute is still written when the
            ' value is unchanged, so the project always holds the current zoom.
            If value <> ScaleFactor Then
                value = Range.AssureValueInRange(value, ZoomRange)

                _ScaleFactor = value
                MainForm.UpdateScaleFactor(value)

            End If
            If Formular IsNot Nothing Then Formular.SetAttribute(AttrZoomFactor, value)
        End Set
	End Property

	''' <summary>
	''' True as soon as one INeedContent control shows its marker; SetShowNeedContent sets the
	''' marker on all of them together.
	''' </summary>
	Public Function AnyControlShowNeedContent() As Boolean
		Return Formular.SelControls.Any(Function(selControl) TypeOf selControl Is INeedContent AndAlso DirectCast(selControl, INeedContent).ShowNeedContent)
	End Function

	Public Sub SetShowNeedContent(ByVal value As Boolean)
		For Each selControl In Formular.SelControls
			If TypeOf selControl Is INeedContent Then DirectCast(selControl, INeedContent).ShowNeedContent = value
		Next
	End Sub

	' Instanz und nicht bei Bedarf erzeugt
	Public Property LicenseManager As ILicenseManager

	' Instanz und nicht bei Bedarf erzeugt
	Public Property SelControlTypeMapping As SelControlTypeMapping

#Region "Alt"
	Public Property PaperSizeService As PaperSizeService
	Public ReadOnly Property TmpFile As TmpFile
		Get
			Return _TmpFile
		End Get
	End Property
	Private ReadOnly _TmpFile As TmpFile = New TmpFile
#End Region

	Private _interactions As IUserInteractions
	Public Property Interactions As IUserInteractions
		Get
			If _interactions Is Nothing Then _interactions = New MsgBoxInteractions()
			Return _interactions
		End Get
		Set(value As IUserInteractions)
			_interactions = value
		End Set
	End Property

	Private _errorHandling As ErrorHandlingBase
	Public Property ErrorHandling As ErrorHandlingBase
		Get
			If _errorHandling Is Nothing Then _errorHandling = New ErrorHandlingBase(New DataConnectLoggerImpl())
			Return _errorHandling
		End Get
		Set(value As ErrorHandlingBase)
			_errorHandling = value
		End Set
	End Property

	''' <summary>
	''' The printer name is read through a lambda, so each query sees the current Config, including
	''' a Settings object assigned after this field was initialized.
	''' </summary>
	Private ReadOnly _DefaultSelectedPrinterProvider As DefaultPrinterSelector =
			DefaultPrinterSelector.CreateWithDefaultDependencies(Function() Config.PreferedPrinterName)
	Public ReadOnly Property DefaultSelectedPrinterProvider As DefaultPrinterSelector
		Get
			Return _DefaultSelectedPrinterProvider
		End Get
	End Property

	' Instanz und nicht bei Bedarf erzeugt
	Public Property Config As Settings = New Settings()

	' Instanz und nicht bei Bedarf erzeugt. Die Funktioniert über create Group Dialog zusammen mit ProcessingWindow
	Public Property Thumbnails As IThumbnailCache = FakeThumbnailCache.GetInstance()

	Private ReadOnly logger As ILog = LogManager.GetLogger(GetType(Context))

	Public ReadOnly AppVersion As Version = ([Assembly].GetExecutingAssembly.GetName.Version)
	''' <summary>
	''' Keeps all four version parts, for example 1.2.3.4.
	''' </summary>
	Public ReadOnly Programmversion As String = AppVersion.ToString(4)
	''' <summary>
	''' Expects the executing assembly to carry an AssemblyTitleAttribute; its title is also the
	''' process name that GetFormPrinterProcessCount matches.
	''' </summary>
	Public ReadOnly AppTitle As String = DirectCast(([Assembly].GetExecutingAssembly.GetCustomAttributes(GetType(AssemblyTitleAttribute), False)(0)), AssemblyTitleAttribute).Title
	Public ReadOnly AppName As String = ([Assembly].GetExecutingAssembly.GetName.Name)

    Public Property KalibrierungIsRunning As Boolean = False

	Public Property RunUpdate As Boolean = False
	Public ReadOnly UpdaterPath As String =
		AppDomain.CurrentDomain.BaseDirectory & "\" & "FPUpdateHelper.exe"
	Public Property UpdaterAdditionalArgs As String = ""

	Public ReadOnly ShadowFrameRenderer As New Gui_FP.Gui.Theme.ShadowFrameRenderer()

	Public ReadOnly Property ProgrammName As String
		Get
            Const fp_Edition As String = "FormPrinter"
		    ' Until a license manager is set, only the base name is returned. After that an
		    ' edition E with a demo license yields "FormPrinter E (Demo)".
		    If LicenseManager Is Nothing Then Return fp_Edition
			Return fp_Edition & " " & LicenseManager.EditionName & If(LicenseManager.License.IsDemo, " (Demo)", "")
		End Get
	End Property

	Public ReadOnly Property MsgBoxÜberschrift As String
		Get
			Return ProgrammName
		End Get
	End Property


	''' <summary>
	''' Units are hundredths of an inch: 100 becomes 25.4 mm, or 2.54 cm.
	''' </summary>
	Public Const Inch100ToMm As Single = 0.254F
	Public Const Inch100ToCm As Single = 0.025400002F

	Public Function ConvertInch100ToMm(ByVal inch100 As Single) As Single
		Return inch100 * Inch100ToMm
	End Function

	Public Function ConvertMmToInch100(ByVal mm As Single) As Single
		Return mm / Inch100ToMm
	End Function

	Public Function ConvertToCm(ByVal zoll100 As Single, Optional ByVal rounding As Boolean = True) As Single
		If rounding Then
			' Rounds to one decimal, so 100 becomes 2.5 cm.
			Return Math.Round(zoll100 * Inch100ToCm, 1)
		Else
			Return zoll100 * Inch100ToCm
		End If
	End Function

	Public Function ConvertToZoll100(ByVal cm As Single, Optional rounding As Boolean = True) As Single
		If rounding Then
			' Rounds to one decimal, so 2.5 cm becomes 98.4.
			Return Math.Round(cm / Inch100ToCm, 1)
		Else
			Return cm / Inch100ToCm
		End If
	End Function

	Public Function RoudedRectanglePath(r As RectangleF, radius As Single, Optional onlySeccoundPart As Boolean = False) As Drawing2D.GraphicsPath
		Dim path As New Drawing2D.GraphicsPath()
		Dim diameter As Single = 2 * radius
		r.X = r.X + 0
		r.Y = r.Y + 0
		' Shrinks the size by one unit so a pen drawn along the right and bottom edges stays
		' inside the given bounds.
		r.Width = r.Width - 1
		r.Height = r.Height - 1

		With path
			' A radius below 1 gives a plain rectangle. Otherwise each corner is an arc of
			' diameter 2 * radius.
			If radius < 1 Then
				.AddRectangle(r)
			Else

				' Starts at the middle of the right edge and runs clockwise through the lower
				' half. With onlySeccoundPart the top is left out, and CloseFigure joins the two
				' mid-points with a straight line.
				.AddLine(r.Right, r.Top + r.Height / 2, r.Right, r.Bottom - radius)
				.AddArc(r.Right - diameter, r.Bottom - diameter, diameter, diameter, 0, 90)
				.AddLine(r.Right - radius, r.Bottom, r.Left + radius, r.Bottom)
				.AddArc(r.Left, r.Bottom - diameter, diameter, diameter, 90, 90)
				.AddLine(r.Left, r.Bottom - radius, r.Left, r.Top + r.Height / 2)

				If onlySeccoundPart = False Then
					.AddArc(r.Left, r.Top, diameter, diameter, 180, 90)
					.AddLine(r.Left + radius, r.Top, r.Right - radius, r.Top)
					.AddArc(r.Right - diameter, r.Top, diameter, diameter, 270, 90)
				End If
			End If
			.CloseFigure()
		End With
		Return path
	End Function

	Public Sub SetForegroundWindowEx(ByVal window As Form)
		Try
			Dim CurrentThreadID As IntPtr, TargetThreadID As IntPtr
			Dim hWnd As IntPtr = window.Handle

			CurrentThreadID = SafeNativeMethods.GetWindowThreadProcessId(UnsafeNativeMethods.GetForegroundWindow(), IntPtr.Zero)
			TargetThreadID = SafeNativeMethods.GetWindowThreadProcessId(hWnd, IntPtr.Zero)

			' Windows lets only the thread owning the foreground window change it freely. For
			' another thread, the target's input is attached to the foreground thread for the call
			' and detached right after.
			If CurrentThreadID = TargetThreadID Then
				UnsafeNativeMethods.SetForegroundWindow(hWnd)
			Else
				NativeMethods.AttachThreadInput(TargetThreadID, CurrentThreadID, True)

				UnsafeNativeMethods.SetForegroundWindow(hWnd)

				NativeMethods.AttachThreadInput(TargetThreadID, CurrentThreadID, False)
			End If
		Catch ex As Exception
		End Try
	End Sub

	' user32 calls of SetForegroundWindowEx. Where user32 is missing (Mono on Linux) they throw,
	' and its Try/Catch leaves the window as it is.
	Private NotInheritable Class SafeNativeMethods
		Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As IntPtr, ByVal lpdwProcessId As IntPtr) As Integer
	End Class

	Private NotInheritable Class UnsafeNativeMethods
		Declare Function GetForegroundWindow Lib "user32" () As IntPtr
		Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean
	End Class

	Private NotInheritable Class NativeMethods
		Declare Function AttachThreadInput Lib "user32" (ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Boolean) As Boolean
	End Class

	Public Function GetFormPrinterProcessCount() As Integer
		Dim processes() As Process = Process.GetProcesses
		' A process that ends while the list is read has no name any more and is not counted.
		Dim mainInstanceCount = processes.Where(Function(p)
													Try
														Return p.ProcessName = AppTitle
													Catch ex As InvalidOperationException
														Return False
													End Try
												End Function).Count
		' Every Process object returned is disposed, matched or not.
		For Each p In processes
			p.Dispose()
		Next
		' Never returns less than 1, so a caller counting itself never sees zero.
		Return Math.Max(mainInstanceCount, 1)
	End Function


End Module
