Imports Shutdown = FormPrinter.App.Common.DependencyTasks.DependencyTaskRunner
Imports log4net

Namespace Gui_FP.Bootstrap

    ''' <summary>
    ''' Niedriges Level
    ''' </summary>
    Module Programm

        Private logger As ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "Bootstrap")

        ''' <summary>
        ''' Windows Forms needs a single-threaded apartment on the UI thread for dialogs, clipboard
        ''' and COM-based controls.
        ''' </summary>
        <STAThread>
        Function Main(args() As String) As Integer

            Try
                ' Attached before any form exists, so exceptions on the UI thread reach the crash
                ' handler, which always ends the process.
                AddHandler Application.ThreadException, Sub(sender, e) FormPrinter_UnhandledException(e.Exception)
                ' Both calls must come before the first window is created;
                ' SetCompatibleTextRenderingDefault throws once a window exists.
                Application.EnableVisualStyles()
                Application.SetCompatibleTextRenderingDefault(False)

                Dim startupTasks As StartupTasks

                startupTasks = New StartupTasks
                ' Runs before the command is read, so the print and RemoteControl paths get the
                ' same startup work as the GUI.
                startupTasks.StartupTasksBeforeGuiVisible.Run()

                Dim cmdResult = HandleCommand(args, startupTasks)
                ' Shutdown runs after every command, including print and the rejected
                ' RemoteControl option; the exit code is returned only afterwards.
                FormPrinter_Shutdown()

                Return cmdResult

            Catch ex As Exception
                FormPrinter_UnhandledException(ex)
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Return exit code for application.
        ''' </summary>
        Private Function HandleCommand(args As String(), startupTasks As StartupTasks) As Integer

            ' Only the first argument selects the command, trimmed and case-insensitive, e.g. "
            ' Print " gives "print". No arguments give "", which opens the main window.
            Dim command = args.DefaultIfEmpty("").FirstOrDefault().ToLower().Trim()

            Dim printCommand = New Bootstrap.PrintCommand.PrintCommandHandler(Context.LicenseManager)

            Select Case command

                Case "remotecontrol"

                    Return HandleRemoteControl()

                Case "print"

                    Return printCommand.HandlePrintCommand(args)

                Case Else
                    ' Blocks until the main form closes; a normal GUI session always exits with 0.
                    Application.Run(startupTasks.MainForm)
                    Return 0
            End Select
        End Function

        Private Function HandleRemoteControl() As Integer

            If Context.Interactions.AskUser("Der Start-Parameter ""RemoteControl"" wird nicht mehr " & vbCrLf &
                                            "unterstützt und wurde durch einen gleichwertigen Parameter ersetzt." & vbCrLf &
                                            "Möchten Sie Informationen zu dieser Syntax erhalten?", App.Common.Interactions.NotificationLevel.Info) Then
                Gui.Dialogs.Dialogs.OpenUrl(App.Core.Configuration.Weblinks.UrlRemoteControl)
            End If

            ' The old option is rejected with -1 whether or not the user opens the link.
            Return -1
        End Function

        Private Sub ShutdownWithoutShownMainForm()
            FilePreview.EnableUpdateFilePreview.Set()
            Context.MainForm.Close()
            FormPrinter_Shutdown()
        End Sub

        Private Sub FormPrinter_Shutdown()
            ' Bei allen Dispose VB-eigene Dispose-Aufrufe
            ' nutzen und keine Eigenen spezifizieren!
            ' Nur damit reagieren die Objekte korrekt!

            On Error Resume Next

            logger.Debug("Begin Shutdown")

            ' Set before the main form is closed, so code running during Close already sees the
            ' flag.
            App.Core.Configuration.Settings.SystemProperties.Properties.HackShutdownInProcess = True

            FilePreview.EnableUpdateFilePreview.Set()

            Context.MainForm.Close()

            ' Saved after the main form has closed, so changes made during Close are included.
            Context.Config.Save(False)

            ' Release nonLock tmp Documents.
            Context.TmpFileManagerInstance.ReleaseUnusedTmpFiles(True)

            ' Must run before DisposeObjects, which shuts down logging and releases data
            ' providers.
            Dim ShutDownTaks As Shutdown = (New ShutdownTasks).ShutDownTaks
            ShutDownTaks.Run()

            DisposeObjects()

            ' Updater start
            If Context.RunUpdate Then
                ' Started last, after temp files, config and providers are released; the updater
                ' is not waited for.
                Dim updater = New Process
                updater.StartInfo.FileName = Context.UpdaterPath
                updater.StartInfo.Arguments = Context.UpdaterAdditionalArgs
                updater.Start()
            End If
        End Sub

        ''' <summary>
        ''' Always ends the process with End, so none of the normal shutdown steps run: no config
        ''' save, no temp cleanup and no updater.
        ''' </summary>
        Private Sub FormPrinter_UnhandledException(exception As System.Exception)
            Try
                logger.Info("Begin Shutdown nach kritischer Exception")

                ' Wegen Fehlerbehandlung in ShowCrashDialog in Try...Catch Block kapseln
                If Not HandleKnownCrashIssues(exception) Then
                    ShowCrashDialog(exception)
                End If

                DisposeObjects(True)
            Catch ex As Exception
                ' Last resort if crash handling itself throws; End still follows.
                MsgBox(ex.Message)
            End Try

            End ' Nicht aufzeichnen die Anwendung beenden
        End Sub


        '--------------------------------------------------------------------------------
        ' Special handling of some errors
        '--------------------------------------------------------------------------------
        Private Function HandleKnownCrashIssues(exception As Exception) As Boolean
            ' Returns True when an issue was explained to the user; the generic crash dialog is
            ' then skipped.
            If HandleCorruptFontIssue(exception) Then Return True
            Return False
        End Function

        Private Function HandleCorruptFontIssue(exception As Exception) As Boolean

            Dim corruptFontMessage As String = Nothing

            ' Accepts an ArgumentException either directly or as the direct inner exception of an
            ' InvalidOperationException; deeper nesting is not recognised.
            If TypeOf exception Is InvalidOperationException AndAlso TypeOf exception.InnerException Is ArgumentException Then
                corruptFontMessage = exception.InnerException.Message
            ElseIf TypeOf exception Is ArgumentException Then
                corruptFontMessage = exception.Message
            End If

            If corruptFontMessage IsNot Nothing Then
                ' Matches only the German message text, so localised messages in other languages
                ' fall through to the crash dialog.
                Dim regexFilteringOutMessagesToHandle = New Text.RegularExpressions.Regex($"{"Die Schriftart "}.*{" unterstützt den Schnitt "}.*{" nicht."}")

                If regexFilteringOutMessagesToHandle.IsMatch(corruptFontMessage) Then

                    Dim messageAtForFonts = New Text.RegularExpressions.Regex($"{" unterstützt den Schnitt "}.*{" nicht."}")
                    ' E.g. "Die Schriftart Arial unterstützt den Schnitt Regular nicht." becomes
                    ' "Die Schriftart Arial" after the first Replace and "Arial" after the second.
                    Dim fontName = messageAtForFonts.Replace(corruptFontMessage, "").Replace("Die Schriftart ", "")

                    ' Hack die Darstellung weic(h)er zu machen- verringert Rezi-Gelaber
                    Dim msgLabel = If(Context.MainForm Is Nothing, "", "weiter ")
                    Dim displayMessage = $"Der FormPrinter kann nicht {msgLabel}ausgeführt werden, da die benötigte Schriftart ""{fontName}"" beschädigt ist. {vbCrLf}{vbCrLf}" &
                                         $"(Fehlermeldung: {corruptFontMessage}){vbCrLf}{vbCrLf}" &
                                         $"Möchten Sie Informationen erhalten, wie Sie die Schrift ""{fontName}"" reparieren können?"

                    If Context.Interactions.AskUser(displayMessage, App.Common.Interactions.NotificationLevel.Info) Then
                        Gui.Dialogs.Dialogs.OpenUrl(App.Core.Configuration.Weblinks.UrlCorruptedFont)
                    End If

                    ' Counts as handled even if the user declines the link, so no crash dialog
                    ' follows.
                    Return True
                End If
            End If

            Return False
        End Function

        Private Sub ShowCrashDialog(exception As System.Exception)
            Try
                ' Exception.Data.Add throws on a duplicate key; one Try covers all four entries,
                ' so a failure drops the remaining ones.
                exception.Data.Add("Formular Nothing", Context.Formular Is Nothing)
                exception.Data.Add("Formular Page Count", If(Context.Formular Is Nothing OrElse Context.Formular.Pages Is Nothing, "--", Context.Formular.Pages.Count))
                exception.Data.Add("Workspace SelPage", If(Context.Workspace Is Nothing, "--", Context.Workspace.SelectedPageIndex))
                exception.Data.Add("EnvironmentStackTrace before GUI", Environment.StackTrace)
            Catch ex As System.Exception
            End Try

            Dim sendErrorReport = False
            Try
                ' If the setting cannot be read, sendErrorReport stays False and the dialog is
                ' still shown.
                sendErrorReport = Context.Config(App.Core.Configuration.Settings.FlagProperties.SendImplizitErrorReport)
                If sendErrorReport Then
                    Dim ErrLogger As ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "AppCrash")
                    ErrLogger.Fatal("AppCrash", exception)
                End If
            Catch
            End Try

            Using fmCrash As New Gui.FPWindows.CrashDialog(exception, sendErrorReport)
                fmCrash.ShowDialog()
            End Using

            Try
                ' Hidden only after the modal dialog closes; this fails silently when there is no
                ' main form.
                Context.MainForm.Visible = False
            Catch
            End Try

        End Sub


        ' ==========================================================================
        ' Dispose objects
        ' Gemeinsamer (nicht redundanter) Routine zur Freigabe von Objekten beim 
        ' Normales Programmende oder nach einem unbehandelten Fehler.
        ' ==========================================================================
        Private Sub DisposeObjects(Optional ByVal byCrash As Boolean = False)
            ' Each release is attempted even if an earlier one throws or parts of Context are
            ' Nothing.
            On Error Resume Next

            Context.TmpFile.Dispose()

            If Not Context.Formular Is Nothing Then
                If Context.Formular.HasDataConnect Then
                    Context.Formular.DataConnect.Dispose()
                End If
            End If

            ' *********************************************************************
            ' Datenbankabhängige Daten
            ' *********************************************************************
            App.Core.DataConnect.Provider.ProviderFactory.Instance.Dispose()

            ' Last, so the releases above can still log; after this, loggers no longer write.
            log4net.LogManager.Shutdown()

        End Sub

    End Module

    ''' <summary>
    ''' Both tasks skip on failure, and a thread count of 1 makes them run one at a time.
    ''' </summary>
    Public Class ShutdownTasks
        Public ShutDownTaks As Shutdown

        Private ReadOnly deleteLocalTmpFolder As Action
        Private ReadOnly deleteCustomPaperSizes As Action
        Private Shared ReadOnly logger As ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "ShutdownTasks")

        Public Sub New()
            deleteLocalTmpFolder = Sub()
                                       ' Only the last running FormPrinter process deletes the
                                       ' folder. The path "tmp" is relative to the current
                                       ' directory, and delete errors are ignored.
                                       If Context.GetFormPrinterProcessCount() = 1 AndAlso IO.Directory.Exists("tmp") Then
                                           Try
                                               IO.Directory.Delete("tmp", True)
                                           Catch ex As Exception
                                           End Try
                                       End If
                                   End Sub

            deleteCustomPaperSizes = Sub()
                                         ' Uses the same last-process rule as the tmp folder.
                                         If Context.GetFormPrinterProcessCount() = 1 Then
                                             Context.PaperSizeService.RemoveAllAddedPaperSizesFromAllInstances()
                                         End If
                                     End Sub

            Dim builder = New App.Common.DependencyTasks.DependencyTaskBuilder
            builder.Perform("deleteLocalTmpFolder", deleteLocalTmpFolder).SkipOnFailure()
            builder.Perform("deleteCustomPaperSizes", deleteCustomPaperSizes).SkipOnFailure()

            ShutDownTaks = builder.GetRunnerWithMaxThreadCount(1)
        End Sub

    End Class

End Namespace
