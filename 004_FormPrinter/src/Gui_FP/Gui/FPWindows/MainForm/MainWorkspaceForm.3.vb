' Runs the main window's lifecycle and the open, create and save paths for form projects. On load
' it reads an optional file path and record number from the command line, applies saved window
' geometry, starts the startup tasks and then opens the file. A wait handle, closeGate, stays
' reset during loading, and closing waits on it before asking the user. Opening loads the project,
' handles its load warnings before and after it becomes Context.Formular, and reloads itself after
' a licence change. Saving moves legacy .fmp files to .fmpx, picks the target path, saves, then
' reports save warnings.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Threading
Imports AppWorkspace
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.Configuration.Settings
Imports FormPrinter.App.Core.DataConnect.Mapping
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Bootstrap
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.GuiLogic
Imports Log4NetExtensions

Namespace Gui_FP.Gui.FPWindows.MainForm
Partial Public NotInheritable Class MainWorkspaceForm
    Inherits Form
    Implements IDataConnectMappingTab

#Region "Attribute"

#End Region

#Region "FormEvents"

    ''' <summary>
    ''' Expects an optional first argument with a .fmp or .fmpx path, which may carry a "pfad="
    ''' prefix, and an optional second argument "datensatz=&lt;n&gt;". For example,
    ''' "pfad=C:\a\b.fmpx datensatz=3" gives the path C:\a\b.fmpx and a record index of 3.
    ''' </summary>
    Private Sub MainWorkspace_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Closing stays blocked until loading ends; the Finally block opens the gate again
            ' even when loading throws.
            CanCloseMainForm = False 'Erst lassen, wenn geladen ist.
            Initialize()
            Dim path As String = ""
            Dim dsIndex As Integer? = Nothing
            If Environment.GetCommandLineArgs.Count > 1 Then
                path = Environment.GetCommandLineArgs(1)
                If path.LastIndexOf(".", StringComparison.Ordinal) > 0 Then
                    ' The extension is the text after the last dot, in lower case, so "B.FMPX" and
                    ' "b.fmpx" both pass.
                    Dim DataType As String = path.Split(".")(path.Split(".").Count - 1).ToLower
                    If DataType = "fmp" OrElse DataType = "fmpx" Then
                        path = path
                    Else
                        path = ""
                    End If
                    ' The length check of at least 6 makes sure at least one character follows the
                    ' five-character "pfad=" prefix.
                    If path.Length >= 6 AndAlso path.Substring(0, 5).ToLower = "pfad=" Then
                        path = path.Substring(5)
                    End If
                End If
                If Environment.GetCommandLineArgs.Count > 2 Then
                    ' "datensatz=" has 10 characters, so a length of at least 11 makes sure a
                    ' value follows; IsNumeric guards the CInt conversion below.
                    If Environment.GetCommandLineArgs(2).Length >= 11 AndAlso Environment.GetCommandLineArgs(2).Substring(0, 10).ToLower = "datensatz=" AndAlso IsNumeric(Environment.GetCommandLineArgs(2).Substring(10)) Then
                        dsIndex = CInt(Environment.GetCommandLineArgs(2).Substring(10))
                    End If
                End If
            End If
            ' The Shown handler reads this flag, so the launcher is skipped when a file came from
            ' the command line.
            loadFileByStartup = path <> ""
            UpdateTitle()
            Dialogs.Dialogs.TmpFileManager = Context.TmpFileManagerInstance
            Gui.SetupWindow.SetupWindowBase.TmpFileManager = Context.TmpFileManagerInstance
            RegisterInterfaceHandlings()
            FormularChanged(Nothing, Context.Formular)
            ' Keeps the window centred on its old position when the saved size is applied: from
            ' 1000x800 to a saved 1200x900, dif is (-200,-100) and the window moves by (-100,-50).
            Dim dif As Point = Size - Context.Config.FormSize
            Size = Context.Config.FormSize
            Location += New Size(dif.X / 2, dif.Y / 2)
            WindowState = Context.Config.WindowState
            ZC_Zoom.MinValue = Context.ZoomRange.LowerBound
            ZC_Zoom.MaxValue = Context.ZoomRange.UpperBound
            ' Places the properties panel just below the group's title area.
            FLP_ElementProperties.Top = GP_ElementProperties.TitleRectangle.Bottom
            ' Showing the window and pumping messages before the startup tasks lets the window
            ' paint first.
            Show()
            Application.DoEvents()
            startupTasks.StartupTasksBackground.RunAyncronous()
            startupTasks.StartupTasksAfterGuiVisible.Run()
            ' Vorschaubilder (Launcher) erst erzeugen, wenn das Fenster steht.
            FilePreview.EnableUpdateFilePreview.Set()
            If loadFileByStartup Then
                Formular_Open(path)
                If dsIndex IsNot Nothing Then
                    ' The value from the command line is shifted by one, so datensatz=3 selects
                    ' index 4.
                    Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex = dsIndex.Value + 1
                End If
            End If
        Catch ex As Exception
            ' Startup failures are logged as fatal and rethrown; the Finally block still opens the
            ' close gate.
            initializationLogger.Fatal("Exception in FormLoad.", ex)
            Throw
        Finally
            CanCloseMainForm = True
            guiLogger.Info("MainForm geladen (CanCloseMainForm = True)")
        End Try
    End Sub

    ''' <summary>
    ''' The launcher opens only when the config flag is set, no file was given at startup and no
    ''' fatal event has been logged.
    ''' </summary>
    Private Sub MainWorkspaceForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Context.Config(FlagProperties.ShowStartupWindow) AndAlso Not loadFileByStartup AndAlso Not eventLogger.FatalFound Then
            TSM_Launcher.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Maps the flag to the signalled state of closeGate. The getter waits with a zero timeout, so
    ''' it only polls and never blocks.
    ''' </summary>
    Private Property CanCloseMainForm As Boolean
        Get
            Return closeGate.WaitOne(0)
        End Get
        Set(value As Boolean)
            If value Then
                closeGate.Set()
            Else
                closeGate.Reset()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Waits silently for the gate for up to 500 ms, then with a wait cursor for up to 4500 ms
    ''' more, about five seconds in all. After that the user decides. The unsaved-changes check runs
    ''' even if closing is already cancelled, and the setup is aborted only when closing goes ahead.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        e.Cancel = False
        If Not closeGate.WaitOne(500) Then
            Cursor = Cursors.WaitCursor
            Dim isClosable As Boolean = closeGate.WaitOne(4500)
            Cursor = Cursors.Default
            If Not isClosable Then
                e.Cancel = Not Context.Interactions.AskUser("Es gibt noch mindestens eine Aufgabe, die noch nicht abgeschlossen ist. Soll der FormPrinter dennoch geschlossen werden?",
                                              NotificationLevel.Warning)
                If Not e.Cancel Then
                    eventLogger.Info("Der FormPrinter wird auf Wunsch des Users beendet, obwohl das CloseGate noch lang laufende, offene Aufgaben meldet.")
                End If
            End If
        End If
        If Not CheckforFormularEditAndNotSaved() Then e.Cancel = True
        If Not e.Cancel AndAlso _dataConnectSetupFileData IsNot Nothing Then
            _dataConnectSetupFileData.AbortSetup()
        End If
        MyBase.OnClosing(e)
    End Sub

    ''' <summary>
    ''' Releases the database view model held by this form.
    ''' </summary>
    Private Sub DisposeInternal()
        _databaseViewModel.Dispose()
    End Sub

