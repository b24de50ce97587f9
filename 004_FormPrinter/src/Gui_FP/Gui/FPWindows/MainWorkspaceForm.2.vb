' Drives the main window's startup, shutdown, remote-controlled printing and form-file opening. On
' Load, Initealize reads the command line, licence, thumbnail cache and settings, and it hands a
' "remotecontrol" start to HandleRemoteControl, which opens, prints and then ends the process.
' Otherwise Load restores the window geometry, shows the window, runs the startup tasks and opens
' any form file named on the command line. Opening always goes through Formular_Open and
' Formular_OpenInternal, which build a new FormularProject and make it Context.Formular only after
' it loads. Closing is refused until Load has signalled loadCloseOrder.
#Region "Imports"

Imports System.Threading
Imports AppWorkspace
Imports AppWorkspace.AdditionalControls
Imports FormPrinter.App
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.Network
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Data
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.FPApplication.DataConnect
Imports FormPrinter.Gui_FP
Imports FormPrinter.Gui_FP.Bootstrap
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.FPWindows.PrintWindow
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.App.Core.Permission
Imports FormPrinter.Gui_FP.Gui.FPWindows.MessageGrid

#End Region

Namespace Gui_FP.Gui.FPWindows

    Partial Public Class MainWorkspaceForm
        Inherits System.Windows.Forms.Form
        Implements IDataConnectMappingTab

#Region "Members"

#End Region

        Private Sub Initealize()
            ' GetCommandLineArgs puts the program path first, so that entry is dropped below and
            ' index 0 then holds the first real argument.
            Dim commandLineStrings As New List(Of String)(Environment.GetCommandLineArgs())

            Try
                Visible = False

#Region "Spezifische Einstellungen laden"

                If commandLineStrings.Count > 0 Then commandLineStrings.RemoveAt(0)
                Dim FileToLoad As String = If(commandLineStrings.Count > 0, commandLineStrings(0), "")

                ' Remote mode is chosen only when the first real argument equals "remotecontrol",
                ' ignoring case; any other value or no argument leaves it off.
                Context.RemoteControl = FileToLoad.ToLower() = "remotecontrol"
                ' The handler is attached before Load so that a licence change raised while
                ' loading is already observed.
                AddHandler Context.LizenzRechte.LicenseChanged, AddressOf LizenzProduktFeature_LicenseChanged
                Context.LizenzRechte.Load()
                Try
                    ' Any failure while reading the cache file falls back to a new empty cache at
                    ' the same path, so Context.Thumbnails is set either way.
                    Context.Thumbnails = ThumbnailCache.FromFile(Context.ThumbnailCachePath)
                Catch ex As Exception
                    Context.Thumbnails = ThumbnailCache.CreateEmptyThumbnailCache(Context.ThumbnailCachePath)
                End Try
                Context.Config.Load()

