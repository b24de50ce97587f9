' Turns DataConnect failures into user messages and writes them to the "DataConnect" log4net
' logger. Save and load errors are sorted by the DataConnectException error code into message
' boxes, retry or file-selection prompts, or a help link, and anything else falls back to a
' generic warning plus a log entry. LoadDataConnectWithErrorHandling wraps load operations and can
' re-enter itself through HandleDataConnectLoadError when the user retries or picks another
' workbook. Toolbar actions run through PerformDataConnectFuncAfterDataConnectLoaded, which logs
' the action to the injected IDataConnectActionLogger first and attaches that recorded trail when
' a failure is logged.
Imports System.Windows.Forms
Imports FormPrinter.App.Common
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.Gui_FP.Gui
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.FPWindows.MainForm
Imports FormPrinter.App.Common.Interactions

Namespace Gui_FP.GuiLogic

    ''' <summary>
    ''' Most handlers are Overridable, so a subclass can replace single reactions while keeping the
    ''' shared logger and the routing between them.
    ''' </summary>
    Public Class ErrorHandlingBase

#Region "Fields"


        ''' <summary>
        ''' Source of the action trail attached to logged exceptions; set once in the constructor
        ''' and never Nothing afterwards.
        ''' </summary>
        Protected ReadOnly DataConnectActionLogger As IDataConnectActionLogger

        ''' <summary>
        ''' Shared by all instances; the named logger comes from the log4net repository of the
        ''' assembly that defines Context.
        ''' </summary>
        Private Shared ReadOnly dataConnectLogger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "DataConnect")

#End Region

#Region "Constructor"


        Public Sub New(dataConnectActionLogger As IDataConnectActionLogger)
            ' Rejecting Nothing here lets every handler below use the logger without its own null
            ' check.
            If dataConnectActionLogger Is Nothing Then Throw New ArgumentNullException(" dataConnectActionLogger")
            Me.DataConnectActionLogger = dataConnectActionLogger
        End Sub

#End Region

#Region "General"


        ''' <summary>
        ''' Shows a modal warning that record manipulation is blocked while the DataConnect table is
        ''' open read-only.
        ''' </summary>
        Public Overridable Sub HandleDataConnectReadOnly()
            ' MsgBox blocks until the user answers, so the load dialog stays hidden exactly while
            ' the warning is on screen.
            Dim loadDialogWasVisible As Boolean = Context.LoadDialog.Visible
            Context.LoadDialog.Visible = False 'Ohne diese Zeile bleibt das LoadDialog permanent sichtbar.
            MsgBox("Da die DataConnect-Verbindung nur schreibgeschützt geöffnet werden konnte, ist die Manipulation der Datensätze zur Zeit nicht möglich." & vbNewLine & vbNewLine & "Um die Tabelle ohne Schreibschutz zu öffnen, schließen Sie die Tabelle und öffnen Sie dieses Formular anschließend erneut. Wenn die Tabelle nicht sichtbar geöffnet ist, hilft vermutlich nur ein Neustart des Computers, um die Blockade zu lösen.", MsgBoxStyle.Exclamation, "Wegen Schreibschutz ist Manipulation nicht möglich")
            ' Restores the load dialog's visibility from before the call afterwards.
            Context.LoadDialog.Visible = loadDialogWasVisible
        End Sub

        Public Sub InformUserForMissingFeatures(missingFeatures As IReadOnlyCollection(Of License.Feature))
            ' Builds one bullet line per feature, e.g. two features give "* A" and "* B" on
            ' separate lines; an empty collection leaves the list part blank.
            Dim exMessagesConcat As String = String.Join(vbNewLine, missingFeatures.Select(Function(x) "* " & x.DisplayName))
            Context.Interactions.InformUser($"Das Formular enthält Funktionen, die mit der aktuellen Lizenz nicht verarbeitet werden können. Folgende Features verhindern das Öffnen des Formulars:{vbNewLine}{vbNewLine}{exMessagesConcat}", NotificationLevel.Error)
        End Sub