#End Region

#Region "Toolstripbutton - Event"

    ''' <summary>
    ''' Places the introduction image below the main strip and its shadow, with its left edge at the
    ''' horizontal middle of the edit button.
    ''' </summary>
    Private Sub ShowIntroductionToolTip()
        introductionToolTip = New PictureBox With {.Image = My.Resources.ToolTipFormularAnpassen}
        Dim EditControl As New Rectangle(TSB_EditFormular.Bounds.Left + TSB_EditFormular.Width / 2, TS_MainStrip.Bottom + TSS_TopShadow.Height, introductionToolTip.Image.Width, introductionToolTip.Image.Height)
        'Background selbst erzeugen, damit PictureBox nicht als Background auf AWS_main gezeichnet wird. Dies sorgt für ständiges redrawn vom Highlight bei AWS_main.ShowClipImage, welches für ein "verkorkstes" Highlight beim einschalten sorgt.
        Dim tmpBMP As New Bitmap(AWS_Main.Width, AWS_Main.Height)
        ' The background crops AWS_Main from its top edge at the tooltip's horizontal offset, so
        ' the picture box looks transparent over the workspace.
        Dim newBackground As New Bitmap(EditControl.Width, EditControl.Height)
        Using g As Graphics = Graphics.FromImage(newBackground)
            AWS_Main.DrawToBitmap(tmpBMP, New Rectangle(0, 0, AWS_Main.Width, AWS_Main.Height))
            g.DrawImage(tmpBMP, New Rectangle(0, 0, EditControl.Width, EditControl.Height), New Rectangle(EditControl.Left, 0, EditControl.Width, EditControl.Height), GraphicsUnit.Pixel)
        End Using
        ' Only the full-size snapshot is disposed here; newBackground stays in use as the
        ' background image.
        tmpBMP.Dispose()
        introductionToolTip.BackgroundImage = newBackground
        introductionToolTip.Size = EditControl.Size
        introductionToolTip.Location = EditControl.Location
        ' Clicking the image hides and disposes it.
        AddHandler introductionToolTip.Click, AddressOf HideIntroductionToolTip
        Me.Controls.Add(introductionToolTip)
        introductionToolTip.BringToFront()
    End Sub

    ''' <summary>
    ''' The Visible guard makes repeated calls do nothing once the tooltip has been hidden and
    ''' disposed.
    ''' </summary>
    Private Sub HideIntroductionToolTip()
        If introductionToolTip IsNot Nothing AndAlso introductionToolTip.Visible Then
            introductionToolTip.Visible = False
            introductionToolTip.Dispose()
        End If
    End Sub