#End Region

            Catch ex As Exception
                ' A failure in any of these loading steps is only reported; startup continues with
                ' whatever state was reached.
                ErrorReport.ReportError(ErrorReport.ErrorIDs.LoadFormPrinterError, ex, Environment.StackTrace)
            End Try

            ' This check sits outside the Try, so remote mode is handled even if loading settings
            ' failed. Once HandleRemoteControl enters its own Try block, its Finally ends the
            ' process, so Load does not continue in that case.
            If Context.RemoteControl Then
                HandleRemoteControl(commandLineStrings)
            End If
        End Sub

        Private Sub MainWorkspace_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Set on entry and cleared again only in FormClosed.
            _IsRunning = True

            Try
                Initealize()

                StartupService.ExecuteStartupTasks(StartupTasks.StartupTasksBeforeGuiVisible)

                ' check if a file is included in the command line arguments
                Dim commandLineFileToLoad = ""
                Dim dataConnectRecord As Integer? = Nothing
                If Environment.GetCommandLineArgs().Count > 1 Then
                    Dim commandLineFile = Environment.GetCommandLineArgs().ToArray()(1)
                    ' A dot must exist at a position after the first character. The text after the
                    ' last dot, lowercased, is the file type, so "C:\x\Form.FMPX" gives "fmpx".
                    If commandLineFile.LastIndexOf("."c) > 0 Then
                        Dim CommandLineFileType = commandLineFile.Split("."c)(commandLineFile.Split("."c).Count - 1).ToLower()
                        If (CommandLineFileType = "fmp" OrElse CommandLineFileType = "fmpx") AndAlso _
                           IO.File.Exists(commandLineFile) Then

                            commandLineFileToLoad = commandLineFile
                        End If

                        ' A "pfad=" prefix is stripped so that the form path alone is kept; at
                        ' least six characters are required, so something remains after the
                        ' prefix.
                        If commandLineFileToLoad.Length >= 6 AndAlso _
                        commandLineFileToLoad.Substring(0, 5).ToLower = "pfad=" Then
                            commandLineFileToLoad = commandLineFileToLoad.Substring(5)
                        End If
                    End If

                    ' A third argument such as "datensatz=3" (at least one character after the
                    ' 10-character key) requests a record. Background startup tasks are started
                    ' here when such an argument is present.
                    If Environment.GetCommandLineArgs().Count > 2 AndAlso Environment.GetCommandLineArgs().ToArray()(2).Length >= 11 AndAlso _
                       Environment.GetCommandLineArgs().ToArray()(2).Substring(0, 10).ToLower = "datensatz=" Then
                        StartupService.ExecuteBackgroundStartupTasks(StartupTasks.StartupTasksBackground)
                        ' A non-numeric value leaves dataConnectRecord as Nothing, so no record is
                        ' selected later.
                        If IsNumeric(Environment.GetCommandLineArgs().ToArray()(2).Substring(10)) Then
                            dataConnectRecord = CInt(Environment.GetCommandLineArgs.ToArray()(2).Substring(10))
                        End If
                    End If
                End If

                ' This flag also suppresses the startup launcher in MainWorkspaceForm_Shown.
                LoadFileByStartup = commandLineFileToLoad <> ""

                MyBase.Text = Context.ProgrammName

#Region "Manager"

                ' Dialogs and setup windows share the context's temporary-file manager through
                ' these shared fields.
                Dialogs.Dialogs.TmpFileManager = Context.TmpFileManagerInstance
                SetupWindowBase.TmpFileManager = Context.TmpFileManagerInstance

#End Region

                Me.RegisterInterfaceHandlings()

#Region "Formularverwaltung"

                ' Called with Nothing as the previous form and the current Context.Formular as the
                ' new one, so the UI reflects the current state before the window is shown.
                FormularChanged(Nothing, Context.Formular)

#End Region

#Region "Display Height Setting"

                'Größen und Startposition des Fensters einstellen:
                Dim moveToSize As Point = CType(Me.Size - Context.Config.FormSize, Point)
                ' moveToSize is the current size minus the configured size. Shifting the location
                ' by half of it keeps the centre in place: going from 1000x800 to 800x600 gives
                ' (200,200), so the window moves 100 right and 100 down.
                Me.Size = Context.Config.FormSize
                Me.Location = Me.Location + New Size(CInt(moveToSize.X / 2), CInt(moveToSize.Y / 2))
                ' The state is applied after size and location, so a restored window returns to
                ' these configured bounds.
                Me.WindowState = Context.Config.WindowState

#End Region

#Region "Zoom Stufen"

                'Ranges für das Zoom-Bedienelement einrichten:
                ZC_Zoom.MinValue = Context.ZoomRange.LowerBound
                ' The zoom control's limits come straight from Context.ZoomRange.
                ZC_Zoom.MaxValue = Context.ZoomRange.UpperBound

#End Region

#Region "AOE enthaltenes Bedinelement positionieren"

                ' Places the properties panel directly under the group's title area.
                FLP_ElementProperties.Top = GP_ElementProperties.TitleRectangle.Bottom
