' Part of the main editor window: it reacts to warnings raised while a form loads or saves, runs
' the form-level commands (new page, save, reset, image and PDF export, print, serial print) and
' keeps the clipboard buttons in step with what can be cut, copied, pasted or deleted. Everything
' works on the shared Context.Formular, and multi-step edits are wrapped in its UndoRedoManager
' containers so that one undo reverts them. TSB_Save is turned off by Formular_Save and turned
' back on by CheckCanSaveChanges. CheckforFormularEditAndNotSaved calls Formular_Save when the
' user agrees to save. The Can* properties feed both UpdateClipboardButtons and the cut and copy
' handlers, which test them in the same order.
Imports FormPrinter.Gui_FP.Settings
Imports FormPrinter.Gui_FP.Controls
Imports FormPrinter.App.Core
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.Diag
Imports FormPrinter.App.Common.Network
Imports FormPrinter.Gui_FP.GuiLogic

Namespace Gui_FP.Gui.FPWindows
    Partial Public Class MainWorkspaceForm
        Inherits System.Windows.Forms.Form
        Implements IDataConnectMappingTab

#Region "Formularloading-Warnings"
        ''' <summary>
        ''' Each warning raised while loading a form gets its own dialog or error report. The
        ''' warnings are handled one after another in the order returned by SortWarningToMsgOrder,
        ''' so several message boxes can appear in a row.
        ''' </summary>
        Private Sub HandleFormularLoadWarnings(newFormular As FormularProject, warnings As IEnumerable(Of Warning))
            Dim warningsSorted = SortWarningToMsgOrder(warnings)
            For Each w In warningsSorted

                Select Case w.Reason

                    Case WarningReason.LicenseSkipElements
                        ' Each entry in the warning's Data is turned into a readable name with
                        ' GetFriendlyName, one per line, so the user sees which features this
                        ' edition skipped.
                        Dim missingPermissions = String.Join(vbCrLf, w.Data.Select(AddressOf GetFriendlyName).ToArray)
                        ' Answering Yes opens the editions web page. Any other answer just moves
                        ' on to the next warning.
                        If MsgBox("Diese Edition des FormPrinters unterstützt nicht alle im Formular abgelegten Daten. " & _
                                  "Nicht zur Verfügung stehen die folgenden Funktionen:" & vbCrLf & vbCrLf & _
                                  missingPermissions & vbCrLf & vbCrLf & _
                                  "Möchten Sie Informationen über die Editionen erhalten, welche diese Funktionen unterstützten?", _
                                  MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, _
                                  Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then OpenUrl(Weblinks.URL_Editionen)

                    Case WarningReason.UnknownElements
                        If MsgBox("Ein oder mehrere Steuerelemente wurden nicht geladen, da sie in dieser Version des " & _
                                  "FormPrinters nicht verarbeitet werden können. Soll nach einer neueren Version des " & _
                                  "FormPrinters gesucht werden, die dieses Steuerelement möglicherweise unterstützt?", _
                                  MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then
                            ' Runs an update check owned by this window. The meaning of the two
                            ' flags lives in Updates.CheckForNewUpdates.
                            Updates.CheckForNewUpdates(Me, True, False)
                        End If

                    Case WarningReason.CouldNotLoadDataConnect
                        ' The failing exception is expected as the first Data item.
                        Dim ex As Exception = w.Data.FirstOrDefault
                        ' A placeholder exception is used so that HandleDataConnectLoadError never
                        ' receives Nothing, even when the project stored no exception.
                        If ex Is Nothing Then ex = New Exception("Unbekannter Fehler - das FormularProject hat die Exception nicht in den Warnings hinterlegt")
                        Context.ErrorHandling.HandleDataConnectLoadError(newFormular, ex)

                    Case Else
                        ' A reason with no handling here is reported as an error, with the reason
                        ' name as detail, so new warning kinds show up in error reports instead of
                        ' vanishing.
                        ErrorReport.ReportError(ErrorReport.ErrorIDs.FormularLokalLoadWarning, New InvalidOperationException, _
                            Environment.StackTrace, w.Reason.ToString)

                End Select
            Next
        End Sub
#End Region

#Region "Formular bearbeiten-Funktionen"

        ''' <summary>
        ''' Inserts directly after the last selected page in the page slider. For example, if page
        ''' index 2 is the last selected, the new page goes in at index 3.
        ''' </summary>
        Private Sub Formular_NewPage()
            Formular_NewPage(PS_PageSlider.SelectedItems.LastSelectedIndex + 1)
        End Sub
        Private Sub Formular_NewPage(InsertIndex As Integer)
            ' Several pages need the MultiPages feature. Without it, the method stops before any
            ' undo container is opened.
            If Not Context.LizenzRechte.ValidateUseFeature(Permission.Feature.MultiPages) Then Return

            ' Insertion, selection and template assignment share one undo container, so a single
            ' undo removes the new page together with its template change.
            Context.Formular.UndoRedoManager.OpenUndoContainer()
            ' The new page takes the form's current page format and the canvas margin, so it
            ' matches the existing pages.
            Dim newPage = New AppWorkspace.AppWorkspace.AppWorkspacePage(Context.Formular.Format, Context.CanvasMargin)
            Context.Formular.Pages.Insert(InsertIndex, newPage)
            ' The page is selected before SelPage_ChangeSchablone runs, which suggests that call
            ' acts on the selected page, i.e. the new one.
            Workspace.SelectedPage = newPage
            SelPage_ChangeSchablone()
            Context.Formular.UndoRedoManager.CloseUndoContainer()
        End Sub

        ''' <summary>
        ''' Speichert das Formular oder öffnet den Speichern-Dialog.
        ''' </summary>
        ''' <returns>Boolean, das angibt, ob das Formular erfolgreich gespeichert wurde.</returns>
        Public Function Formular_Save(Optional NewSaveLocation As Boolean = False) As Boolean
            ' A SavePath of Nothing means the form was never saved, so the save dialog is forced
            ' further down.
            Dim savePath As String = Context.Formular.SavePath
            Dim FMPX_NewSavePath As String = Nothing
            Dim showSaveLocationDialog As Boolean = savePath Is Nothing OrElse NewSaveLocation

#Region "check for FMP-Save and create FMPX-Path"
            'Statt das Formular direkt im .fmp-Dateiformat zu speichern, wird die
            'Datei geändert und soll mit Extension .fmpx erstellt werden (Legacy für
            'Formulare der Version 3.x.and below)

            Dim set_savePath_FMPX As Boolean = False

            If Not showSaveLocationDialog Then
                Dim saveFI = New IO.FileInfo(Context.Formular.SavePath)
                ' The extension check ignores case, so both ".fmp" and ".FMP" count as the old
                ' format, while ".fmpx" does not match.
                If saveFI.Extension.Length > 0 AndAlso saveFI.Extension.Substring(1).ToLower = "fmp" Then
                    'Datei ist FMP: neues Format vorschlagen: FMPX

                    Dim mbr As MsgBoxResult = MsgBox("Das Formular kann nicht mehr wie bisher im .FMP-Format gespeichert werden - " _
                                                     & "Soll das Formular unter gleichen Namen im neuen .fmpx-Format gespeichert werden?", _
                                                     MsgBoxStyle.Information Or MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore, _
                                                     Context.MsgBoxÜberschrift & " - Neues Dateiformat")
                    ' Set before the answer is evaluated, so after a successful save the new path
                    ' is recorded in the history, whether the user kept the name or picked one in
                    ' the dialog.
                    set_savePath_FMPX = True
                    '"*.fmp" -> "*.fmpx"
                    FMPX_NewSavePath = savePath.Substring(0, savePath.Length - 3) & "fmpx"

                    If mbr = MsgBoxResult.Yes Then

                        savePath = FMPX_NewSavePath
                        ' If an .fmpx file with that name already exists, the save dialog is shown
                        ' instead of silently overwriting it.
                        showSaveLocationDialog = IO.File.Exists(savePath)
                    ElseIf mbr = MsgBoxResult.No Then

                        ' With No, the user chooses a new location in the dialog, which is offered
                        ' the .fmpx name as a suggestion.
                        showSaveLocationDialog = True
                    ElseIf mbr = MsgBoxResult.Cancel Then
                        ' Cancel aborts without saving, and the caller gets False as if the save
                        ' had failed.
                        Return False
                    End If
                End If
            End If
#End Region

            If showSaveLocationDialog Then 'show Save-Dialog
                ' FMPX_NewSavePath is Nothing unless an old-format path was found above, so the
                ' dialog only gets a suggestion in the .fmp case. A result of Nothing means the
                ' dialog was cancelled.
                savePath = ShowDialog_SaveFormular(FMPX_NewSavePath)
                If savePath Is Nothing Then Return False
            End If

            'after choosing save location:
            Try

                ' Saving can succeed with warnings. They are shown only after the title, the
                ' history and the thumbnail have been updated.
                Dim formularSaveWarnings = Context.Formular.SaveFile(savePath)


                ' Disabling Save marks the current state as saved. CheckCanSaveChanges enables it
                ' again once the undo history moves away from the marked version.
                TSB_Save.Enabled = False
                ' History, config and title only change when the file location may have changed. A
                ' plain save to the same path leaves them as they are.
                If showSaveLocationDialog OrElse set_savePath_FMPX Then 'überschreiben des Formulars: History speichern
                    Context.Config.PushLastOpenForm(savePath)
                    Context.Config.save_async()
                    UpdateTitle()
                End If
                ' The thumbnail is refreshed on every successful save, so previews of recent files
                ' show the saved content.
                Context.Thumbnails.CreateOrUpdateFileThumbnail(savePath)
                HandleFormularSaveWarnings(formularSaveWarnings)
                Return True
            Catch ex As IO.IOException
                ' The inner exception's message is preferred, since it usually names the real
                ' cause.
                Dim errorMessage As String = If(ex.InnerException Is Nothing, ex.Message, ex.InnerException.Message)
                ' An access-denied error is split into two cases: a read-only file on disk gets
                ' its own clear message, and every other cause shows the raw error text.
                If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is UnauthorizedAccessException Then
                    Dim fi As New IO.FileInfo(savePath)
                    If fi.Exists AndAlso (fi.Attributes And IO.FileAttributes.ReadOnly) Then
                        MsgBox("Die Datei kann nicht gespeichert werden, da sie schreibgeschützt ist.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    Else
                        MsgBox("Der Zugriff auf die Datei ist aus folgenden Grund fehlgeschlagen: " & _
                           vbCrLf & vbCrLf & _
                           errorMessage, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    End If
                Else
                    MsgBox("Bei Speichern des Formulars ist ein Fehler aufgetreten: " & _
                           vbCrLf & vbCrLf & _
                           errorMessage, MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                End If
            Catch ex As Exception
                MsgBox("Bei Speichern des Formulars ist ein unbekannter Fehler aufgetreten. " & _
                       "Kontaktieren Sie den Support, falls das Problem wiederholt auftritt.", _
                       MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                ' Only unexpected exceptions are reported. IO errors are shown to the user but not
                ' sent to the error report.
                ErrorReport.ReportError(ErrorReport.ErrorIDs.FormularFMPXSaveError, ex, Environment.StackTrace)
            End Try
            ' Reached only after one of the catch blocks, so any failed save returns False.
            Return False
        End Function

        ''' <summary>
        ''' Only warnings of the CouldNotSaveDataConnect kind are acted on. Every other save warning
        ''' is skipped without a message.
        ''' </summary>
        Private Shared Sub HandleFormularSaveWarnings(saveWarnings As IEnumerable(Of Warning))
            For Each w In saveWarnings

                Select Case w.Reason
                    Case WarningReason.CouldNotSaveDataConnect
                        ' The handler needs an exception as the first Data item. If Data is empty
                        ' or holds something else, the problem is reported instead of being passed
                        ' on.
                        If Not w.Data.Any OrElse Not TypeOf w.Data.First Is Exception Then
                            ErrorReport.ReportError(ErrorReport.ErrorIDs.Unknown, New Exception("SaveWarning konnte nicht behandelt werden. Warning: " & w.Reason.ToString), Environment.StackTrace)
                        Else
                            Context.ErrorHandling.HandleFormularDataConnectSaveException(w.Data.First)
                        End If
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Requires the Export feature and stops when Formular_CheckNeedContent returns True,
        ''' before any dialog is shown.
        ''' </summary>
        Public Sub Formular_Export_Bild()
            If Not Context.LizenzRechte.ValidateUseFeature(Permission.Feature.Export) Then Return
            If Formular_CheckNeedContent() Then Return

            'Zeige Dialog zur Bestimmung von Pfad/Dateiformat/Alle Seiten
            Dim merged As Boolean = False
            Dim path As String = Nothing
            ' PNG is the default format handed to the dialog. The dialog is expected to fill in
            ' path, format and merged, and a path still Nothing afterwards ends the export.
            Dim format As Imaging.ImageFormat = Imaging.ImageFormat.Png
            ShowDialog_SaveImage(path, format, merged)
            If path Is Nothing Then Return

            'lege Bild-Export-Task an und führe aus
            Dim direktÖffnen As Boolean = Context.Config.IsStrEnabled(Config.StrFlag.ShowFolderAfterImageExport)
            Dim exportTask = ExportTask.CreateImageExport(path, format)
            ' Merged exports write all pages into one file. Otherwise each page gets its own file.
            exportTask.Grouping = If(merged, GroupingBehaviour.MergePagesIntoOneFile, GroupingBehaviour.SavePagesIntoSeperateFiles)
            exportTask.OpenAfterCreation = If(direktÖffnen, OpenBehaviour.OpenFolder, OpenBehaviour.OpenNever)
            ' All pages of the form are exported, not only the selected one.
            exportTask.ExecuteExportTask(Context.Formular.Pages)
        End Sub
        Public Sub Formular_Export_PDF()
            If Not Context.LizenzRechte.ValidateUseFeature(Permission.Feature.Export) Then Return
            If Formular_CheckNeedContent() Then Return

            ' The dialog offers the form's file name as the default, and extra controls are added
            ' to it through the two callbacks.
            Dim toOpenPath As String = ShowDialog_SaveDialogEx(
                                                New Dialogs.SaveFileDialogEx(AddressOf AddDialogControls,
                                                                             AddressOf HandleDialogControls) With _
                                                {
                                                    .Filter = "PDF (*.pdf)|*.pdf",
                                                    .Title = "Formular als PDF exportieren",
                                                    .FileName = Context.Formular.FileName(False)
                                                })
            If toOpenPath Is Nothing Then Return 'abgebrochen
            ' A config flag decides whether the finished PDF is opened right after the export.
            Dim direktÖffnen As Boolean = Context.Config.IsStrEnabled(Config.StrFlag.ShowPDFAfterExport)

            Dim exportTask = ExportTask.CreatePdfExport(toOpenPath)
            exportTask.OpenAfterCreation = If(direktÖffnen, OpenBehaviour.OpenPdf, OpenBehaviour.OpenNever)
            exportTask.ExecuteExportTask(Context.Formular.Pages)
        End Sub

        ''' <summary>
        ''' Restores each control's content that was moved aside. It first hides the need-content
        ''' markers, because that is part of the reset.
        ''' </summary>
        Private Sub Formular_ResetContent()
            Dim curState As Boolean = Context.AnyControlShowNeedContent
            If curState Then Context.SetShowNeedContent(False)

            ' If no control has cleared content, nothing can be restored. The info message appears
            ' only when no markers were showing, so that hiding them already counts as the visible
            ' reaction.
            If Not Context.Formular.SelControls.Any(Function(sc) sc.IsContentCleared) Then
                'Formular war geladen, enthält aber keine NeedContent-Inhalte
                If Not curState Then
                    MsgBox("Der Inhalt des Formulars entspicht bereits dem zuletzt gespeicherten Zustand.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                End If
                Return
            End If

            ' All restored controls share one named undo container, so the whole reset is undone
            ' in one step.
            Context.Formular.UndoRedoManager.OpenUndoContainer("Formular zurücksetzen")
            For Each sc In Context.Formular.SelControls
                sc.MoveBackableContent_MoveBack()
            Next
            Context.Formular.UndoRedoManager.CloseUndoContainer()
        End Sub

        Private Sub Check_FormularFile_Changed()
            ' Because of short-circuiting, the user is only asked when a form is loaded and its
            ' source file is reported as changed.
            If Context.Formular IsNot Nothing AndAlso _
                Context.Formular.PopFileSourceChanged AndAlso _
                MsgBox("Das Formular wurde verändert. Soll es neu geladen werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, _
                       Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then
                ' Reloads the same file from SavePath. The meaning of the True argument lives in
                ' Formular_Open.
                Formular_Open(Context.Formular.SavePath, True)
            End If
        End Sub

        ''' <summary>Aktiviert/Deaktiviert den Speichern-MenuItem.</summary>
        Public Sub CheckCanSaveChanges()
            ' Once enabled, Save stays enabled until Formular_Save turns it off. Otherwise it is
            ' enabled for a never-saved form or when the undo history is away from its marked
            ' version, and it is always off when no form is loaded.
            TSB_Save.Enabled = Context.Formular IsNot Nothing AndAlso (TSB_Save.Enabled OrElse Context.Formular.SavePath Is Nothing _
                                OrElse Not Context.Formular.UndoRedoManager.IsMarkedVersion())
        End Sub

        ''' <summary>
        ''' Vor dem Schließen eines Formular (oder Schließen des FormPrinters) wird geprüft, ob es neue Änderungen gibt
        ''' und optional Gelegenheit geboten dieses zu speichern.
        ''' </summary>
        ''' <returns>Boolean, das aussagt, ob das Formular nun geändert oder neu geöffnet/erstellt werden darf.</returns>
        Private Function CheckforFormularEditAndNotSaved() As Boolean
            ' save_msg stays Nothing when there is nothing to ask about, which makes the function
            ' return True without a prompt.
            Dim save_msg As String = Nothing
            If Context.Formular IsNot Nothing Then

                'check for changed formular:
                Dim hasUncommitedChangedVersions As Boolean
                Dim hasUncommitedDataContent As Boolean
                ' A never-saved form has both flags set to False, so only the zoom comparison can
                ' trigger a prompt for it.
                Dim formularPlainNew As Boolean = Context.Formular.SavePath Is Nothing
                ' Only undo entries in the backend-change category count as changes to the form
                ' itself.
                hasUncommitedChangedVersions = Not formularPlainNew AndAlso Not Context.Formular.UndoRedoManager.IsMarkedVersion(Context.UndoCategory_BackendChange)
                ' The same version check, with the DataConnect-content category added, decides
                ' whether the prompt names changed DataConnect records.
                hasUncommitedDataContent = Not formularPlainNew AndAlso Context.Formular.UndoRedoManager.IsMarkedVersion(Context.UndoCategory_BackendChange.Concat(Context.UndoCategory_DataConnectContent))

                If hasUncommitedChangedVersions Then
                    If hasUncommitedDataContent Then
                        save_msg = "Es wurden DataConnect-Datensätze geändert. Möchten Sie die Änderungen speichern?"
                    Else
                        save_msg = "Möchten Sie die Änderungen im aktuellen Formular speichern?"
                    End If
                ElseIf Context.Formular.Attributes.GetAttribute("ZoomFactor") <> Context.Formular.GetAttribute("ZoomFactorAfterLoad") Then
                    save_msg = "Der Zoom wurde geändert. Möchten Sie das Formular speichern?"
                End If
            End If
            If save_msg IsNot Nothing Then
                Dim res As MsgBoxResult = MsgBox(save_msg, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel, Context.MsgBoxÜberschrift)
                ' With Yes, the result depends on the save itself, so a cancelled or failed save
                ' also blocks closing.
                If res = MsgBoxResult.Yes Then Return Formular_Save()
                ' No lets the caller go on without saving, and Cancel returns False to keep the
                ' form open.
                Return Not res = MsgBoxResult.Cancel
            End If
            Return True
        End Function

        Public Sub Formular_Print(showPrintDialog As Boolean, Optional records As IEnumerable(Of IRecord) = Nothing)
            ' The need-content check is skipped under remote control, presumably because nobody is
            ' there to answer its prompts.
            If Not Context.RemoteControl AndAlso Formular_CheckNeedContent() Then Return
            Try
                'init printtask:
                Dim printtask As PrintTask
                ' Passing records switches to a serial print with the form's merge-print settings.
                ' Without records, a simple print task is built.
                If records IsNot Nothing Then
                    printtask = PrintTask.CreatePrintTaskForSerialPrint(Context.Formular, Context.Formular.MergePrint_Druckeinweisung)
                Else
                    printtask = PrintTask.CreateSimplePrintTask(Context.Formular)
                End If
                ' The print task is given the page selected in the workspace.
                printtask.SelectedPage = Workspace.SelectedPage
                printtask.DisplayPrintDialog = showPrintDialog
                ' records is passed through in both cases and is Nothing for a simple print.
                printtask.ExecutePrintTask(records)
            Catch ex As AbortException
                'Do nothing - the user has cancelled the print
            Catch ex As Exception
                MsgBox(String.Format("Beim Drucken ist ein unerwarteter Fehler aufgetreten"), MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                ErrorReport.ReportError(ErrorReport.ErrorIDs.TaskBuilderError, ex, Environment.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Serial printing needs the DataConnect feature and a configured DataConnect. Without one,
        ''' the user is offered to set it up right away.
        ''' </summary>
        Private Sub Formular_SerialPrint()
            If Not Context.LizenzRechte.ValidateUseFeature(Permission.Feature.DataConnect) Then Return
            If Context.Formular.DataConnect IsNot Nothing Then
                Dim seriendruck As New Seriendruck
                ' The serial print window opens modeless with this window as owner, so the main
                ' window stays usable.
                seriendruck.Show(Me)
            Else
                If MsgBox("Um einen Seriendruck starten zu könen, muss DataConnect eingerichtet sein. Möchten Sie jetzt eiene DataConnect-Verbindung einrichten?", MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then ShowDialog_DataConnect(Of SetupWindowFile_DataConnect)()
            End If
        End Sub

        Private Sub UpdateQuickPrintPrinter()
            ' The toolbar text shows the current quick-print printer, so it has to be called again
            ' whenever that printer changes.
            TSB_QuickPrint.Text = String.Format("Schnelldruck ({0})", PrintTask.QuickPrintPrinterName)
        End Sub

        Private Sub ShowDruckoptionen()
            Using opt As New Druckoptionen
                opt.ShowDialog(Me)
            End Using
        End Sub
#End Region

#Region "Zwischenablage"

#Region "Copy/Cut/Paste"
        Private Sub Handle_ClipboardDataChanged()
            UpdateClipboardButtons()
        End Sub

        Private ReadOnly Property CanCut_PS() As Boolean
            Get
                ' Page-slider actions apply only while the page slider has focus, which keeps them
                ' from competing with workspace or text actions.
                Return PS_PageSlider.Focused AndAlso PS_PageSlider.CanCutPages
            End Get
        End Property

        Private ReadOnly Property CanCopy_PS() As Boolean
            Get
                Return PS_PageSlider.Focused AndAlso PS_PageSlider.CanCopyPages
            End Get
        End Property

        Private ReadOnly Property CanPaste_PS() As Boolean
            Get
                ' Pasting pages also needs a loaded form to paste into.
                Return Context.Formular IsNot Nothing AndAlso PS_PageSlider.Focused AndAlso PS_PageSlider.CanPastePages
            End Get
        End Property

        Private ReadOnly Property CanDelete_PS() As Boolean
            Get
                Return PS_PageSlider.Focused AndAlso PS_PageSlider.CanDeletePages
            End Get
        End Property

        Private ReadOnly Property CanCut_Workspace() As Boolean
            Get
                ' Workspace cut requires Normal mode outside PageDesign mode, and no focused
                ' control may hold a value the user has just edited, so a cut does not act on
                ' objects while their text is being changed.
                Return Context.Modus(SelectableControlBase.Modie.Normal) AndAlso Not Context.Modus(SelectableControlBase.Modie.PageDesign) AndAlso _
                        Not SelectedControls_AnyEditValue AndAlso AWS_Main.CanCutObjects
            End Get
        End Property

        Private ReadOnly Property CanCopy_Workspace() As Boolean
            Get
                Return Context.Modus(SelectableControlBase.Modie.Normal) AndAlso Not Context.Modus(SelectableControlBase.Modie.PageDesign) AndAlso _
                        Not SelectedControls_AnyEditValue AndAlso AWS_Main.CanCopyObjects
            End Get
        End Property

        Private ReadOnly Property CanPaste_Workspace() As Boolean
            Get
                ' Unlike cut, copy and delete, workspace paste also requires a loaded form and
                ' focus on the workspace.
                Return Context.Formular IsNot Nothing AndAlso Context.Modus(SelectableControlBase.Modie.Normal) AndAlso Not Context.Modus(SelectableControlBase.Modie.PageDesign) AndAlso _
                        Not SelectedControls_AnyEditValue AndAlso AWS_Main.Focused AndAlso AWS_Main.CanPasteObjects
            End Get
        End Property

        ''' <summary>
        ''' Delete only needs at least one selected object. It does not ask the workspace for a
        ''' capability.
        ''' </summary>
        Private ReadOnly Property CanDelete_Workspace() As Boolean
            Get
                Return Context.Modus(SelectableControlBase.Modie.Normal) AndAlso Not Context.Modus(SelectableControlBase.Modie.PageDesign) AndAlso _
                        Not SelectedControls_AnyEditValue AndAlso AWS_Main.SelectedObjects.Count > 0
            End Get
        End Property

        Private ReadOnly Property CanCut_Text() As Boolean
            Get
                ' Text actions need exactly one focused selected control, and it must be a
                ' SelectableControlBase, because only then can the content call be made.
                Return SelectedFocusedControls.Length = 1 AndAlso TypeOf (SelectedFocusedControls(0)) Is SelectableControlBase AndAlso
                        SelectedFocusedControls(0).CanCutContent
            End Get
        End Property

        Private ReadOnly Property CanCopy_Text() As Boolean
            Get
                Return SelectedFocusedControls.Length = 1 AndAlso TypeOf (SelectedFocusedControls(0)) Is SelectableControlBase AndAlso
                        SelectedFocusedControls(0).CanCopyContent
            End Get
        End Property

        Private ReadOnly Property CanPaste_Text() As Boolean
            Get
                ' Text paste is also blocked in PageDesign mode, while text cut and copy are not.
                Return Not Context.Modus(SelectableControlBase.Modie.PageDesign) AndAlso SelectedFocusedControls.Length = 1 AndAlso TypeOf (SelectedFocusedControls(0)) Is SelectableControlBase AndAlso
                        SelectedFocusedControls(0).CanPasteContent
            End Get
        End Property

        ''' <summary>
        ''' True if any focused selected control reports a value changed by the user. This blocks
        ''' object-level clipboard actions in the workspace.
        ''' </summary>
        Private ReadOnly Property SelectedControls_AnyEditValue() As Boolean
            Get
                Return SelectedFocusedControls.Any(Function(s) s.AnyValueChangedByUser())
            End Get
        End Property

        ''' <summary>
        ''' Each menu item and its toolbar button are enabled together. Delete has no toolbar button
        ''' and no text case.
        ''' </summary>
        Private Sub UpdateClipboardButtons()
            TSM_Cut.Enabled = CanCut_PS OrElse CanCut_Workspace OrElse CanCut_Text
            TSB_Cut.Enabled = TSM_Cut.Enabled

            TSM_Copy.Enabled = CanCopy_PS OrElse CanCopy_Workspace OrElse CanCopy_Text
            TSB_Copy.Enabled = TSM_Copy.Enabled

            TSM_Paste.Enabled = CanPaste_PS OrElse CanPaste_Workspace OrElse CanPaste_Text
            TSB_Paste.Enabled = TSM_Paste.Enabled

            TSM_Delete.Enabled = CanDelete_PS Or CanDelete_Workspace
        End Sub

        Private Sub Handle_CutAction()
            Try
                ' The order page slider, then workspace, then text matches UpdateClipboardButtons,
                ' so the action taken is the one that enabled the button.
                If CanCut_PS Then
                    PS_PageSlider.CutSelectedPages()
                ElseIf CanCut_Workspace Then
                    AWS_Main.CutObjects(AWS_Main.SelectedObjects)
                ElseIf CanCut_Text Then
                    ' Cutting text is wrapped in a named undo container, so it can be undone as
                    ' one step.
                    Context.Formular.UndoRedoManager.OpenUndoContainer("Ausschneiden")
                    SelectedFocusedControls.First.CutContent()
                    Context.Formular.UndoRedoManager.CloseUndoContainer()
                End If
            Catch ex As Exception
                MsgBox("Beim Ausschneiden ist ein Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                ErrorReport.ReportError(ErrorReport.ErrorIDs.CutError, ex, Environment.StackTrace)
            Finally
                ' The buttons are refreshed even after an error, because the selection and
                ' clipboard may have changed partway through.
                UpdateClipboardButtons()
            End Try
        End Sub

        Private Sub Handle_CopyAction()
            Try
                ' Uses the same order as the cut handler: pages first, then workspace objects,
                ' then text in the single focused control.
                If CanCopy_PS Then
                    PS_PageSlider.CopySelectedPages()
                ElseIf CanCopy_Workspace Then
                    AWS_Main.CopyObjects(AWS_Main.SelectedObjects)
                ElseIf CanCopy_Text Then
                    ' Copying text is wrapped in an undo container just like cutting. Whether
                    ' copying records anything lives in CopyContent.
                    Context.Formular.UndoRedoManager.OpenUndoContainer("Kopieren")
                    SelectedFocusedControls.First.CopyContent()
                    Context.Formular.UndoRedoManager.CloseUndoContainer()
                End If
            Catch ex As Exception
                MsgBox("Beim Kopieren ist ein Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                ErrorReport.ReportError(ErrorReport.ErrorIDs.CopyError, ex, Environment.StackTrace)
            Finally
                ' Refreshing in Finally keeps Paste in step with the new clipboard content,
                ' whether or not the copy succeeded.
                UpdateClipboardButtons()
            End Try
        End Sub

#End Region

#End Region


    End Class
End Namespace