#End Region

#Region "Main"

    ''' <summary>
    ''' Returns False without changes if the user keeps unsaved edits. On any error,
    ''' Context.Formular is cleared, so no half-built project remains.
    ''' </summary>
    Public Function Formular_NewProject() As Boolean
        If Not CheckforFormularEditAndNotSaved() Then Return False
        Try
            Cursor = Cursors.WaitCursor
            SelControlsChanged()
            Context.Formular = New FormularProject(Context.LicenseManager, New FormularAttributes)
            Context.Config.SetPerformedAction(FormPrinter.App.Core.Advertising.PerformedActions.CreateFormular)
            Context.Modus = SelectableControlBase.Modie.Edit
            AWS_Main.Focus()
            ' The cursor is reset before the modal setup dialog opens, so the dialog does not show
            ' the wait cursor.
            Cursor = Cursors.Default
            Dialogs.Dialogs.ShowDialog_SetupWindow(Dialogs.Dialogs.GetSetupFile_NewFormular(), Nothing)
            Return True
        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox("Bei der Erstellung des Formulars ist ein kritischer Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            Context.Formular = Nothing
            formularLogger.Error("Neues Formular konnte nicht erzeugt werden", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With no path, the open dialog asks for one, and cancelling it returns False. Save
    ''' permissions are checked again only after a successful load.
    ''' </summary>
    Public Function Formular_Open(Optional path As String = Nothing) As Boolean
        If Not CheckforFormularEditAndNotSaved() Then Return False
        If path Is Nothing Then
            path = Dialogs.Dialogs.ShowDialog_OpenFormular()
            If path Is Nothing Then Return False
        End If
        If Formular_OpenInternal(path) Then
            CheckCanSaveChanges()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Warnings are handled in two rounds: before the new project is assigned to Context.Formular,
    ''' where they can still abort the load, and after it, where they need the assigned project.
    ''' Every failure path returns False, and most also clear Context.Formular.
    ''' </summary>
    Private Function Formular_OpenInternal(path As String) As Boolean
        Try
            ' The form can be disposed while a load is in progress, for example when this method
            ' is called from startup or again after a licence change.
            If IsDisposed Then Throw New InvalidOperationException("Das MainWindow ist bereits freigegeben")
            Cursor = Cursors.WaitCursor
            InitializeProgressFeedback()
            TSB_Save.Enabled = False
            SelControlsChanged()
            Try
                ' A current project that has a data connection is released before the new one is
                ' loaded.
                If Context.Formular IsNot Nothing AndAlso Context.Formular.HasDataConnect Then
                    Context.Formular = Nothing
                End If
                Dim attr As New FormularAttributes
                Dim newFormular As FormularProject = FormularProject.Load(path, Context.LicenseManager, attr)
                Context.LoadDialog.Visible = False 'Sonst wird das LoadDialog-Form ins Hintergrundlgen verschoben =>macht der User
                ' A LicenseSkipElements warning throws here, and the FormularLoadException catch
                ' below handles it.
                HandleFormularLoadWarnings(newFormular, newFormular.GetLoadWarnings())
                If newFormular.HasDataConnect AndAlso newFormular.DataConnect.IsReadOnly Then Context.ErrorHandling.HandleDataConnectReadOnly()
                ' Checked again because the load and the warning dialogs above can run long enough
                ' for the window to be closed.
                If IsDisposed Then Throw New InvalidOperationException("Das MainWindow ist bereits freigegeben (nach Laden des Formulars)")
                Context.Formular = newFormular
                HandleFormularLoadWarningsAfterFormularLoaded(newFormular, newFormular.GetLoadWarnings())
                ' Runs last, and its errors never fail the load.
                CheckDataConnectMapping(newFormular)
            Catch ex As FormularLoadException
                Context.LoadDialog.CloseDialog()
                Select Case ex.Reason
                    Case LoadExceptionReason.IncompatibleProgramVersion
                        Dim userLoadNewVersion As Boolean = Context.Interactions.AskUser($"Dieses Formular ist nicht kompatibel mit dieser Version des FormPrinters. Es wird mindestens die Version {ex.Informations(0)} benötigt.{vbNewLine} Soll nach einer neueren Version des FormPrinters gesucht werden?", NotificationLevel.Warning)
                        If userLoadNewVersion Then
                            Updates.CheckForNewUpdates(Me, True, False)
                        End If
                    Case LoadExceptionReason.MissingLicenseFeature
                        Dim missingFeature As Feature() = CType(ex.Data.Item("MissingFeatures"), Feature())
                        Dim loadedAfterChangedLicense As Boolean = ReloadAfterHandleFormularMissingFatures(missingFeature, path)
                        If loadedAfterChangedLicense Then
                            ' Calls itself again after the licence dialog returns OK. The
                            ' recursion ends when the load succeeds or the user declines the
                            ' dialog.
                            Dim success As Boolean = Formular_OpenInternal(path) 'Erneuter Load nach Edition-Erhöhung.
                            Return success
                        End If
                    Case Else
                        Dim errorHandler As New FormularErrorHandler(Context.Interactions)
                        errorHandler.HandleLoadExceptionOnlyInformUser(ex, path)
                End Select
                ' Reached for every handled reason except a successful reload.
                Context.Formular = Nothing
                Return False
            Catch ex As FileLoadException
                Context.Formular = Nothing
                Return False
            End Try
            ' Undo and redo are turned on only after the project has loaded and been assigned.
            Context.Formular.EnableUndoRedo = True
            Context.Config.PushLastOpenForm(path)
            ' The tooltip is a one-time hint: the flag is cleared after it is shown, and the
            ' asynchronous save below persists that.
            If Context.Config.FlagsInternal(FlagPropertiesInternal.ShowIntroductionToolTip) Then
                ShowIntroductionToolTip()
                Context.Config.FlagsInternal(FlagPropertiesInternal.ShowIntroductionToolTip) = False
            End If
            Context.Config.Save_async()
            Context.Modus = SelectableControlBase.Modie.Default
            FocusFirstControl(AWS_Main)
            Return True
        Catch ex As ObjectDisposedException
            Return False
        Catch ex As Exception
            Context.LoadDialog.Visible = False
            MsgBox("Das Formular konnte nicht erfolgreich geladen werden. Wenden Sie sich ggf. an den Support. Aufgetretener Fehler:" &
                   vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            formularLogger.Error("Formular konnte nicht geöffnet werden", ex)
            Context.Formular = Nothing
            Return False
        Finally
            ' Runs on every path, including the early Return in the load-exception handler, so the
            ' progress dialog never stays open.
            Context.LoadDialog.CloseDialog()
            Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Each load creates its own progress dialog and stores it in Context.LoadDialog, which the
    ''' load steps hide or close.
    ''' </summary>
    Private Sub InitializeProgressFeedback()
        Context.LoadDialog = New ProcessWindow With {.ProcessStatus = "Formular laden..."}
        Context.LoadDialog.ShowDialogAsync(1500, Bounds, Nothing)
    End Sub

    ''' <summary>
    ''' Moves CouldNotLoadDataConnect warnings to the end: [A, DC, B] becomes [A, B, DC]. Except
    ''' also drops repeated warnings among the others, by Warning's equality.
    ''' </summary>
    Private Shared Function SortWarningToMsgOrder(originalOrder As IEnumerable(Of Warning)) As IEnumerable(Of Warning)
        'Bei diesen Warnings sollten andere Meldungen zuerst behandelt werden
        Dim warningsWith2ndLevel As Warning() = (From v In originalOrder Where v.Reason = WarningReason.CouldNotLoadDataConnect).ToArray()
        Return originalOrder.Except(warningsWith2ndLevel).Concat(warningsWith2ndLevel)
    End Function

    ''' <summary>
    ''' A LicenseSkipElements warning throws at once, so no warnings after it in the sequence are
    ''' handled. UnknownDatabaseConnectionName is left for the second round.
    ''' </summary>
    Private Sub HandleFormularLoadWarnings(newFormular As FormularProject, warnings As IEnumerable(Of Warning))
        Dim warningsInSequence As IEnumerable(Of Warning) = SortWarningToMsgOrder(warnings)
        'Warning abarbeiten
        For Each warningType As Warning In warningsInSequence
            Select Case warningType.Reason
                Case WarningReason.LicenseSkipElements
                    Throw FormularLoadException.CreateMissingFeatureLoadException(CType(warningType.Data, Feature()))
                Case WarningReason.UnknownElements
                    Dim userWillLoadNewVersion As Boolean = MsgBox("Ein oder mehrere Steuerelemente wurden nicht geladen, da sie in dieser Version des FormPrinters nicht verarbeitet werden können. Soll nach einer neueren Version des FormPrinters gesucht werden, die dieses Steuerelement möglicherweise unterstützt?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes
                    If userWillLoadNewVersion Then Updates.CheckForNewUpdates(Me, True, False)
                Case WarningReason.CouldNotLoadDataConnect
                    ' The exception is expected as the first data item; a placeholder exception is
                    ' used if none was stored.
                    Dim ex As Exception = CType(warningType.Data.FirstOrDefault(), Exception)
                    If ex Is Nothing Then ex = New Exception("Unbekannter Fehler - das FormularProject hat die Exception nicht in den Warnings hinterlegt")
                    Context.ErrorHandling.HandleDataConnectLoadError(newFormular, ex)
                Case WarningReason.UnknownDatabaseConnectionName
                    'Hier nichts tuen, passiert in HandleFormularLoadWarningsAfterFormularLoaded
                Case WarningReason.ReplaceNotLoadableFonts
                    ' Lists the replaced fonts one per line below the message.
                    Context.Interactions.InformUser("Mindestens eine im Formular verwendete Schriftart ist auf dem System nicht verfügbar und wurde ersetzt: " &
                                                    vbNewLine & vbNewLine & String.Join(vbNewLine, warningType.Data), NotificationLevel.Warning)
                Case Else
                    guiLogger.Error("Unbekannte Formular Load Warning: " & warningType.Reason.ToString)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Only UnknownDatabaseConnectionName is handled here, because its message needs the connection
    ''' name of the project that has now been loaded.
    ''' </summary>
    Private Shared Sub HandleFormularLoadWarningsAfterFormularLoaded(newFormular As FormularProject, warnings As IEnumerable(Of Warning))
        Dim warningsInSequence As IEnumerable(Of Warning) = SortWarningToMsgOrder(warnings)
        'Warning abarbeiten
        For Each warningType As Warning In warningsInSequence
            Select Case warningType.Reason
                Case WarningReason.UnknownDatabaseConnectionName
                    Context.Interactions.InformUser($"Die Datenbankverbindung mit dem Namen ""{newFormular.DatabaseProperties.ConnectionName}"" ist nicht konfiguriert. Bitte klicken Sie auf Extras-->Datenbank-Verbindung und dann auf ""Bearbeiten"", um den entsprechenden ConnectionString zu hinterlegen.", NotificationLevel.Warning)
                Case Else
                    'Nicht behandelte Warnings ignorieren
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Errors in the column-order check are only logged, so the open still succeeds.
    ''' </summary>
    Private Shared Sub CheckDataConnectMapping(formular As FormularProject)
        Try
            If formular.HasDataConnect Then
                Dim selControls As SelectableControlBase() = formular.SelControls.ToArray
                formular.DataConnect.CheckAndCorrectColumnOrder(selControls)
            End If
        Catch ex As Exception
            'Ignore it, kann ein Problem beim Umstellen auf Version 5 sein.
            guiLogger.Error("Fehler bei der Validierung der DataConnect-Spalten", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Offers the edition with the lowest FeatureScore among those that cover the missing features.
    ''' With no such edition, it informs the user and returns False. Otherwise it returns True only
    ''' when the dialog closes with OK, which makes the caller load the file again.
    ''' </summary>
    Private Function ReloadAfterHandleFormularMissingFatures(missingFeatures As IReadOnlyCollection(Of Feature), formularPath As String) As Boolean
        Dim choosenEdition As Edition = (From v In Context.LicenseManager.NeededEditions(missingFeatures.ToArray()) Order By v.FeatureScore).FirstOrDefault
        Dim formularName As String = Path.GetFileNameWithoutExtension(formularPath)
        If choosenEdition Is Nothing Then
            'Keine weiteren Elemente zum laden
            Context.ErrorHandling.InformUserForMissingFeatures(missingFeatures)
            Return False
        End If
        Using licenseChangeDia As New OpenFormularInDemoModusDialog(Context.LicenseManager, missingFeatures, choosenEdition, formularName)
            Return licenseChangeDia.ShowDialog(Me) = DialogResult.OK
        End Using
    End Function

#Region "Seiten handling"

    ''' <summary>
    ''' Inserts after the last selected page: with index 2 selected, the new page goes to position
    ''' 3.
    ''' </summary>
    Private Sub Formular_NewPage()
        Formular_NewPage(PS_PageSlider.SelectedItems.LastSelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' Exits before opening an undo container if the licence does not allow more pages. The insert
    ''' and the template change are undone as one step.
    ''' </summary>
    Private Sub Formular_NewPage(InsertIndex As Integer)
        If Not Context.LicenseManager.HasPermissionAfterPromotion(FormPrinter.App.Core.License.Features.MultiPages) Then Exit Sub
        Context.Formular.UndoRedoManager.OpenUndoContainer(Nothing)
        Dim NewPage As New AppWorkspace.AppWorkspace.AppWorkspacePage(Context.Formular.Format, Context.CanvasMargin)
        Context.Formular.Pages.Insert(InsertIndex, NewPage)
        Workspace.SelectedPage = NewPage
        SelPage_ChangeSchablone()
        Context.Formular.UndoRedoManager.CloseUndoContainer()
    End Sub

#End Region

#Region "Save"

    ''' <summary>
    ''' The save dialog opens when a new location is requested, the project has never been saved, or
    ''' the file is read-only. A legacy .fmp path asks first: Yes saves as .fmpx under the same name
    ''' and opens the dialog only if that file already exists; No opens the dialog with the .fmpx
    ''' name suggested; Cancel stops the save.
    ''' </summary>
    Public Function Formular_Save(Optional newSaveLocation As Boolean = False, Optional saveGeneralConfigOnly As Boolean = False) As Boolean
        Dim actualSavepath As String = Context.Formular.SavePath
        Dim updatedNewPath As String = Nothing
        Dim saveFileDialogSpecified As Boolean = newSaveLocation Or actualSavepath Is Nothing Or Context.Formular.FileIsReadonly
        Dim important As Boolean = False
        ' Called before every save attempt, including ones the user cancels later.
        RemoveMergeLines()
        If Not saveFileDialogSpecified Then
            Dim fi As New FileInfo(Context.Formular.SavePath)
            ' FileInfo.Extension includes the dot, so Substring(1) drops it before the comparison.
            If fi.Extension.Length > 0 AndAlso fi.Extension.Substring(1).ToLower = "fmp" Then
                Dim savehandlingMsg As MsgBoxResult = MsgBox("Das Formular kann nicht mehr wie bisher im .FMP-Format gespeichert werden - Soll das Formular unter gleichen Namen im neuen .fmpx-Format gespeichert werden?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Information, Context.MsgBoxÜberschrift & " - Neues Dateiformat")
                important = True
                ' Replaces the last three characters: C:\x\a.fmp becomes C:\x\a.fmpx.
                updatedNewPath = actualSavepath.Substring(0, actualSavepath.Length - 3) & "fmpx"
                If savehandlingMsg = MsgBoxResult.Yes Then
                    actualSavepath = updatedNewPath
                    saveFileDialogSpecified = File.Exists(actualSavepath)
                ElseIf savehandlingMsg = MsgBoxResult.No Then
                    saveFileDialogSpecified = True
                ElseIf savehandlingMsg = MsgBoxResult.Cancel Then
                    Return False
                End If
            End If
        End If
        If saveFileDialogSpecified Then
            ' The suggested name is Nothing unless a legacy .fmp path was converted above; closing
            ' the dialog without a choice cancels the save.
            actualSavepath = Dialogs.Dialogs.ShowDialog_SaveFormular(updatedNewPath)
            If actualSavepath Is Nothing Then Return False
        End If
        Try
            Dim returnValue As IEnumerable(Of Warning)
            If saveGeneralConfigOnly Then
                ' A config-only save does not refresh the file thumbnail.
                returnValue = Context.Formular.SaveGeneralConfigOnly(actualSavepath)
            Else
                returnValue = Context.Formular.Save(actualSavepath)
                Context.Thumbnails.CreateOrUpdateFileThumbnail(actualSavepath)
            End If
            TSB_Save.Enabled = False
            ' The recent-files list and the title are updated only when the path may have changed,
            ' that is after the dialog or a format conversion.
            If saveFileDialogSpecified OrElse important Then
                Context.Config.PushLastOpenForm(actualSavepath)
                Context.Config.Save_async()
                UpdateTitle()
            End If
            ' Save warnings are reported after the save has already counted as a success.
            HandleFormularSaveWarnings(returnValue)
            Return True
        Catch ex As IOException
            ' The inner exception's message is preferred because it usually names the real cause.
            Dim errMsgSelect As String = If(ex.InnerException Is Nothing, ex.Message, ex.InnerException.Message)
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is UnauthorizedAccessException Then
                Dim dia As New FileInfo(actualSavepath)
                ' The read-only attribute separates a write-protected file from other access
                ' denials.
                If dia.Exists AndAlso (dia.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    MsgBox("Die Datei kann nicht gespeichert werden, da sie schreibgeschützt ist.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                Else
                    MsgBox("Der Zugriff auf die Datei ist aus folgendem Grund fehlgeschlagen: " & vbNewLine & vbNewLine & errMsgSelect, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                End If
            Else
                MsgBox("Beim Speichern des Formulars ist ein Fehler aufgetreten: " & vbNewLine & vbNewLine & errMsgSelect, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            End If
        Catch ex As Exception
            MsgBox("Beim Speichern des Formulars ist ein unbekannter Fehler aufgetreten. Kontaktieren Sie den Support, falls das Problem wiederholt auftritt.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            formularLogger.Error("Formular konnte nicht gespeichert werden", ex)
        End Try
        ' Reached only after one of the catch blocks has reported an error.
        Return False
    End Function

    ''' <summary>
    ''' Only CouldNotSaveDataConnect warnings are acted on, and others are skipped. Its exception is
    ''' expected as the first data item; otherwise the warning is only logged.
    ''' </summary>
    Private Shared Sub HandleFormularSaveWarnings(saveWarnings As IEnumerable(Of Warning))
        For Each warn As Warning In saveWarnings
            If warn.Reason = WarningReason.CouldNotSaveDataConnect Then
                If warn.Data.Any() AndAlso TypeOf warn.Data.First Is Exception Then
                    Context.ErrorHandling.HandleFormularDataConnectSaveException(CType(warn.Data.First, Exception))
                Else
                    guiLogger.Error("SaveWarning konnte nicht behandelt werden. Warning: " & warn.Reason.ToString)
                End If
            End If
        Next
    End Sub

#End Region

#End Region

End Class
End Namespace
