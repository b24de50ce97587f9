' Checks a downloaded XML update log for versions newer than the running program, shows their
' merged change notes in this dialog, and on confirmation downloads and unpacks the files on a
' worker thread before closing the main window so the update can be applied. CheckForNewUpdates
' must run first: it fills updateLogFile and newUpdates, which AskUserIfInstallSlowUpdates may
' narrow and InstallNewUpdate then reads. Closing the dialog without the "later" button records
' the offered version as skipped in the config. Before closing the main window, InstallNewUpdate
' sets IsUpdated and AktVersion; on the next start the shared CheckIfProgrammUpdated compares them
' with the running version and runs per-version follow-up steps.
Imports System.Net
Imports System.Net.Http
Imports System.IO
Imports System.Threading
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Common.Utils
Imports System.Xml.Linq

Namespace Gui_FP.Gui.FPWindows
Public Class Updates
    ''' <summary>
    ''' Marks a dotNetVersion attribute that names a .NET Core or .NET 5+ runtime. It is matched
    ''' case-insensitively and cut off before parsing, so "core 6.0" yields version 6.0.
    ''' </summary>
    Private Const DotNetCorePraefix$ = "core "
    ''' <summary>
    ''' Shared logger named "Update", created for the assembly that defines Context.
    ''' </summary>
    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "Update")

    ''' <summary>
    ''' Version string of the last element of newUpdates, set only when updates are offered. While
    ''' it is Nothing, FormClosing records no skipped version.
    ''' </summary>
    Private updateableVersion$ = Nothing
    Private ReadOnly httpClientFactory As App.Common.IOTools.IHttpClientFactory

#Region "Fields"

    ''' Should the Updates-form be close without hit the ok-button (cancel updates) and skip this Update?
    Private _closeWithoutOk As Boolean = True
    ''' <summary>
    ''' Set while the worker thread installs, so the user cannot close the dialog mid-download.
    ''' Every exit path of InstallNewUpdate that keeps the program running clears it again.
    ''' </summary>
    Private _blockUserClose As Boolean = False
    ''' <summary>
    ''' True for silent checks (no OK message). GetNewUpdates then hides silent-skip updates and the
    ''' version the user already skipped.
    ''' </summary>
    Private _hideSilentSkippedUpdates As Boolean = False

    ''' <summary>
    ''' Set by GetNewUpdates when the OS filter removed updates. CheckForNewUpdates reads it to pick
    ''' the "newest for this OS" message.
    ''' </summary>
    Private _hasUpdatesCannotInstallOnWinXp As Boolean = False
    Private _hasUpdatesCannotInstallOnWinVista As Boolean = False

    'Should better been a local fields
    Private updateLogFile As XElement = Nothing 'Saves the local update log file.
    ''' <summary>
    ''' Kept in log-file order. The code treats the last element as the newest update, for the
    ''' heading, the skip version and the needed framework.
    ''' </summary>
    Private newUpdates As IEnumerable(Of XElement) = {} 'Saves newer updates then the current program version.
    ''' <summary>
    ''' Non-empty only when the user accepted a framework install. InstallNewUpdate passes it to the
    ''' updater as an INSTALL_Framework argument.
    ''' </summary>
    Private neededNewFrameworkVersion$ = ""

#End Region