#End Region

                ' Initealize set Visible to False, so the window appears only here, after geometry
                ' and controls are prepared.
                Me.Show()

                'UI Clean-up
                Application.DoEvents()
                ' Painting is processed first by DoEvents. Background tasks start next, then the
                ' tasks meant to run while the GUI is visible.
                StartupService.ExecuteBackgroundStartupTasks(StartupTasks.StartupTasksBackground)
                StartupService.ExecuteStartupTasks(StartupTasks.StartupTasksAfterGuiVisible)
                Me.UpdateQuickPrintPrinter()

                If LoadFileByStartup Then
                    ' A record number is applied only if opening succeeded and the loaded form has
                    ' a DataConnect. The index set is the parsed number plus one, so "datensatz=3"
                    ' selects index 4.
                    If Formular_Open(commandLineFileToLoad, Not dataConnectRecord.HasValue) AndAlso _
                       dataConnectRecord.HasValue AndAlso _
                       Context.Formular IsNot Nothing AndAlso Context.Formular.DataConnect IsNot Nothing Then
                        Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex = dataConnectRecord.Value + 1
                    End If
                End If
            Finally
                ' Always signalled, even when loading throws, because FormClosing checks this
                ' event; without it, the window could never be closed.
                loadCloseOrder.Set()
            End Try

        End Sub

        ''' <summary>
        ''' The launcher is opened by clicking its menu item, and only when the setting asks for it
        ''' and no file was given on the command line.
        ''' </summary>
        Private Sub MainWorkspaceForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            If Context.Config(Settings.FlagProperties.ShowStartupWindow) AndAlso _
               Not LoadFileByStartup Then
                TSM_Launcher.PerformClick()
            End If
        End Sub