#End Region

#Region "DataConnect - SaveHandling"


        ''' <summary>
        ''' Reacts to a failed save of the spreadsheet after the form itself was saved; only the
        ''' default path writes to the log.
        ''' </summary>
        Public Overridable Sub HandleFormularDataConnectSaveException(ex As Exception)
            ' Exceptions that are not DataConnectException, and codes not listed below, both fall
            ' through to HandleDefaultSaveError.
            Dim dataConnectException = TryCast(ex, DataConnect.DataConnectException)
            If dataConnectException IsNot Nothing Then
                Select Case dataConnectException.ErrorCode

                    Case DataConnect.DataConnectErrorCode.DataConnectExcelConnectionCorrupt
                        Dim question As String = $"{"Die DataConenct-Tabelle konnte nicht gespeichert werden."} Vermutlich ist die API zu Microsoft Excel beschädigt.{vbNewLine}{"Das Formlar selber wurde gespeichert."}{vbNewLine}{vbNewLine}Möchten Sie Informationen erhalten, wie Sie das Problem beheben können?"
                        ' A yes answer opens the help link; a no answer ends handling without a
                        ' log entry.
                        Dim shouldOpenUrl = Context.Interactions.AskUser(question, NotificationLevel.Error)
                        If shouldOpenUrl Then
                            Dialogs.OpenUrl(Weblinks.UrlCorruptedMsOfficeApi)
                        End If

                    Case DataConnect.DataConnectErrorCode.OpenOfficeXlsxSaveException
                        Context.Interactions.InformUser($"{"Die DataConenct-Tabelle konnte nicht gespeichert werden."}{"Das Formlar selber wurde gespeichert."}{vbNewLine}{vbNewLine}OpenOffice bzw. LibreOffice scheint nicht die Speicherung von *.xlsx Dateien zu unterstützen. Nutzen Sie ein anderes Dateiformat für die DataConnect-Verbindung, mit welchem Ihre Tabellenkalkulation umgehen kann.", NotificationLevel.Warning)

                    Case Else
                        HandleDefaultSaveError(ex)
                End Select
            Else
                HandleDefaultSaveError(ex)
            End If
        End Sub

        ''' <summary>
        ''' Shared because it needs only Context and the shared logger; the exception is logged and
        ''' not rethrown.
        ''' </summary>
        Private Shared Sub HandleDefaultSaveError(ex As Exception)
            Context.Interactions.InformUser($"Beim Speichern der DataConnect-Tabelle ist ein unbekannter Fehler aufgetreten.{vbNewLine}Das Formular selber wurde gespeichert.", NotificationLevel.Warning)
            dataConnectLogger.Error($"Fehler beim Speichern der DataConnect-Tabelle", ex)
        End Sub

#End Region