#Region "Initializing"
    ''' <summary>
    ''' Handlers are wired in Load rather than here. The HTTP client factory comes from Context, so
    ''' GetUpdateLogFile needs it set before any check.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        httpClientFactory = Context.HttpClientFactory
    End Sub

    Private Sub Updates_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RegisterInterfaceHandlings()
    End Sub

    Private Sub Updates_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only user-initiated closes are blocked. Programmatic closes marshalled from the worker
        ' thread still pass.
        If (e.CloseReason = CloseReason.UserClosing AndAlso Me._blockUserClose) Then
            e.Cancel = True
        ElseIf Me._closeWithoutOk AndAlso updateableVersion IsNot Nothing Then
            Dim Version = New System.Version(updateableVersion)
            If Context.Config.UpdateSettings.SkipVersion < Version Then Context.Config.UpdateSettings.SkipVersion = Version
        End If

        ' The form disposes itself on every accepted close, so each check needs a new instance
        ' before it can be shown again.
        If Not e.Cancel Then Dispose()
    End Sub

    Private Sub RegisterInterfaceHandlings()
        ' Writes the checkbox state straight into the config on every change, without waiting for
        ' a button.
        AddHandler cb_searchUpdates.CheckedChanged, Sub() Context.Config.UpdateSettings.AutoCheckUpdate = cb_searchUpdates.Checked

        ' Leaves _closeWithoutOk True, so FormClosing records the version as skipped.
        AddHandler B_nichtAktualisieren.Click, AddressOf Close 'Cancel updates and close.
        ' Clearing the flag before Close keeps the version unskipped, so the next check offers it
        ' again.
        AddHandler B_SpäterAktualisieren.Click, Sub()
                                                    Me._closeWithoutOk = False
                                                    Me.Close()
                                                End Sub
    End Sub
#End Region

#Region "Checking new updates"
    ''' Checks if the current time is out of a defined period to search for updates.
    Public Shared Function ShouldSearchForUpdates() As Boolean
        ' TimeSpan.Days counts whole days only. The result is True when the last update was at
        ' most 3 days ago, or the last search at least 4 days ago. Example: last update 10 days
        ' ago and last search 2 days ago gives False; with the last search 5 days ago it gives
        ' True.
        Dim DiffLastUpdate = DateTime.Now - Context.Config.UpdateSettings.LastUpdate
        Dim DiffLastSearchForUpdates = DateTime.Now - Context.Config.UpdateSettings.LastSearchForUpdates

        Return DiffLastUpdate.Days <= 3 OrElse (Not DiffLastSearchForUpdates.Days < 4)
    End Function

    ''' <summary>
    ''' Returns True only when updates were found, whether shown modally or left populated for a
    ''' caller that passes no owner. It returns False when nothing is found or any step throws.
    ''' showOkMessage marks an interactive check: wait cursor, result messages, and no silent/skip
    ''' filtering.
    ''' </summary>
    Public Function CheckForNewUpdates(ByRef ownerForm As Form, Optional showOkMessage As Boolean = False,
                                        Optional prepareAdvertisingWindow As Boolean = False) As Boolean
        Try

            If showOkMessage Then Context.MainForm.Cursor = Cursors.WaitCursor

            ' A network or parse failure jumps to the Catch block, which clears both fields and
            ' leaves LastSearchForUpdates unchanged.
            updateLogFile = GetUpdateLogFile()

            _hideSilentSkippedUpdates = Not showOkMessage
            newUpdates = GetNewUpdates(updateLogFile, _hideSilentSkippedUpdates).ToArray

            If newUpdates.Any Then
                Dim Neuerungsliste As New List(Of String)
                For Each up In newUpdates
                    ' Each update's first description is split on LF. Lines are trimmed, and blank
                    ' or already-listed lines are dropped across all updates in first-seen order,
                    ' so "Fix X" named by two updates appears once.
                    Dim updateset() = up.Elements("description").First.Value.Split(ControlChars.Lf)

                    For i = 0 To updateset.Length - 1
                        Dim s As String = updateset(i).Trim
                        If s <> "" AndAlso Not Neuerungsliste.Contains(s) Then Neuerungsliste.Add(s)
                    Next
                Next

                ' Reset before ShowDialog, because the dialog blocks this call until it is closed.
                If showOkMessage Then Context.MainForm.Cursor = Cursors.Default

                'Zeige Neuerungen an.
                TB_Neuerungen.Text = ""
                For Each Zeile In Neuerungsliste : TB_Neuerungen.Text &= Zeile & vbNewLine : Next

                updateableVersion = newUpdates.Last.@version

                L_Überschrift.Text = $"Eine neue Version ist verfügbar (Version {newUpdates.Last.@version})"

                cb_searchUpdates.Checked = Context.Config.UpdateSettings.AutoCheckUpdate

                If Not ownerForm Is Nothing Then
                    ' Blocks until the dialog closes; any install runs from inside it through the
                    ' button handler.
                    Me.ShowDialog(ownerForm)
                    Return True
                Else
                    ' The form is not shown here. The caller can use the filled text, heading and
                    ' version.
                    Return True 'Use this branch for show the update in the advertising window.
                End If
            Else
                ' Messages appear only for interactive checks, and the XP flag takes precedence
                ' over the Vista flag.
                If showOkMessage Then
                    If _hasUpdatesCannotInstallOnWinXp Then
                        MsgBox($"Sie verwenden die neuste FormPrinter-Version, die für Windows XP verfügbar ist (Version {Context.Programmversion }).{vbNewLine & vbNewLine}Es gibt jedoch Verbesserungen des FormPrinters, die nicht mehr unter Windows XP installiert werden können.",
                           MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                    ElseIf _hasUpdatesCannotInstallOnWinVista Then
                        MsgBox($"Sie verwenden die neuste FormPrinter-Version, die für Windows Vista verfügbar ist (Version {Context.Programmversion }).{vbNewLine & vbNewLine}Es gibt jedoch Verbesserungen des FormPrinters, die nicht mehr unter Windows Vista installiert werden können.",
                           MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                    Else
                        MsgBox($"Das Programm ist aktuell (Version {Context.Programmversion })",
                           MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                    End If
                End If
            End If

            ' Reached after a successful check, including after the dialog closes. A failed check
            ' leaves the date old, so ShouldSearchForUpdates keeps allowing retries.
            Context.Config.UpdateSettings.LastSearchForUpdates = DateTime.Today
        Catch ex As Exception
            If showOkMessage Then MsgBox("Bei der Suche nach Updates ist ein Fehler aufgetreten. Stellen Sie sicher, dass Sie eine Internetverbindung haben. Versuchen Sie es sonst später noch einmal.",
                                         MsgBoxStyle.Exclamation, "Updatesuche fehlgeschlagen")

            newUpdates = Nothing
            updateLogFile = Nothing
        End Try
        ' Covers the no-update and failure paths; the found-update path already reset the cursor
        ' and returned.
        If showOkMessage Then Context.MainForm.Cursor = Cursors.Default

        Return False
    End Function


    ''' <summary>
    ''' Blocks on .Result synchronously. HTTP or XML errors surface as exceptions to
    ''' CheckForNewUpdates. The file name appended to the URL depends on the license edition.
    ''' </summary>
    Private Function GetUpdateLogFile() As XElement
        Using hc = httpClientFactory.CreateHttpClient()
            Dim responseText = hc.GetStringAsync(Weblinks.UrlUpdates & GetUpdateFileName).Result
            Return XElement.Parse(responseText)
        End Using
    End Function

    ''' <summary>
    ''' Maps each known edition key to its own log file; any other key appends nothing to the base
    ''' URL.
    ''' </summary>
    Private Shared Function GetUpdateFileName$()
        Select Case Context.LicenseManager.License.EditionKey
            Case App.Core.License.Editions.FreeEdition.Key
                Return "log_free.xml"
            Case App.Core.License.Editions.ProfessionalEdition.Key
                Return "log_pay.xml"
            Case App.Core.License.Editions.BusinessEdition.Key
                Return "log_business.xml"

            Case Else
                Return ""
        End Select
    End Function

    ''' Checks if updates on the update-server are newer then the current version.
    Private Function GetNewUpdates(updateLogFile As XElement, hideSilentandSkippedUpdates As Boolean) As IEnumerable(Of XElement)
        ' last_release caps the range. Updates above it are never offered, even when they are
        ' listed.
        Dim lastReleaseVersion = New Version(updateLogFile.Elements("last_release").First.Value)
        ' Keeps versions above the running one and up to last_release. TakeWhile always keeps the
        ' first and stops before the next one marked updatestop. Example: running 5.0 with 5.1,
        ' 5.2 (updatestop) and 5.3 offers only 5.1. A missing updatestop attribute converts to
        ' False.
        Dim updates As IEnumerable(Of XElement) = updateLogFile.Elements("update").
            Where(Function(elem) New System.Version(elem.@version) > Context.AppVersion _
                  AndAlso New System.Version(elem.@version) <= lastReleaseVersion).
            TakeWhile(Function(elem, index) index = 0 OrElse Not Convert.ToBoolean(elem.@updatestop))

        ' Walks from the newest update backwards and collects the run of updates that list the
        ' running version under hidebysilentupdate. The run stops at the first one that does not.
        ' When not hiding, the condition is False at once and the run is empty.
        Dim skipedUpdates As IEnumerable(Of XElement) = updates.Reverse.
            TakeWhile(Function(elem) hideSilentandSkippedUpdates AndAlso
                                 elem.Elements("hidebysilentupdate").Elements("version").Any(Function(version) New Version(version.Value) = Context.AppVersion))

        ' Major version below 6 keeps only updates built for framework 3.5 or 4.0. The flag notes
        ' whether any update was dropped.
        If Environment.OSVersion.Version.Major < 6 Then
            Dim xpCompatibleUpdates = updates.Where(Function(v) v.@dotNetVersion = "3.5" Or v.@dotNetVersion = "4.0"). _
                ToArray
            _hasUpdatesCannotInstallOnWinXp = (xpCompatibleUpdates.Count < updates.Count)
            updates = xpCompatibleUpdates
        ElseIf Environment.OSVersion.Version < New Version("6.1") Then 'Windows Vista
            ' Drops updates whose dotNetVersion carries the core prefix.
            Dim vistaCompatibleUpdates = updates.Where(Function(v) Not v.@dotNetVersion.StartsWith(DotNetCorePraefix, StringComparison.InvariantCultureIgnoreCase)).ToArray

            _hasUpdatesCannotInstallOnWinVista = (vistaCompatibleUpdates.Count < updates.Count)
            updates = vistaCompatibleUpdates
        End If

        ' Removes the hidden silent-skip updates after the OS filtering.
        updates = updates.Except(skipedUpdates)


        ' Suppression needs an exact match, so a version newer than SkipVersion is still offered
        ' on silent checks.
        If hideSilentandSkippedUpdates AndAlso
           updates.Any AndAlso New Version(updates.Last.@version) = Context.Config.UpdateSettings.SkipVersion Then

            Return {}
        Else
            Return updates
        End If
    End Function

    ''' Returns only the Updates, which can install without run the new full Installation of the .NET-Framework.
    Private Shared Function GetInstallableWithoutNewInstallation(updates As IEnumerable(Of XElement)) As IEnumerable(Of XElement)
        ' Keeps updates whose dotNetVersion string exactly equals an installed framework version,
        ' plus core updates whose runtime is installed. The result is sorted by the numeric id
        ' attribute, so Integer.Parse throws when an id is missing or not a number.
        Dim installedDotNetVersions As IEnumerable(Of String)
        Try
            installedDotNetVersions = SystemUtils.GetInstalledFrameworkVersions()
        Catch ex As Exception
            ' No Windows registry to read (e.g. under Mono): no framework version counts as installed.
            logger.Info("Installierte .NET-Framework-Versionen konnten nicht ermittelt werden", ex)
            installedDotNetVersions = {}
        End Try
        ' Not wrapped in a Try, so an exception here reaches AskUserIfInstallSlowUpdates and the
        ' button handler.
        Dim installedDotNetCoreVersions = SystemUtils.GetInstalledDotNetCoreVersions()

        Dim DotNetCoreSlowUpdates = updates.
            Where(Function(x) RunOnInstalledCoreRuntimes(
                    GetDotNetCoreVersion(x.@dotNetVersion),
                    installedDotNetCoreVersions)).ToArray

        Dim SlowUpdates = updates.Where(Function(v) installedDotNetVersions.Contains(v.@dotNetVersion)). _
            Concat(DotNetCoreSlowUpdates)

        Return SlowUpdates.OrderBy(Function(x) Integer.Parse(x.@id))
    End Function

    ''' <summary>
    ''' Needs an installed runtime with the same major version and at least the required version.
    ''' Example: 6.0.5 is met by 6.0.10 but not by 7.0.0. A Nothing argument (non-core update) gives
    ''' False.
    ''' </summary>
    Private Shared Function RunOnInstalledCoreRuntimes(requiredVersion As Version, installedDotNetCoreRuntimes As IEnumerable(Of Version)) As Boolean
        If requiredVersion Is Nothing Then Return False

        Dim installableVersions = installedDotNetCoreRuntimes.Where(Function(v) v.Major = requiredVersion.Major)
        Return installableVersions.Any(Function(v) v >= requiredVersion)
    End Function

    Private Shared Function GetDotNetCoreVersion(updateVersionString$) As Version
        ' "Core 6.0" gives 6.0, "4.8" gives Nothing. A malformed rest after the prefix makes New
        ' Version throw.
        If updateVersionString.StartsWith(DotNetCorePraefix, StringComparison.InvariantCultureIgnoreCase) Then
            Dim substring$ = updateVersionString.Substring(DotNetCorePraefix.Length)
            Return New Version(substring)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Declining a needed framework with nothing installable marks the version as skipped and
    ''' closes the dialog. Otherwise the handler locks the UI and starts InstallNewUpdate on its own
    ''' thread.
    ''' </summary>
    Private Sub InstallNewUpdates() Handles B_JetztAktualisieren.Click
        If Not AskUserIfInstallSlowUpdates() Then
            _closeWithoutOk = True
            Me.Close()
            Exit Sub
        End If

        If Not newUpdates.Any Then
            Context.Interactions.InformUser("Es wurden keine Updates installiert.", NotificationLevel.Information)
            _closeWithoutOk = True
            Me.Close()
            Exit Sub
        End If

        ' The UI stays locked until the worker thread closes the dialog on failure or closes the
        ' main form on success.
        B_JetztAktualisieren.Enabled = False
        B_nichtAktualisieren.Enabled = False
        B_SpäterAktualisieren.Enabled = False
        cb_searchUpdates.Enabled = False
        TB_Neuerungen.Visible = False
        L_Status.Visible = True
        PB_Action.Visible = True
        _blockUserClose = True

        ' The downloads run off the UI thread, so the UI stays responsive; SetStatus marshals the
        ' status text back.
        Dim Update As New Thread(AddressOf InstallNewUpdate)
        GuiLogic.ThreadLauncher2.StartThreadWithFailMsg(Update)
    End Sub

    ''' Return True, if the user wants to updates all updates
    Private Function AskUserIfInstallSlowUpdates() As Boolean
        ' When some update needs a framework that is missing, the user is asked about the newest
        ' update's framework. On refusal newUpdates shrinks to what installs without it, or
        ' becomes empty and False is returned. Example: three updates, the last needing core 6
        ' while the first two run on the installed framework; declining keeps the first two.
        Dim installableWithoutNewDotNetInstallation = GetInstallableWithoutNewInstallation(newUpdates).ToArray

        If installableWithoutNewDotNetInstallation.Count < newUpdates.Count Then
            neededNewFrameworkVersion = newUpdates.Last.@dotNetVersion

            Dim formatedFrameworkVersion$ 'Displays the core version or the framework version
            Dim dotNetCoreVersion = GetDotNetCoreVersion(neededNewFrameworkVersion)

            If dotNetCoreVersion Is Nothing Then
                formatedFrameworkVersion = $"{neededNewFrameworkVersion} des .NET Frameworks"
            Else
                ' ToString(2) keeps major.minor, so "core 3.1.2" shows as 3.1 with the .NET Core
                ' wording, while 5.0 and later get the plain .NET wording.
                If dotNetCoreVersion < New Version("5.0") Then
                    formatedFrameworkVersion = dotNetCoreVersion.ToString(2) & " des .NET Core-Frameworks"
                Else
                    formatedFrameworkVersion = dotNetCoreVersion.ToString(2) & " des .NET Frameworks"
                End If
            End If

            If Not Context.Interactions.AskUser(
                $"Für dieses Update muss die Version {formatedFrameworkVersion} installiert werden. Die Installation nimmt einen Moment Zeit in Anspruch, wird aber automatisch ausgeführt. Vorgang fortfahren?",
                NotificationLevel.Information) Then

                If installableWithoutNewDotNetInstallation.Any Then
                    'If the .NET Framework is not installed, but the OS is installed, an user can install these Update to increase further updates.
                    Context.Interactions.InformUser(
                        "Es wird auf eine aktuellere, aber nicht die aktuellste Version geupdated. Für dieses Update muss die neuste Version des .Net Framework nicht installiert werden.",
                        NotificationLevel.Information)
                    ' The narrowed list also decides which files InstallNewUpdate downloads.
                    newUpdates = installableWithoutNewDotNetInstallation
                Else
                    'The latest Update needs a .Net Framework, but the .Net Framework is not installed. User aborted the installation so it was nothing to do.
                    newUpdates = {}
                    Return False
                End If

                ' Reached only on the narrowing path, so the updater gets no framework install
                ' argument.
                neededNewFrameworkVersion = ""
            End If

        End If

        Return True
    End Function


    ''' <summary>
    ''' Called from the worker thread; Invoke runs the change on the UI thread. Any error is
    ''' swallowed, so a status update never aborts the install.
    ''' </summary>
    Private Sub SetStatus(newStatus As String)
        Try
            L_Status.Invoke(Sub() L_Status.Text = newStatus)
        Catch ex As Exception

        End Try
    End Sub

    ''' Checks if the Programm is updated and perform some actions if so.
    Public Shared Sub CheckIfProgrammUpdated()
        ' IsUpdated and AktVersion were written by InstallNewUpdate before shutdown. If the
        ' running version now differs from AktVersion, the update succeeded and the follow-up
        ' steps run; otherwise a failure message appears. Both flags are reset in either case, so
        ' this runs once per update.
        Dim UpdateInfo = Context.Config.UpdateSettings

        If UpdateInfo.IsUpdated Then
            Dim OldVersion = New Version(UpdateInfo.AktVersion)

            If OldVersion <> Context.AppVersion Then
                'Das Update wurde erfolgreich durchgeführt
                Dim i As Integer = 0
                ' Polls for the updater executable to disappear, at most 20 times 200 ms, about 4
                ' seconds, and logs the wait.
                Dim UpdaterFinish = Stopwatch.StartNew()
                While File.Exists(AppDomain.CurrentDomain.BaseDirectory & "/FormPrinter_Updater.exe")
                    Cursor.Current = Cursors.WaitCursor
                    i += 1
                    Thread.Sleep(200)
                    If i = 20 Then Exit While
                End While
                If i > 0 Then logger.InfoFormat("Auf das beenden der FormPrinter_Updater {0} Millisekunden gewartet.", UpdaterFinish.ElapsedMilliseconds)
                Cursor.Current = Cursors.Default

                ' Only upgrades from below 4.0.0 check the FMPX registration. A failure opens the
                ' help page and sets CheckFmpx, so the ElseIf branch checks again on the next
                ' start.
                If Not FmpxRegistered() AndAlso OldVersion < New Version("4.0.0") Then
                    MsgBox($"Das Programm wurde auf die Version {Context.Programmversion } aktualisiert, jedoch konnte das neue Dateiformat nicht registriert werden. Auf der Webseite des FormPrinters erfahren Sie die weitere Vorgehensweise.",
                           MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)

                    Dialogs.Dialogs.OpenUrl(Weblinks.UrlFmpxFehler)
                    Context.Config.UpdateSettings.CheckFmpx = True
                Else
                    MsgBox($"Das Programm wurde erfolgreich aktualisiert (Version {Context.Programmversion })",
                           MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                End If

                'Aktualisiere das Datum des letzten Updates
                Context.Config.UpdateSettings.LastUpdate = DateTime.Today

                ' Each step is independent and keyed on the old version. Example: from 3.4.0 the
                ' 3.5.1, 3.5.0, 3.6.0, 5.3.0 and 6.0.0 steps run, but not the 3.1.0 prompt.
                If OldVersion < New Version("3.1.0") Then
                    If MsgBox("Darf der FormPrinter bei auftretenden Fehlern im Hintergrund einen Fehlerbericht (ohne persönliche Daten!) senden, damit der Programmierer Programmfehler noch besser beheben kann?", MsgBoxStyle.YesNo + MsgBoxStyle.Question,
                      "Automatischer Fehlerbericht") = MsgBoxResult.Yes Then
                        Context.Config(Settings.FlagProperties.SendImplizitErrorReport) = True
                    End If
                End If


                If OldVersion < New Version("3.5.1") Then
                    Dialogs.Dialogs.OpenUrl(Weblinks.UrlNeuerungen351)
                End If


                If OldVersion < New Version("3.5.0") Then
                    Context.Config(Settings.FlagProperties.ShowFolderAfterImageExport) = True
                    Context.Config(Settings.FlagProperties.ShowPdfAfterExport) = True
                    ' Errors from rebuilding the thumbnail cache are ignored, so the follow-up
                    ' steps continue.
                    Try
                        File.Delete(Context.ThumbnailCachePath)
                        Context.Thumbnails = ThumbnailCache.CreateEmptyThumbnailCache(Context.ThumbnailCachePath)
                    Catch ex As Exception

                    End Try
                End If

                If OldVersion < New Version("3.6.0") Then
                    Context.Config(Settings.FlagProperties.ShowScanneinweisung) = True
                End If

                Try
                    ' Removes the updater files left in the program folder; errors are ignored.
                    File.Delete(AppDomain.CurrentDomain.BaseDirectory & "\FormPrinter_Updater.exe")
                    File.Delete(AppDomain.CurrentDomain.BaseDirectory & "\UpdaterClear.bat")
                Catch ex As Exception

                End Try


                If OldVersion < New Version("5.3.0") Then
                    ' Adds the flag by bitwise Or and keeps the actions already recorded.
                    Context.Config.PerformedActions =
                        Context.Config.PerformedActions Or App.Core.Advertising.PerformedActions.UpdateToVersion53
                End If

                If OldVersion < New Version("6.0.0") Then
                    ' This delete is outside any Try, so an exception here would leave IsUpdated
                    ' set for the next start. Each recent form's preview is then rebuilt on its
                    ' own thread.
                    File.Delete(String.Concat(AppDomain.CurrentDomain.BaseDirectory, "\Thumbnails.fpc"))

                    For Each fp As FilePreview In Context.Config.LastOpenForms
                        fp.UpdateFilePreviewInNewThread
                    Next
                End If


                logger.InfoFormat("Nachbereitungen nach Update von Version {0} auf {1} erfolgreich ausgeführt.", OldVersion.ToString(), Context.AppVersion)
            Else
                MsgBox("Das Programm konnte nicht aktualisiert werden. Eine Neuinstallation behebt möglicherweise diese Fehlfunktion.",
                       MsgBoxStyle.Exclamation, "Update fehlgeschlagen")
            End If

            UpdateInfo.IsUpdated = False
            UpdateInfo.AktVersion = Context.Programmversion

        ElseIf UpdateInfo.CheckFmpx Then
            ' Retries the check that an earlier failed FMPX registration requested, then clears
            ' the request.
            If Not FmpxRegistered() Then

                MsgBox("Das neue Dateiformat wurde nicht richtig registriert. Auf der Webseite des FormPrinters erfahren Sie die weitere Vorgehensweise.",
                       MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)

                Dialogs.Dialogs.OpenUrl(Weblinks.UrlFmpxFehler)
            End If

            UpdateInfo.CheckFmpx = False
        End If
    End Sub

    Private Shared Function FmpxRegistered() As Boolean
        ' The key's presence alone counts as registered; OpenSubKey returns Nothing when it is
        ' missing.
        Return My.Computer.Registry.ClassesRoot.OpenSubKey("FMPX.File\DefaultIcon") IsNot Nothing 'Otherwise there is a Runtime-error.
    End Function

#End Region

#Region "Installiere Updates"
    ''' <summary>
    ''' Runs on the worker thread: waits for a single instance, resets the folders, collects files,
    ''' refreshes the updater, downloads and extracts, then hands off by closing the main form.
    ''' OnlyCheck stays False until the folders exist again, so an earlier IOException gets the
    ''' "locked files" message.
    ''' </summary>
    Private Sub InstallNewUpdate()
        Dim OnlyCheck As Boolean = False

        Try
            '###### Setup und initialisiere alle notwendigen variablen usw. #########
            SetStatus("Status: Update wird vorbereitet...")
            ' WebClient downloads synchronously here, one file at a time.
            Using Down As New WebClient

            ' Repeats until only this process is left. Cancelling closes the dialog without
            ' skipping the version and ends the install.
            While Context.GetFormPrinterProcessCount > 1
                If MsgBox("Der FormPrinter ist mehrmals geöffnet. Bitte schließen Sie alle anderen Instanzen des FormPrinters.",
                          MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, Context.MsgBoxÜberschrift) = MsgBoxResult.Cancel Then
                    _blockUserClose = False
                    _closeWithoutOk = False
                    Try
                        Me.Invoke(Sub() Close())
                    Catch
                    End Try
                    Exit Sub
                End If
            End While

            ' Also reached when a failed check cleared updateLogFile.
            If Not newUpdates.Any OrElse updateLogFile Is Nothing Then Throw New Exception("Kein Update gefunden")

            'Definiere Ordner, in den die Aktuellen Dateien heruntergeladen werden. (Ordner nach den ZIP-Dateien)
            Dim WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            ' NewFolder receives the downloaded zip files; ZipFolder receives extracted and plain
            ' files, which the updater presumably copies.
            Dim NewFolder = WorkingDirectory & "\neue Version (Zip)"
            Dim ZipFolder = WorkingDirectory & "\neue Version"

            Dim WebPath = Weblinks.UrlUpdates

            'Ordner entfernen, falls vorhanden
            If Directory.Exists(NewFolder) Then Directory.Delete(NewFolder, True)
            ' Both folders are deleted recursively and recreated empty, so leftovers of an earlier
            ' attempt never mix in.
            If Directory.Exists(ZipFolder) Then Directory.Delete(ZipFolder, True)

            'Alle Ordner erstellen
            Directory.CreateDirectory(NewFolder)
            Directory.CreateDirectory(ZipFolder)
            ' From here on an IOException no longer means locked leftovers.
            OnlyCheck = True
            '###### -Ende- Setup und initialisiere alle notwendigen variablen usw. #########


            'Durchlaufe alle xml-"<datei>" ab, mit der ältesten bis zur neusten Version
            Dim AllFiles As New Hashtable    'Verknüpfe Dateinamen Link mit Dateinamen Lokal (wird indirekt vorraussgesetzt, dass Dateinamen nur einmal vergeben wurden)
            ' Files of all updates are flattened in update order and then reversed, so the newest
            ' update's entries come first. Each name is kept only once, and its URL uses the
            ' parent update's folder. Example: app.dll in 5.1 and 5.3 is downloaded from 5.3.
            For Each FileX As XElement In newUpdates.Elements("datei").Reverse
                'Hole alle zu ladenden Dateien!
                If Not AllFiles.Contains(FileX.@name) Then
                    AllFiles.Add(FileX.@name,
                             {WebPath & FileX.Parent.@folder & "/" & FileX.Value,
                              FileX.Value})          'Ordner/Datei.zip           Datei.zip
                End If
            Next


            ' Refreshed when the updater is missing or any update sets newUpdater. The old updater
            ' and zip are removed first, so the existence check afterwards proves extraction
            ' worked.
            If Not File.Exists(Context.UpdaterPath) OrElse newUpdates.Any(Function(elem) Convert.ToBoolean(elem.@newUpdater)) Then
                SetStatus("Status: Aktualisiere den Updater...")
                'Lade den Updater. Die aktuellste Version muss immer verfügbar sein, da das Update sonst nicht durchgeführt werden kann.
                Dim updateUpdaterZipPath = AppDomain.CurrentDomain.BaseDirectory & "\updater.zip"

                'Delete old updater and old zip, if exists
                If File.Exists(updateUpdaterZipPath) Then File.Delete(updateUpdaterZipPath)
                If File.Exists(Context.UpdaterPath) Then File.Delete(Context.UpdaterPath)

                'Download the new updater
                Down.DownloadFile(Weblinks.UrlSoftware & updateLogFile.Elements("updater_path_zip").First.Value, updateUpdaterZipPath)

                'Unzip them to the current location. It overwrites this files!
                Unzip(updateUpdaterZipPath, AppDomain.CurrentDomain.BaseDirectory)

                If Not File.Exists(Context.UpdaterPath) Then Throw New FileNotFoundException("""FormPrinterUpdater.exe"" existiert nicht.")

                'Delete the zip-file
                If IO.File.Exists(updateUpdaterZipPath) Then IO.File.Delete(updateUpdaterZipPath)
            End If

            SetStatus("Status: Dateien werden heruntergeladen und extrahiert...")
            'Downloade alle Dateien, die nicht als ZIP getaggt sind nach ZipFolder herunter, sonst nach NewFolder.
            'Extrahiere, wenn nötig, die ZIPs nach ZipFolder
            For Each FileX As DictionaryEntry In AllFiles

                ' Expected local path by the entry's name. A zip must therefore contain a file
                ' with that name, or the check after the download throws.
                Dim FilePath As String = ZipFolder & "\" & FileX.Key
                Dim FileName As String = FileX.Value(1)

                'Prüfe, ob es sich um eine ZIP-Datei handelt und verfahre dementsprechend.
                If FileX.Key.Length >= 3 AndAlso FileName.Substring(FileName.Length - 3, 3).ToLower = "zip" Then
                    'Downloade Datei nach NewFolder und entzippe sie nach ZipFolder.

                    Dim ZipFilePath As String = NewFolder & "\" & FileName
                    ' Files whose value ends in "zip", in any case, go to NewFolder and are
                    ' extracted into ZipFolder. Other files are stored directly under FilePath.
                    Down.DownloadFile(FileX.Value(0), ZipFilePath) 'Datei herunterladen
                    Unzip(ZipFilePath, ZipFolder) 'Datei entpacken
                Else
                    'Downloade Datei direkt nach ZipFolder (FilePath).
                    Down.DownloadFile(FileX.Value(0), FilePath)
                End If

                'Warte bis das Entpacken abgeschlossen ist
                Dim i As Integer = 0
                ' Checks the file three times with up to 150 ms sleeps in between, about 450 ms at
                ' most, before the existence check below throws.
                Do
                    If Not File.Exists(FilePath) Then Thread.Sleep(150)
                    i += 1
                    If i > 2 Then Exit Do
                Loop

                If Not File.Exists(FilePath) Then Throw New FileNotFoundException("""" & FileX.Key & """ existiert nicht.")
            Next

            Dim Count As Integer = 0
            ' Up to three attempts, sleeping 150 ms after each IOException. After the third
            ' failure it gives up silently, while other exceptions still propagate.
            Do
                Try
                    Directory.Delete(NewFolder, True)
                    Exit Do
                Catch ex As IO.IOException
                    Thread.Sleep(150)
                End Try

                Count += 1
                If Count > 2 Then Exit Do
            Loop


            SetStatus("Status: FormPrinter wird aktualisiert...")

            ' Empty unless the user accepted installing the newest update's framework.
            If neededNewFrameworkVersion <> "" Then
                Context.UpdaterAdditionalArgs = "INSTALL_Framework=" & neededNewFrameworkVersion
            Else
                Context.UpdaterAdditionalArgs = ""
            End If

            ' These flags persist for CheckIfProgrammUpdated on the next start. AktVersion holds
            ' the pre-update version so the comparison detects a change. The main form is closed
            ' last, on the UI thread, after everything is set.
            Context.Config.UpdateSettings.IsUpdated = True
            Context.Config.UpdateSettings.AktVersion = Context.Programmversion
            Context.RunUpdate = True
            Context.MainForm.Invoke(Sub() Context.MainForm.Close())
            End Using

        Catch ex As Exception
            ' Unblocks closing, so the dialog can be closed after the error message.
            _blockUserClose = False

            ' Access-denied errors are also recognised when wrapped as the inner exception.
            If TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex.InnerException Is UnauthorizedAccessException Then
                MsgBox("Das Programm konnte nicht erfolgreich geupdatet werden, da der Zugriff auf dafür benötigte Dateien bzw. Komponenten verweigert wurde. Stellen Sie sicher, dass Ihr Antivirenprogramm das Update des FormPrinters nicht blockiert." & vbNewLine &
                    "Sollten Sie wiederholt Schwierigkeiten haben, können Sie die aktuellste Version des FormPrinters über http://software.example manuell beziehen.",
                       MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            ElseIf TypeOf ex Is FileNotFoundException Then
                MsgBox("Das Programm konnte nicht erfolgreich geupdatet werden, da benötigte Dateien nicht aktualisiert werden konnten. Stellen Sie sicher, dass Ihr Antivirenprogramm das Update des FormPrinters nicht blockiert." & vbNewLine &
                    "Sollten Sie wiederholt Schwierigkeiten haben, können Sie die aktuellste Version des FormPrinters über http://software.example manuell beziehen.",
                       MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            ElseIf TypeOf ex Is IOException AndAlso OnlyCheck = False Then
                ' Only IOExceptions raised before the folders were recreated reach this message.
                MsgBox("Das Programm konnte nicht erfolgreich geupdatet werden, da aus vorherigen Updates gespeicherte Dateien nicht gelöscht werden konnten (blockiert). Starten Sie den PC neu und führen Sie das Update dann erneut aus.",
                       MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            Else
                MsgBox("Das Programm konnte nicht erfolgreich geupdatet werden. Eventuell lässt sich das Programm zu einem späteren Zeitpunkt updaten, ansonsten können Sie die aktuellste Version des FormPrinters über http://software.example manuell beziehen.",
                       MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            End If

            ' Web and missing-file errors get a message but no log entry.
            If Not TypeOf ex Is WebException AndAlso Not TypeOf ex Is FileNotFoundException Then logger.Error("Update konnte nicht ausgeführt werden", ex)

            Try
                ' Removes partial downloads; errors are ignored.
                Directory.Delete(AppDomain.CurrentDomain.BaseDirectory & "\neue Version (zip)", True)
                Directory.Delete(AppDomain.CurrentDomain.BaseDirectory & "\neue Version", True)
            Catch
            End Try

            Try
                ' Closed, not only disposed: Mono enables the main window again only when the modal
                ' dialog closes. The version is not skipped (FormClosing disposes it).
                _closeWithoutOk = False
                Me.Invoke(Sub() Close())
            Catch
            End Try
        End Try

    End Sub

    ''' Extracts all files of the zip into the folder and overwrites existing files.
    Private Shared Sub Unzip(zipPath As String, targetFolder As String)
        ' Entries with an empty Name are directory entries and become folders. Every other entry
        ' has its parent folder created and is extracted over any existing file.
        Using archive = Compression.ZipFile.OpenRead(zipPath)
            For Each entry In archive.Entries
                Dim targetPath = Path.Combine(targetFolder, entry.FullName)
                If entry.Name = "" Then
                    Directory.CreateDirectory(targetPath)
                Else
                    Directory.CreateDirectory(Path.GetDirectoryName(targetPath))
                    Compression.ZipFileExtensions.ExtractToFile(entry, targetPath, True)
                End If
            Next
        End Using
    End Sub
#End Region
End Class
End Namespace