#Region "Fernsteuerung"
        ''' <summary>
        ''' Prüft, ob der Start mit RemoteControl-Parameter erfolgte 
        ''' und handelt den Befehl aus. Hier wird ein Formular geöffnet und
        ''' gedruckt.
        ''' </summary>
        Private Sub HandleRemoteControl(CommandLine As List(Of String))
            ' Without the RemoteControl licence feature, End terminates the process immediately
            ' after the message.
            If Not Context.LizenzRechte.ValidateUseFeature(Feature.RemoteControl) Then
                MsgBox("Die Fernsteuerung über Parameter (RemoteControl) ist in dieser Edition des FormPrinters nicht erlaubt.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                End
            End If

            Try
                Dim FPPath As String = ""
                ' Defaults: Datensatz -1 means no record chosen, Action 0 prints nothing, print
                ' settings are shown (1), and the series-print mask "{}" is empty.
                Dim Datensatz As Integer = -1
                Dim Action As Byte = 0
                Dim ZeigeDruckeinstellungen As Byte = 1
                Dim Seriendruck As String = "{}"

                Try
                    With CommandLine
                        'Die Parameter prüfen
                        If .Item(1).Substring(0, 5).ToLower <> "pfad=" Then Throw New FormatException("Pfad")
                        If .Item(2).Substring(0, 10).ToLower <> "datensatz=" Then Throw New FormatException("Datensatz")
                        If .Item(3).Substring(0, 8).ToLower <> "drucken=" Then Throw New FormatException("Drucken")

                        'Paramter lesen und verwenden
                        FPPath = .Item(1).Substring(5)
                        ' Converts the one-based number to zero-based: "datensatz=3" gives 2, and
                        ' "datensatz=0" gives -1, which later counts as no record.
                        Datensatz = CInt(CDbl(.Item(2).Substring(10)) - 1)
                        ' CByte throws for non-numeric text or values above 255, which also ends
                        ' in the parameter-error message.
                        Action = CByte(.Item(3).Substring(8))

                        'Optionale Parameter
                        Dim ParamIndex As Integer = 4

                        ' Optional parameters are recognised only in this order. ParamIndex
                        ' advances only on a match, and any exception (missing item, short string,
                        ' bad byte) is swallowed so the parameter just keeps its default.
                        Try
                            If .Item(ParamIndex).Substring(0, 24).ToLower = "zeigedruckeinstellungen=" Then
                                ParamIndex += 1
                                ZeigeDruckeinstellungen = CByte(.Item(ParamIndex - 1).Substring(24))
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            If .Item(ParamIndex).Substring(0, 12).ToLower = "seriendruck=" Then
                                ParamIndex += 1
                                Seriendruck = .Item(ParamIndex - 1).Substring(12)
                            End If
                        Catch ex As Exception
                        End Try
                    End With
                Catch ex As Exception
                    ' The InvalidOperationException thrown at the end of this block marks an error
                    ' that has already been reported. The user may open the help page, and the
                    ' rethrow skips opening and printing.
                    If Not TypeOf ex Is InvalidOperationException Then
                        If MsgBox("Die Parameter zum Fernsteuern des FormPrinters sind nicht korrekt. Folgende Parameter sind Pflicht (in dieser Reinfolge):" + vbNewLine + _
                                  vbNewLine + "-Pfad" + vbNewLine + _
                                  "-Datensatz" + vbNewLine + _
                                  "-Drucken" + vbNewLine + vbNewLine + _
                                  "Optional auch gültig:" + vbNewLine + vbNewLine + _
                                  "-ZeigeDruckeinstellungen" + vbNewLine + _
                                  "-Seriendruck" + vbNewLine + vbNewLine + _
                                  "Achten Sie darauf, den Pfad in Hochkomma ("""") zu übergeben. Möchten Sie noch weitere Informationen zu den Parametern erhalten?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Context.MsgBoxÜberschrift & "- Parameter nicht korrekt") = vbYes Then
                            OpenUrl(Weblinks.URL_RemoteControl)
                        End If

                        Throw New InvalidOperationException
                    End If
                End Try

                'Formular öffnen
                If Not Context.MainForm.Formular_Open(FPPath) Then Return

                Try
                    'Aktion ausführen
                    If Action = 1 Then
                        'Datensatz wählen
                        If Context.Formular.DataConnect IsNot Nothing AndAlso _
                           Datensatz <> -1 Then
                            ' The zero-based index from the Datensatz parameter is applied as
                            ' given.
                            Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex = Datensatz
                        End If

                        ' Action 1 prints the single current form; print settings are shown only
                        ' when ZeigeDruckeinstellungen is 1.
                        Context.MainForm.Formular_Print(ZeigeDruckeinstellungen = 1, Nothing)
                    ElseIf Action = 2 AndAlso _
                           Context.Formular.DataConnect IsNot Nothing Then

                        'Seriendruck ermöglichen
                        Dim DatensatzSammlung As New Queue(Of IRecord)
                        Dim SeriendruckIndex As Integer = -1
                        ' With no records this is -1, so the first mask character already leaves
                        ' the loop.
                        Dim DataconnectMaxRecordIndex As Integer = Context.Formular.DataConnect.Datensätze.Count - 1

                        Try
                            'Geschweifte Klammern entfernen
                            Seriendruck = Seriendruck.Substring(1, Seriendruck.Length - 2)

                            For Each c As Char In Seriendruck.ToCharArray
                                SeriendruckIndex += 1

                                ' Mask characters beyond the last record are ignored. For "01001"
                                ' with five or more records, positions 1 and 4 are '1', so the 2nd
                                ' and 5th records are queued in order.
                                If SeriendruckIndex > DataconnectMaxRecordIndex Then Exit For

                                If c = "1" Then
                                    DatensatzSammlung.Enqueue(Context.Formular.DataConnect.Datensätze(SeriendruckIndex))
                                End If
                            Next
                        Catch ex As Exception
                            MsgBox("Der ""Seriendruck""-Parameter wurde nicht korrekt angegeben. Er in geschweiften Klammern die zu druckenden Datensätze in Form von Null und Eins beinhalten, also z.B. {01001} um den 2. und 5. Datensatz zu drucken.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                            Throw New InvalidOperationException
                        End Try

                        ' An empty mask such as the default "{}" queues nothing, so the user is
                        ' told that nothing was printed.
                        If DatensatzSammlung.Count > 0 Then
                            Context.MainForm.Formular_Print(ZeigeDruckeinstellungen = 1, DatensatzSammlung)
                        Else
                            MsgBox("Es wurde nichts gedruckt, da keine Datensätze für den Seriendruck übergeben wurden.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                        End If
                    End If
                Catch ex As InvalidOperationException
                    Throw New InvalidOperationException
                Catch ex As Exception
                    MsgBox("Beim Versuch, das Formular zu drucken, trat der folgende Fehler auf:" + vbNewLine + vbNewLine + ex.Message, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    ErrorReport.ReportErrorSynchron(ErrorReport.ErrorIDs.FormularPrintError, ex, Environment.StackTrace)
                End Try
            Finally
                Try
                    ' The form is cleared in its own guarded block so that a failure here cannot
                    ' prevent the End below.
                    Context.Formular = Nothing
                Catch ex As Exception
                End Try
                End
            End Try
        End Sub
#End Region

        Private Sub MainWorkspace_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
            ' Closing is refused until MainWorkspace_Load has finished, so closing cannot run
            ' against a half-initialised window.
            If Not loadCloseOrder.WaitOne(0) Then
                ' Returning here skips the save check and the cleanup below while loading is still
                ' in progress.
                e.Cancel = True
                Return
            End If
            'Formular überprüfen, ggf. abspeichern:
            If Not CheckforFormularEditAndNotSaved() Then
                ' A false result (for example the user cancelled the save prompt) keeps the window
                ' open, and the cleanup below is skipped.
                e.Cancel = True
            End If

            'Vor dem Schließen noch eine Meldung ausgeben:
            If Not e.Cancel Then
                'Wenn der Setup noch off ist: schließen - bei Bestätigung
                If DataConnect_SetupFileData IsNot Nothing Then
                    ' A pending DataConnect setup is aborted before the window goes away.
                    DataConnect_SetupFileData.AbortSetup()
                End If

                'Kampagnen
                If (Not Context.RunUpdate) AndAlso _
                   Context.AdvertisingWindow IsNot Nothing AndAlso _
                   Not (Context.Config.ShownCampaign.Contains(Context.AdvertisingWindow.CampaignID)) AndAlso _
                   Not Context.AdvertisingWindow.Visible Then
                    Context.AdvertisingWindow.ShowDialog(Me)
                End If

                ' The clipboard watcher is released only when closing actually proceeds.
                DisposeClipboardWatcher()

                Try

                Catch ex As Exception

                End Try
            End If
        End Sub

        Private Sub MainWorkspaceForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
            ' Marks the window as no longer running once it has really closed.
            _IsRunning = False
        End Sub

#Region "Controls"
        Private Sub ShowIntroductionToolTip()
            ' The overlay is a PictureBox whose foreground is the tooltip graphic and whose
            ' background is a snapshot of the workspace beneath it, so transparent parts of the
            ' graphic show the real content.
            IntroductionToolTip = New PictureBox With _
            {.Image = My.Resources.ToolTipFormularAnpassen}

            ' Left edge starts at the horizontal centre of the edit button; top starts below the
            ' main tool strip and its shadow; the size is that of the tooltip image.
            Dim IntroToolTipBounds As New Rectangle(TSB_EditFormular.Bounds.Left + TSB_EditFormular.Width / 2, _
                                                    TS_MainStrip.Bottom + TSS_TopShadow.Height, _
                                                    IntroductionToolTip.Image.Width, IntroductionToolTip.Image.Height)

            Dim DrawnWorkspaceImage As New Bitmap(AWS_Main.Width, AWS_Main.Height)
            Dim DrawnTooltipImage As New Bitmap(IntroToolTipBounds.Width, IntroToolTipBounds.Height)
            Dim ToolTipImageGraphic = Graphics.FromImage(DrawnTooltipImage)
            ' The whole workspace is rendered into a bitmap. The slice starting at the tooltip's
            ' left edge and the workspace's top row is then copied into the tooltip-sized bitmap.
            AWS_Main.DrawToBitmap(DrawnWorkspaceImage, New Rectangle(0, 0, AWS_Main.Width, AWS_Main.Height))

            ToolTipImageGraphic.DrawImage(DrawnWorkspaceImage, New Rectangle(0, 0, IntroToolTipBounds.Width, IntroToolTipBounds.Height), New Rectangle(IntroToolTipBounds.Left, 0, IntroToolTipBounds.Width, IntroToolTipBounds.Height), GraphicsUnit.Pixel)
            ' The graphics object and the full workspace snapshot are released; only the cropped
            ' bitmap stays alive as the background image.
            ToolTipImageGraphic.Dispose()
            DrawnWorkspaceImage.Dispose()
            IntroductionToolTip.BackgroundImage = DrawnTooltipImage
            IntroductionToolTip.Size = IntroToolTipBounds.Size
            IntroductionToolTip.Location = IntroToolTipBounds.Location

            ' The click handler is attached, then the overlay is placed on the form above all
            ' other controls.
            AddHandler IntroductionToolTip.Click, AddressOf IntroductionToolTipClick
            Me.Controls.Add(IntroductionToolTip)
            IntroductionToolTip.BringToFront()
        End Sub

#End Region

#Region "Formularunabhängige Dateioperationen"
        ''' <summary>
        ''' Erstellt ein neues, leeres Formular und öffnet die Einrichtung dafür.
        ''' </summary>
        ''' <returns>True, wenn das Formular erstellt wurde.</returns>
        Public Function Formular_NewProject() As Boolean
            ' A false result from the unsaved-changes check means the user kept the current form,
            ' so nothing is created.
            If Not CheckforFormularEditAndNotSaved() Then
                Return False
            Else
                Try
                    Cursor = Cursors.WaitCursor
                    ' The selection is updated before the current form is replaced by a new empty
                    ' one in edit mode.
                    SelControlsChanged()
                    Context.Formular = New FormularProject(New FormularAttributes())
                    Context.Modus = SelectableControlBase.Modie.Edit
                    AWS_Main.Focus()
                    ' The cursor is reset before the setup dialog for the new form opens.
                    Cursor = Cursors.Default
                    Dialogs.Dialogs.ShowDialog_SetupWindow(Dialogs.Dialogs.GetSetupFile_NewFormular(), Nothing)
                    Return True
                Catch ex As Exception
                    ' On any failure, no form is left open and the error is reported; the method
                    ' returns False.
                    MsgBox("Bei der Erstellung des Formulars ist ein kritischer Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    Context.Formular = Nothing
                    ErrorReport.ReportError(ErrorReport.ErrorIDs.NewFormular, ex, Environment.StackTrace)
                    Return False
                End Try
            End If
        End Function

        ''' <summary>
        ''' Öffnet ein Formular aus dem angegebenen Pfad:
        ''' </summary>
        ''' <param name="LoadDataConnectDatensatz">Gibt bei Start mit Parameter an, ob versucht werden soll,
        ''' einen eventuell gewünschten Datensatz zu laden</param>
        Public Function Formular_Open(Optional ByVal Path As String = Nothing, Optional ByVal LoadDataConnectDatensatz As Boolean = True) As Boolean
            If CheckforFormularEditAndNotSaved() = False Then
                Return False
            End If

            ' With no path given, the open-file dialog is shown; cancelling it (Nothing) returns
            ' False without loading.
            If Path Is Nothing Then
                Path = Dialogs.Dialogs.ShowDialog_OpenFormular()
                If Path Is Nothing Then
                    Return False
                End If
            End If

            ' The save-state check runs only after a successful load.
            If Formular_OpenInternal(Path) Then
                CheckCanSaveChanges()
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Handles the opening of Formulars.
        ''' </summary>
        ''' <param name="path">Path of the Formular to open.</param>
        ''' <returns>True, if the Formular was loaded successfully.</returns>
        Private Function Formular_OpenInternal(ByVal path As String) As Boolean
            Try
                ' A disposed window cannot host a form; the exception goes to the general handler
                ' below.
                If IsDisposed Then Throw New InvalidOperationException("Das MainWindow ist bereits freigegeben")

                Cursor = Cursors.WaitCursor

                ' The progress feedback starts and saving is disabled while the file loads.
                InitializeProgressFeedback()
                TSB_Save.Enabled = False
                SelControlsChanged()
                Dim newFormular As FormularProject
                Try
                    'Falls ein Formular geöffnet ist, das DataConnect nutzt, 
                    'neue Formularinstanz ohne DataConnect laden und nicht den Status
                    'des vorhandenen DataConnect-Formulars überschreiben.
                    If Context.Formular IsNot Nothing AndAlso _
                       Context.Formular.HasDataConnect Then
                        Context.Formular = Nothing
                    End If

                    Dim newAttributes As New FormularAttributes()
                    newFormular = New FormularProject(path, newAttributes)
                    ' The progress window is hidden first. Load warnings from the new instance are
                    ' handled next, then a read-only DataConnect is reported, all before the
                    ' instance becomes the current form.
                    Context.LoadDialog.Visible = False
                    HandleFormularLoadWarnings(newFormular, newFormular.GetLoadWarnings())

                    If newFormular.HasDataConnect AndAlso _
                       newFormular.DataConnect.IsReadOnly Then
                        Context.ErrorHandling.HandleDataConnectReadOnly()
                    End If

                    ' Checked again after loading, so the new form is never assigned to a window
                    ' disposed in the meantime.
                    If IsDisposed Then Throw New InvalidOperationException("Das MainWindow ist bereits freigegeben (nach Laden des Formulars)")

                    ' ab hier machen wir das nur, wenn kein Fehler passiert ist:
                    Context.Formular = newFormular
                Catch ex As FormularLoadException
                    ' Known load failures close the progress dialog before showing a message, and
                    ' they always end with no form open and False.
                    Context.LoadDialog.CloseDialog()
                    Dim exMessage As String = Nothing

                    ' The listed reasons map to fixed messages. Any other reason leaves exMessage
                    ' as Nothing and is handled by the second Select.
                    Select Case ex.Reason
                        Case LoadExceptionReason.UnknownError
                            exMessage = "Unbekannter Fehler beim Öffnen der Datei"
                        Case LoadExceptionReason.IOError
                            exMessage = "Auf die Datei konnte nicht zugegriffen werden."
                        Case LoadExceptionReason.InvalidFileFormat
                            exMessage = "Die Datei ist keine gütlige FormPrinter-FMPX oder FMP-Datei. Falls Sie vermuten, dass die Datei beschädigt ist, wenden Sie sich an den Support."
                        Case LoadExceptionReason.UnauthorizedAccess
                            exMessage = "Der Zugriff auf die Datei wurde verweigert. Möglicherweise besitzen Sie nicht genügend Rechte, um die Datei zu öffnen."
                        Case LoadExceptionReason.FileNotFound
                            exMessage = "Die Datei konnte nicht gefunden werden."
                        Case LoadExceptionReason.InvalidData
                            exMessage = "Die Datei ist beschädigt - wenden Sie sich an den Support."
                        Case LoadExceptionReason.InvalidPath
                            exMessage = String.Format("Der Pfad ""{0}"" ist ungültig.", path)
                    End Select

                    If exMessage IsNot Nothing Then
                        MsgBox(exMessage, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    Else
                        Select Case ex.Reason
                            Case LoadExceptionReason.IncompatibleProgramVersion
                                ' {0} is a line break and {1} is the minimum version taken from
                                ' the exception's first information entry. Answering Yes starts an
                                ' update check.
                                If MsgBox(String.Format("Dieses Formular ist nicht kompatibel mit dieser Version des FormPrinters. Es wird mindestens die Version {1} benötigt.{0} Soll nach einer neueren Version des FormPrinters gesucht werden?", vbNewLine, ex.Informations(0)), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Context.MsgBoxÜberschrift) = vbYes Then
                                    My.Forms.Updates.CheckForNewUpdates(Me, True, False)
                                End If
                            Case LoadExceptionReason.CreatedWithProfessionalTest
                                ' OkCancel (1) and AbortRetryIgnore (2) combine to 3, the
                                ' YesNoCancel button value. Only Yes leads to a licence check, and
                                ' if the professional feature is then allowed, the same path is
                                ' loaded again recursively and that result is returned.
                                Dim resp = MsgBox("Das Formular wurde mit Tools der Professional-Edition erstellt, die nur als Test zur Verfügung standen." + vbNewLine + _
"Das Formular kann daher nur mit der Professional-Edition geöffnet werden. Möchten Sie jetzt die Professional-Edition testen?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore, Context.MsgBoxÜberschrift)
                                Select Case resp
                                    Case vbYes
                                        If Context.LizenzRechte.ValidateUseFeature(FormPrinter.App.Core.Permission.Feature.ProfessionalFeature) Then
                                            Return Formular_OpenInternal(path)
                                        End If
                                End Select
                            Case Else
                                ' Unhandled reasons are reported as not implemented and shown as
                                ' an unknown error.
                                ErrorReport.ReportError(ErrorReport.ErrorIDs.NotImplemented, ex, Environment.StackTrace)
                                MsgBox("Unbekannter Fehler beim Öffnen der Datei", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                        End Select
                    End If

                    Context.Formular = Nothing
                    Return False
                Catch ex As IO.FileLoadException
                    ' A FileLoadException leaves no form open and returns False without any
                    ' message.
                    Context.Formular = Nothing
                    Return False
                End Try

                ' Undo and redo are enabled only once the loaded form is the current one, and the
                ' path is then pushed onto the list of recent forms.
                Context.Formular.EnableUndoRedo = True
                Context.Config.PushLastOpenForm(path)

                'Tooltip anzeigen
                If Context.Config.FlagsInternal(32) Then
                    ShowIntroductionToolTip()
                    Context.Config.FlagsInternal(32) = False
                End If

                'Zur Sicherheit noch einmal speichern, um die Liste der zuletzt geöffneten Formulare zu sichern
                Context.Config.save_async()

                ' An opened form starts in select mode, unlike a new form, which starts in edit
                ' mode.
                Context.Modus = SelectableControlBase.Modie.Select

                'Dem AWS den Fokus geben:
                AWS_Main.Focus()

                Return True
            Catch ex As ObjectDisposedException
                ' A disposal during loading ends quietly with False, without a message.
                Return False
            Catch ex As Exception
                ' Any other error hides the progress window, shows the message, reports the error
                ' and leaves no form open.
                Context.LoadDialog.Visible = False

                MsgBox("Das Formular konnte nicht erfolgreich geladen werden. Wenden Sie sich ggf. an den Support. Aufgetretender Fehler:" + vbNewLine + vbNewLine + _
                       ex.Message, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                ErrorReport.ReportError(ErrorReport.ErrorIDs.FormularFMPXLoadError, ex, Environment.StackTrace)
                Context.Formular = Nothing
                Return False
            Finally
                ' The Finally runs on every exit path, including a recursive retry, so the
                ' progress dialog is always closed and the cursor restored.
                Context.LoadDialog.CloseDialog()
                Cursor = Cursors.Default
            End Try
        End Function

        Private Sub InitializeProgressFeedback()
            ' The status is first set on the existing dialog. In remote mode no new window is
            ' created, so only this status changes.
            Context.LoadDialog.ProcessStatus = "Formular laden..."

            If Not Context.RemoteControl Then
                'Einen neuen Feedback.Mittelding erstellen und anzeigen
                Context.LoadDialog = New ProcessWindow()
                Context.LoadDialog.ProcessStatus = "Formular laden..."
                ' A fresh progress window is shown asynchronously with 1500 and the form's bounds
                ' as arguments.
                Context.LoadDialog.ShowDialogAsync(1500, Bounds, Nothing)
            End If
        End Sub

        Private Shared Function SortWarningToMsgOrder(originalOrder As IEnumerable(Of Warning)) As IEnumerable(Of Warning)
            ' Warnings with a message come first in their original order, followed by those
            ' without one. For A(message), B(none), C(message) the result is A, C, B. Except also
            ' removes duplicates among the warnings with messages.
            Dim noMsgWarnings As Warning() = originalOrder.Where(Function(w) w.MessageString Is Nothing).ToArray()
            Return originalOrder.Except(noMsgWarnings).Concat(noMsgWarnings)
        End Function
#End Region

    End Class

End Namespace