#Region "Datalink - LoadHandling"


        ''' <summary>
        ''' Chooses a reaction to a failed DataConnect load from the error code, and may start a new
        ''' load attempt for the same form.
        ''' </summary>
        Public Overridable Sub HandleDataConnectLoadError(targetFormular As FormularProject, ex As Exception)
            Dim dataConnectException = TryCast(ex, DataConnect.DataConnectException)
            If dataConnectException IsNot Nothing Then
                ' These values are read from ex.Data for every DataConnectException before the
                ' code is checked, so the start cell is parsed even for codes that never use it.
                Dim dataConnectXml = ex.Data("FormularProject.DataConnectXml")
                Dim dataFileDirectory = ex.Data("FormularProject.dataFileDirectoryPath")
                Dim dcSpreadsheetPath = ex.Data("DataConnectManager.SpreadsheetPath")
                Dim lastStartCellRef = DataConnect.TableCell.Parse(CStr(ex.Data("DataConnectManager.startzelle")))
                Select Case dataConnectException.ErrorCode

                    Case DataConnect.DataConnectErrorCode.DataSourceOpenException
                        ' A missing file lets the user pick a replacement workbook; a file that
                        ' exists but would not open is reported and logged instead.
                        If Not IO.File.Exists(dcSpreadsheetPath) Then
                            Dim directory As String = IO.Path.GetDirectoryName(dcSpreadsheetPath)
                            Dim filename As String = IO.Path.GetFileName(dcSpreadsheetPath)
                            Dim userSelectedOk As Boolean = MsgBox($"Die Arbeitsmappe ""{filename}"" konnte nicht im Verzeichnis ""{directory}"" gefunden werden. Bitte wählen Sie eine neue Arbeitsmappe aus.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "DataConnect - kann Arbeitsmappe nicht finden") = MsgBoxResult.Ok
                            If userSelectedOk Then
                                Dim selectedFile As String = Dialogs.ShowDialog_OpenDataConnectSource()
                                If selectedFile IsNot Nothing Then
                                    ' Rebuilds the connection from the stored XML with the chosen
                                    ' workbook; another failure re-enters this handler, so the
                                    ' user can keep choosing until a prompt is cancelled or the
                                    ' dialog returns Nothing.
                                    Me.LoadDataConnectWithErrorHandling(targetFormular, Sub() targetFormular.DataConnect = DataConnect.DataConnectManager.FromXmlWithOtherWorkbookPath(targetFormular.UndoRedoManager, dataConnectXml, dataFileDirectory, selectedFile))
                                End If
                            End If
                        Else
                            ' Prefers the inner exception's message and falls back to the outer
                            ' one when there is no inner exception.
                            Dim msgForInnerEx As String = If(ex.InnerException?.Message, ex.Message)
                            Context.Interactions.InformUser($"DataConnect konnte nicht geladen werden, da die Arbeitsmappe nicht geöffnet werden konnte. Stellen Sie sicher, dass die Datei nicht beschädigt ist.{vbNewLine}{vbNewLine}Technische Details:{vbNewLine}{msgForInnerEx}", NotificationLevel.Warning)
                            ex.Data.Add("DataConnect ErrorCode", dataConnectException.ErrorCode.ToString)
                            dataConnectLogger.Error("Fehler beim Öffnen der DataConnect-Arbeitsmappe", ex)
                        End If

                    ' Only a message box is shown for this code; nothing is logged.
                    Case DataConnect.DataConnectErrorCode.NoProviderAvailable
                        Dim msg As String = $"DataConnect kann nicht genutzt werden, da weder Microsoft Excel größer Version 2000 noch OpenOffice Calc installiert ist."
                        MsgBox(msg, MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)

                    Case DataConnect.DataConnectErrorCode.WorksheetNotFoundException
                        ' Names the sheet taken from the parsed start cell, since that sheet is
                        ' the one that could not be found.
                        Dim msg As String = $"Das Arbeitsblatt ""{lastStartCellRef.Table}"" kann nicht in der Arbeitsmappe gefunden werden. Bitte fügen Sie das benötigte Arbeitsblatt wieder in die Arbeitsmappe ein und öffnen Sie anschließend dieses Formular erneut. Danach können Sie bei Bedarf im FormPrinter die DataConnect Verbindung anpassen und die Startzelle auf ein anderes Arbeitsblatt festlegen."
                        Context.Interactions.InformUser(msg, NotificationLevel.Warning)
                        ' The message is shown before the workbook opens, so the user reads the
                        ' instructions first; UseShellExecute lets the shell choose the
                        ' application associated with the file.
                        Try
                            ' Open document in Excel / OpenOffice
                            Dim procInfo As New ProcessStartInfo(dcSpreadsheetPath) With {.UseShellExecute = True}
                            Process.Start(procInfo)
                        Catch ex2 As Exception
                            ' Do nothing if an error occured - this is just
                            ' a convenience. If the file could not be opened,
                            ' the user should be informed by that, but the
                            ' exception really shouldn't be handleded in this method.
                        End Try

                    Case DataConnect.DataConnectErrorCode.DataConnectExcelConnectionCorrupt
                        ' Uses the same help prompt as failed toolbar actions.
                        Me.HandleExcelConnectionCorrupt()

                    Case Else
                        Dim msg As String = $"Die Arbeitsmappe konnte nicht erfolgreich geöffnet werden. Pfad: {dcSpreadsheetPath}{vbNewLine}{vbNewLine}Ein Neustart des Computers behebt möglicherweise dieses Problem. Wenden Sie sich an den Support, falls das Problem dauerhaft besteht."
                        ' Retry reloads from the original XML and path, and it runs before this
                        ' failure is logged, so a second failure is logged ahead of the first one.
                        If MsgBox(msg, MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "DataConnect - kann Arbeitsmappe nicht öffnen") = MsgBoxResult.Retry Then
                            Me.LoadDataConnectWithErrorHandling(targetFormular, Sub() targetFormular.DataConnect = DataConnect.DataConnectManager.FromXml(targetFormular.UndoRedoManager, dataConnectXml, dataFileDirectory))
                        End If
                        ex.Data.Add("DataConnect ErrorCode", dataConnectException.ErrorCode.ToString)
                        dataConnectLogger.Error("Fehler beim Öffnen der DataConnect-Arbeitsmappe", ex)

                End Select
            Else
                ' Exceptions that are not DataConnectException get a generic warning that shows
                ' the raw message, and are logged.
                Context.Interactions.InformUser($"DataConnect konnte aufgrund eines unbekannten Fehlers nicht geladen werden.{vbNewLine}Wenden Sie sich ggf. an den Support, um das Problem zu lösen.{vbNewLine}{vbNewLine}Technische Details:{vbNewLine}{ex.Message}", NotificationLevel.Warning)
                dataConnectLogger.Error("Fehler beim Öffnen der DataConnect-Arbeitsmappe", ex)
            End If
        End Sub

        ''' <summary>
        ''' Runs loadFunc and sends any exception to the Overridable load handler; nothing is
        ''' rethrown, so the caller cannot tell from this call whether loading succeeded.
        ''' </summary>
        Public Sub LoadDataConnectWithErrorHandling(targetFormular As FormularProject, loadFunc As Action)
            Try
                loadFunc.Invoke()
            Catch ex As Exception
                HandleDataConnectLoadError(targetFormular, ex)
            End Try
        End Sub

#End Region

#Region "DataConnectedAction - toolbar (OK)"


        Protected Function GetPerformedDataConnectActions() As String()
            ' ToArray takes a snapshot, so later entries do not change the array that is returned.
            Return Me.DataConnectActionLogger.PerformedDataConnectActions.ToArray()
        End Function

        ''' <summary>
        ''' Returns True only when actionToPerform completed without throwing; a failure goes to the
        ''' lambda below and yields False.
        ''' </summary>
        Public Overridable Function PerformDataConnectFuncAfterDataConnectLoaded(targetFormular As FormularProject, actionName As String, actionToPerform As Action) As Boolean
            Dim errorHandler As Action(Of Exception) = Sub(ex)
                                                           Dim dataConnectException = TryCast(ex, DataConnect.DataConnectException)
                                                           If dataConnectException IsNot Nothing Then
                                                               Select Case dataConnectException.ErrorCode
                                                                   Case DataConnect.DataConnectErrorCode.DataConnectExcelConnectionCorrupt
                                                                       Me.HandleExcelConnectionCorrupt()
                                                                   Case Else
                                                                       ' The trail snapshot plus one closing
                                                                       ' "ExceptionCode: <code>" entry, joined with commas
                                                                       ' when attached to the exception.
                                                                       Dim additionalInfos = (Me.DataConnectActionLogger.PerformedDataConnectActions.ToArray()).Concat({"ExceptionCode: " & dataConnectException.ErrorCode.ToString}).ToArray()

                                                                       ' A live connection means the failure is reported as
                                                                       ' unknown; a dropped connection is treated as lost
                                                                       ' and torn down.
                                                                       If targetFormular.DataConnect.IsConnected Then
                                                                           MsgBox("Die Aktion konnte aufgrund eines unbekannten Fehlers nicht ausgeführt werden.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                                                                           ex.Data.Add("AdditionalInfos", String.Join(", ", additionalInfos))
                                                                           dataConnectLogger.Error("DataConnect-Aktion konnte nicht erfolgreich ausgeführt werden", ex)
                                                                       Else
                                                                           Context.Interactions.InformUser($"Die Verbindung zur DataConnect-Tabelle ist abgebrochen und konnte nicht wiederhergestellt werden. DataConnect wird jetzt beendet.{vbNewLine}{vbNewLine}Sie sollten die Änderungen im Formular *nicht* speichern, ansonsten wird die gespeicherte DataConnect-Verbindung dauerhaft aus dem Formular entfernt.",
                                                                            NotificationLevel.Error)
                                                                           ' Detaches the connection from the form before
                                                                           ' disposing it, so the form never holds a disposed
                                                                           ' DataConnect.
                                                                           Dim oldConnection = targetFormular.DataConnect
                                                                           targetFormular.DataConnect = Nothing
                                                                           oldConnection.Dispose()
                                                                           ex.Data.Add("AdditionalInfos", String.Join(", ", additionalInfos))
                                                                           dataConnectLogger.Error("DataConnect-Verbindung verloren gegangen", ex)
                                                                       End If
                                                               End Select

                                                           Else
                                                               MsgBox("Die Aktion konnte aufgrund eines Fehlers nicht ausgeführt werden.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                                                               ' Here the trail is joined with line breaks under
                                                               ' the key PerformedActions, not with commas under
                                                               ' AdditionalInfos.
                                                               ex.Data.Add("PerformedActions", String.Join(vbNewLine, Me.GetPerformedDataConnectActions()))
                                                               dataConnectLogger.Error("DataConnect-Aktion konnte nicht erfolgreich ausgeführt werden", ex)
                                                           End If
                                                       End Sub
            ' Passing the handler in lets PerformAndLogDataConnectFunc keep one try/catch while
            ' this method decides what a failure means.
            Return PerformAndLogDataConnectFunc(targetFormular, actionToPerform, actionName, errorHandler)
        End Function

        ''' <summary>
        ''' Used by both the load path and the toolbar-action path when the spreadsheet API
        ''' connection is reported corrupt.
        ''' </summary>
        Public Sub HandleExcelConnectionCorrupt()
            Dim question = $"Die Aktion konnte nicht erfolgreich ausgeführt werden, vermutlich ist die API zu Microsoft Excel beschädigt.{vbNewLine}{vbNewLine}Möchten Sie Informationen erhalten, wie Sie das Problem beheben können?"
            Dim shouldOpenUrl = Context.Interactions.AskUser(question, NotificationLevel.Error)
            If shouldOpenUrl Then
                Dialogs.OpenUrl(Weblinks.UrlCorruptedMsOfficeApi)
            End If
        End Sub

        ''' <summary>
        ''' Logs the action before it runs, so a failure's trail already ends with this action's
        ''' entry; an exception thrown by errorHandler itself propagates to the caller.
        ''' </summary>
        Protected Function PerformAndLogDataConnectFunc(targetFormular As FormularProject, actionToPerform As Action, actionName As String, errorHandler As Action(Of Exception)) As Boolean
            Try
                Me.DataConnectActionLogger.LogAction(targetFormular, actionName)
                actionToPerform.Invoke()
                Return True
            Catch ex As Exception
                errorHandler.Invoke(ex)
            End Try
            Return False
        End Function

#End Region

    End Class

End Namespace
