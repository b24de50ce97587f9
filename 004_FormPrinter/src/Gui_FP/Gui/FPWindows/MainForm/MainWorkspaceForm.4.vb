' Handles the main window's output commands (image export, PDF export, single and serial
' printing), the checks that run before output, the prompt for unsaved changes, resetting the form
' content, and routing clipboard commands. Export and print share one sequence: refresh the
' current DataConnect record, check the licence where required, then run the required-field and
' text-overflow checks, and only then build and run a task. Cut, copy, paste and delete go to the
' page slider first, then the workspace, then a single focused text control. The same Can…
' properties decide which target is used and which menu and toolbar items are enabled. Changes to
' content are grouped in the form's undo manager so that one undo step reverses each of them.
Imports System.Drawing.Imaging
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles
Imports AppWorkspace
Imports AppWorkspace.AdditionalControls
Imports AppWorkspace.Objects
Imports FormPrinter.App.Analyze
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.AppFolders
Imports FormPrinter.App.Common.AppVersion
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.Extensions
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports log4net

Namespace Gui_FP.Gui.FPWindows.MainForm
    Partial Public NotInheritable Class MainWorkspaceForm
        Inherits Form
        Implements IDataConnectMappingTab

        ''' <summary>
        ''' Exports the pages as image files. The licence check and the readiness check are joined
        ''' with AndAlso, so the readiness dialogs appear only when export is permitted. The save
        ''' dialog sets the path, the image format and whether pages are grouped, starting from PNG
        ''' with no grouping.
        ''' </summary>
        Private Sub Formular_Export_Bild()
            UpdateDataBeforeOutput()
            If Context.LicenseManager.HasPermissionAfterPromotion(Features.Export) AndAlso Formular_CheckReadyForPrintOrExport() Then

                Dim filepath As String = Nothing

                Dim encoder As ImageFormat = ImageFormat.Png
                Dim groupPages As Boolean = False
                ' Makes the title plural when there is more than one page. For example, 3 pages
                ' give "Formular als Bilddateien exportieren".
                Dim title As String = "Formular als Bilddatei" & If(Context.Formular.Pages.Count > 1, "en", "") & " exportieren"
                Dialogs.SaveImageDialog(Me, filepath, encoder, groupPages, title, "Alle Seiten in eine Datei")

                ' The path stays Nothing when the dialog produces no file, and the export is then
                ' skipped.
                If filepath Is Nothing Then Exit Sub


                Dim openSubdirectoryAfterSaving As Boolean = Context.Config(Settings.FlagProperties.ShowFolderAfterImageExport)
                Dim exprt As ExportTask = GuiLogic.ImageExportTask.CreateImageExport(filepath, encoder)

                ' If grouping is chosen, one file holds every page. Otherwise one file is written
                ' for each page and record combination.
                exprt.Grouping = If(groupPages, GroupingBehaviour.OneFileForAll, GroupingBehaviour.OneFileForEachPageAndRecord)
                ' A configuration flag decides whether Explorer opens on the target folder after
                ' the export.
                exprt.OpenAfterCreation = If(openSubdirectoryAfterSaving, OpenBehaviour.OpenInExplorer, OpenBehaviour.DontOpen)
                exprt.ExecuteExportTask(Context.Formular.Pages, Nothing)
            End If
        End Sub
        ''' <summary>
        ''' Exports the whole form, with all data, into one PDF file. It uses the same permission
        ''' and readiness gate as the image export. The extended save dialog gets callbacks that
        ''' build and read its extra controls, and it suggests the form name as the file name.
        ''' </summary>
        Private Sub Formular_Export_PDF()
            UpdateDataBeforeOutput()
            If Context.LicenseManager.HasPermissionAfterPromotion(Features.Export) AndAlso Formular_CheckReadyForPrintOrExport() Then

                Dim filter As String = "PDF (*.pdf)|*.pdf"

                Dim dialog As New Dialogs.SaveFileDialogEx(
                                                AddressOf Formular_Export_PDF_CreateCustomControls,
                                                AddressOf Formular_Export_PDF_GetResultFromCustomControls
                                            ) With {
                                                 .Filter = filter,
                                                 .Title = "Formular als PDF exportieren",
                                                 .FileName = Context.Formular.FormularName(False)
                                             }
                Dim filepath As String = ShowDialog_SaveDialogEx(dialog, Me)
                ' A Nothing result from the dialog helper means no file was chosen, so nothing is
                ' exported.
                If filepath Is Nothing Then Exit Sub

                Dim openFileAfterCreation As Boolean = Context.Config(Settings.FlagProperties.ShowPdfAfterExport)
                Dim exportTask = GuiLogic.PdfExportTask.CreateForExportPdfAllDataInOneFile(filepath)
                ' Unlike the image export, this option runs the created PDF itself instead of
                ' opening its folder.
                exportTask.OpenAfterCreation = If(openFileAfterCreation, OpenBehaviour.Execute, OpenBehaviour.DontOpen)

                exportTask.ExecuteExportTask(Context.Formular.Pages, Nothing)
            End If
        End Sub
        ''' <summary>
        ''' Refreshes the current DataConnect record before any print or export so the output shows
        ''' the latest values. Forms without DataConnect are left alone.
        ''' </summary>
        Private Shared Sub UpdateDataBeforeOutput()
            If Context.Formular.HasDataConnect Then _
                Context.Formular.DataConnect.Datensätze.RefreshCurrentRecord()
        End Sub
        ''' <summary>
        ''' Moves every control back to its last saved content. Highlighting of missing required
        ''' content is switched off first, and that alone counts as a visible effect.
        ''' </summary>
        Private Shared Sub ResetFormularContent()
            Dim currentAnyControlShowNeedContent As Boolean = Context.AnyControlShowNeedContent
            If currentAnyControlShowNeedContent Then Context.SetShowNeedContent(False)
            ' If no control has anything to move back, the method returns without an undo step.
            ' The "already at saved state" message is shown only when no highlighting was switched
            ' off just before.
            If Not Context.Formular.SelControls.Any(Function(selControl) selControl.CanMoveBack) Then
                If Not currentAnyControlShowNeedContent _
                    Then MsgBox("Der Inhalt des Formulars entspricht bereits dem zuletzt gespeicherten Zustand.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                Exit Sub
            End If

            ' All the move-back calls share one undo container, so one undo restores the whole
            ' form.
            Context.Formular.UndoRedoManager.OpenUndoContainer("Formular zurücksetzen")
            For Each selControl In Context.Formular.SelControls
                selControl.MoveBackableContent_MoveBack()
            Next
            Context.Formular.UndoRedoManager.CloseUndoContainer()

        End Sub
        ''' <summary>
        ''' Runs whenever the window is activated or resized. If the form reports that its source
        ''' file changed, the user may reload it from its save path.
        ''' </summary>
        Private Sub Check_FormularFile_Changed() Handles Me.Activated, Me.SizeChanged
            If Context.Formular IsNot Nothing AndAlso Context.Formular.PopFileSourceChanged Then
                If MsgBox("Das Formular wurde verändert. Soll es neu geladen werden?", vbQuestion Or vbYesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then Formular_Open(Context.Formular.SavePath)
            End If
        End Sub
        ''' <summary>
        ''' Enables the save button for a form that was never saved or that differs from the undo
        ''' manager's marked version. The current enabled state is ORed in, so once the button is
        ''' on, only a missing form turns it off. Undoing back to the saved state leaves it enabled.
        ''' </summary>
        Public Sub CheckCanSaveChanges()
            TSB_Save.Enabled = Context.Formular IsNot Nothing AndAlso (TSB_Save.Enabled OrElse Context.Formular.SavePath Is Nothing OrElse Not Context.Formular.UndoRedoManager.IsMarkedVersion())
        End Sub
        ''' <summary>
        ''' Returns True when the caller may go on, such as closing or replacing the form, and False
        ''' to stop. The database view model asks first, and if it refuses, no further prompts
        ''' appear. Otherwise at most one question is asked, chosen by the branches below in order.
        ''' </summary>
        Private Function CheckforFormularEditAndNotSaved() As Boolean
            Dim msg As String = Nothing
            Dim result As Boolean = True

            If Not _databaseViewModel.AskWhenNotSavedChanges() Then
                result = False
            ElseIf Context.Formular IsNot Nothing Then

                Dim savePathIsNothing As Boolean = Context.Formular.SavePath Is Nothing
                ' Category argument for the next check: an empty array when the config flag asks
                ' for warnings on all changes, otherwise only the backend-change category.
                Dim warnByUnsavedFormularChanges As String() =
                                If _
                                    (
                                        Context.Config(Settings.FlagProperties.WarnByAllUnsavedFormularChanges),
                                            New String() {},
                                        New String() {Context.UndoCategory_BackendChange}
                                    )
                ' A form without a save path always counts as changed.
                Dim anyChanges_ExcludeDataConnect As Boolean = savePathIsNothing OrElse Not Context.Formular.UndoRedoManager.IsMarkedVersion(warnByUnsavedFormularChanges)

                ' Uses the non-short-circuit And, so both marked-version checks are always
                ' evaluated. The value is True when the two-category check holds and the form is
                ' not at the marked version for DataConnect content.
                Dim anyChanges_DataConnect As Boolean =
                           Context.Formular.UndoRedoManager.IsMarkedVersion(
                                   {Context.UndoCategory_BackendChange},
                                   {Context.UndoCategory_DataConnectContent}
                               ) And Not Context.Formular.UndoRedoManager.IsMarkedVersion({Context.UndoCategory_DataConnectContent})

                ' True when the form differs from the marked version in the print-configuration
                ' category.
                Dim anyChanges_PrintSettings As Boolean = Not Context.Formular.UndoRedoManager.IsMarkedVersion({Context.UndoCategory_PrintConfigration})
                If anyChanges_ExcludeDataConnect Then
                    ' The DataConnect message is used only for forms that already have a save
                    ' path. New forms fall through to the later branches.
                    If anyChanges_DataConnect And Not savePathIsNothing Then
                        msg = "Der Inhalt vono DataConnect-Datensätze wurde geändert. Möchten Sie die Änderungen speichern?"
                    ElseIf (anyChanges_PrintSettings And Context.Formular.UndoRedoManager.IsMarkedVersion(
                                   {Context.UndoCategory_FontendChange, Context.UndoCategory_BackendChange},
                                   {Context.UndoCategory_PrintConfigration}
                               )
                        ) Then
                        ' In this branch the user gets a plain Yes/No/Cancel question, which is
                        ' handled below like every other message.
                        msg = "Die Druckeinstellungen oder Einstellungen zur Optimierung des Druckergebnisses wurden geändert. Sollen diese gespeichert werden?"
                    ElseIf (anyChanges_PrintSettings And Context.Formular.UndoRedoManager.IsMarkedVersion(
                                   {Context.UndoCategory_BackendChange},
                                   {Context.UndoCategory_PrintConfigration}
                               )
                        ) Then
                        ' When only backend changes and print settings differ, a dedicated dialog
                        ' offers to save everything or only the print configuration.
                        Using saveSettingsBox = New MsgBoxForSavePrintSetings
                            Dim selectedResult As SavePrintSettingsResult = saveSettingsBox.ShowDialog
                            If selectedResult = SavePrintSettingsResult.SaveAll Or selectedResult = SavePrintSettingsResult.SavePrintConfigurationOnly Then
                                ' The second argument of Formular_Save is True only for "print
                                ' configuration only", and the save result becomes the return
                                ' value.
                                result = Formular_Save(False, selectedResult = SavePrintSettingsResult.SavePrintConfigurationOnly)
                            Else
                                ' Any other choice lets the caller go on, except Abort, which
                                ' returns False.
                                result = selectedResult <> SavePrintSettingsResult.Abort
                            End If


                        End Using
                    Else
                        msg = "Möchten Sie die Änderungen im aktuellen Formular speichern?"
                    End If
                ElseIf Context.Formular.Attributes.GetAttribute("ZoomFactor") <> Context.Formular.GetAttribute("SavedZoomFactor") Then
                    msg = "Der Zoom wurde geändert. Möchten Sie das Formular speichern?"
                End If
            End If

            If msg IsNot Nothing Then
                ' Yes saves and returns the save result. No returns True without saving. Cancel
                ' returns False.
                Dim msgResult As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                If msgResult = MsgBoxResult.Yes Then
                    result = Formular_Save(False, False)
                Else
                    result = msgResult <> MsgBoxResult.Cancel
                End If
            End If
            Return result
        End Function
        ''' <summary>
        ''' Prints the form. Passing records selects a serial print task over those records,
        ''' otherwise a simple print task is used. The readiness check runs before the try block, so
        ''' a refused check neither logs nor touches CanCloseMainForm.
        ''' </summary>
        Public Sub Formular_Print(ByVal showPrintDialog As Boolean, Optional records As IEnumerable(Of IRecord) = Nothing)

            UpdateDataBeforeOutput()

            If Not Formular_CheckReadyForPrintOrExport() Then Exit Sub
            Try
                Try
                    guiLogger.Info("Beginne Druckvorgang")

                    Dim pdTask As PrintTask
                    If records IsNot Nothing Then
                        pdTask = PrintTask.CreatePrintTaskForSerialPrint(Context.Formular)
                    Else
                        pdTask = PrintTask.CreateSimplePrintTask(Context.Formular)
                    End If

                    ' The task gets the page currently selected in the workspace. The flag decides
                    ' whether the printer settings dialog is shown.
                    pdTask.SelectedPage = Workspace.SelectedPage
                    pdTask.ShowPrinterSettings = showPrintDialog

                    ' Blocks closing the main window while the task runs. The outer Finally resets
                    ' the flag even when the print fails or is aborted.
                    Me.CanCloseMainForm = False
                    pdTask.ExecutePrintTask(records)
                Catch ex As AbortException
                Catch ex As Exception
                    ' An AbortException is swallowed silently as a cancel. Any other exception
                    ' shows a message and is logged, and the method returns normally.
                    MsgBox(String.Format("Beim Drucken ist ein unerwarteter Fehler aufgetreten"), MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                    guiLogger.Error("Drucktask konnte nicht erzeug werden", ex)
                End Try
            Finally
                Me.CanCloseMainForm = True
                guiLogger.Info("Druckvorgang beendet")
            End Try
        End Sub
        ''' <summary>
        ''' Needs the DataConnect licence. With a DataConnect connection, the serial print window
        ''' opens modelessly, owned by this form. Without one, the user is offered the DataConnect
        ''' setup dialog instead.
        ''' </summary>
        Private Sub Formular_SerialPrint()
            If Context.LicenseManager.HasPermissionAfterPromotion(Features.DataConnect) Then
                If Context.Formular.DataConnect IsNot Nothing Then
                    Dim serialPrintWindow As New Seriendruck
                    serialPrintWindow.Show(Me)
                Else
                    If MsgBox("Um einen Seriendruck starten zu können, muss DataConnect eingerichtet sein. Möchten Sie jetzt einene DataConnect-Verbindung einrichten?", MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) = MsgBoxResult.Yes Then _
                        ShowDialog_DataConnect(Of SetupWindowFile_DataConnect)()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Shows the print options modally and disposes the dialog when it closes.
        ''' </summary>
        Private Sub ShowDruckoptionen()
            Using optionsDialog As New Druckoptionen()
                optionsDialog.ShowDialog(Me)
            End Using
        End Sub
        ''' <summary>
        ''' A clipboard change can make paste possible or impossible, so the button states are
        ''' recomputed.
        ''' </summary>
        Private Sub Handle_ClipboardDataChanged()
            UpdateClipboardButtons()
        End Sub

        ''' <summary>
        ''' Page slider actions apply only while the slider has focus. Paste also needs an open
        ''' form.
        ''' </summary>
        Private ReadOnly Property CanCut_PS As Boolean
            Get
                Return PS_PageSlider.Focused AndAlso PS_PageSlider.CanCutPages
            End Get
        End Property
        Private ReadOnly Property CanCopy_PS As Boolean
            Get
                Return PS_PageSlider.Focused AndAlso PS_PageSlider.CanCopyPages
            End Get
        End Property
        Private ReadOnly Property CanPaste_PS As Boolean
            Get
                Return Context.Formular IsNot Nothing AndAlso PS_PageSlider.Focused AndAlso PS_PageSlider.CanPastePages
            End Get
        End Property
        Private ReadOnly Property CanDelete_PS As Boolean
            Get
                Return PS_PageSlider.Focused AndAlso PS_PageSlider.CanDeletePages
            End Get
        End Property

        ''' <summary>
        ''' Workspace actions need Edit mode, no DataConnect relation configuration in progress, and
        ''' no selected control currently editing its value.
        ''' </summary>
        Private ReadOnly Property CanCut_Workspace As Boolean
            Get
                Return (Context.Modus(SelectableControlBase.Modie.Edit) AndAlso Not Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation) AndAlso Not SelectedControls_AnyEditValue AndAlso AWS_Main.CanCutObjects)
            End Get
        End Property
        Private ReadOnly Property CanCopy_Workspace As Boolean
            Get
                Return (Context.Modus(SelectableControlBase.Modie.Edit) AndAlso Not Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation) AndAlso Not SelectedControls_AnyEditValue AndAlso AWS_Main.CanCopyObjects)
            End Get
        End Property
        Private ReadOnly Property CanPaste_Workspace As Boolean
            Get
                ' Unlike cut and copy, workspace paste also needs the workspace itself to have
                ' focus.
                Return Context.Formular IsNot Nothing AndAlso (Context.Modus(SelectableControlBase.Modie.Edit) AndAlso Not Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation) AndAlso Not SelectedControls_AnyEditValue AndAlso AWS_Main.Focused AndAlso AWS_Main.CanPasteObjects)
            End Get
        End Property
        Private ReadOnly Property CanDelete_Workspace As Boolean
            Get
                ' Delete needs at least one selected workspace object.
                Return (Context.Modus(SelectableControlBase.Modie.Edit) AndAlso Not Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation) AndAlso Not SelectedControls_AnyEditValue AndAlso AWS_Main.SelectedObjects.Count > 0)
            End Get
        End Property

        Private ReadOnly Property CanCut_Text As Boolean
            Get
                ' Text actions need exactly one selected and focused control, and that control
                ' must allow the action. With zero or several controls, the result is False.
                Return SelectedFocusedControls.Length = 1 AndAlso (TypeOf SelectedFocusedControls(0) Is SelectableControlBase AndAlso SelectedFocusedControls(0).CanCutContent)
            End Get
        End Property
        Private ReadOnly Property CanCopy_Text As Boolean
            Get
                Return SelectedFocusedControls.Length = 1 AndAlso (TypeOf SelectedFocusedControls(0) Is SelectableControlBase AndAlso SelectedFocusedControls(0).CanCopyContent)
            End Get
        End Property
        Private ReadOnly Property CanPaste_Text As Boolean
            Get
                ' Pasting text is also blocked while DataConnect relations are being configured.
                Return Not Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation) AndAlso SelectedFocusedControls.Length = 1 AndAlso (TypeOf SelectedFocusedControls(0) Is SelectableControlBase AndAlso SelectedFocusedControls(0).CanPasteContent)
            End Get
        End Property

        ''' <summary>
        ''' True when any selected and focused control is in value-editing mode, which stops
        ''' workspace object actions so they don't interfere with the text being edited.
        ''' </summary>
        Private ReadOnly Property SelectedControls_AnyEditValue As Boolean
            Get
                Return SelectedFocusedControls.Any(Function(SelControl As SelectableControlBase) SelControl.EditValue)
            End Get
        End Property
        ''' <summary>
        ''' Keeps each menu item and its toolbar button in step by copying the menu item's state.
        ''' Delete has no toolbar counterpart here, and its two conditions are joined with a
        ''' non-short-circuit Or. An ObjectDisposedException is ignored and the remaining states are
        ''' left as they were.
        ''' </summary>
        Private Sub UpdateClipboardButtons()
            Try
                TSM_Cut.Enabled = CanCut_PS OrElse CanCut_Workspace OrElse CanCut_Text
                TSB_Cut.Enabled = TSM_Cut.Enabled
                TSM_Copy.Enabled = CanCopy_PS OrElse CanCopy_Workspace OrElse CanCopy_Text
                TSB_Copy.Enabled = TSM_Copy.Enabled
                TSM_Paste.Enabled = CanPaste_PS OrElse CanPaste_Workspace OrElse CanPaste_Text
                TSB_Paste.Enabled = TSM_Paste.Enabled
                TSM_Delete.Enabled = CanDelete_PS Or CanDelete_Workspace
            Catch ex As ObjectDisposedException
            End Try
        End Sub
        ''' <summary>
        ''' Cuts from the first target whose CanCut property holds, in the same order the enable
        ''' state uses. Errors show a message and go to the clipboard log. The button states are
        ''' refreshed afterwards in every case.
        ''' </summary>
        Private Sub Handle_CutAction()
            Try
                Try
                    If CanCut_PS Then
                        PS_PageSlider.CutSelectedPages()
                    ElseIf CanCut_Workspace Then
                        AWS_Main.CutObjects(AWS_Main.SelectedObjects)
                    ElseIf CanCut_Text Then
                        ' The text cut gets its own undo container, closed in Finally so an
                        ' exception cannot leave it open.
                        Context.Formular.UndoRedoManager.OpenUndoContainer("Ausschneiden")
                        Try
                            SelectedFocusedControls.First.CutContent()
                        Finally
                            Context.Formular.UndoRedoManager.CloseUndoContainer()
                        End Try
                    End If
                Catch ex As Exception
                    MsgBox("Beim Ausschneiden ist ein Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    clipboardLogger.Error("Fehler beim Ausschneiden", ex)
                End Try
            Finally
                UpdateClipboardButtons()
            End Try
        End Sub
        ''' <summary>
        ''' Copies from the first target that allows it, in the same page slider, workspace, text
        ''' order. The text copy is wrapped in an undo container like the other text actions.
        ''' </summary>
        Private Sub Handle_CopyAction()
            Try
                Try
                    If CanCopy_PS Then
                        PS_PageSlider.CopySelectedPages()
                    ElseIf CanCopy_Workspace Then
                        AWS_Main.CopyObjectsIntoClipboard(AWS_Main.SelectedObjects)
                    ElseIf CanCopy_Text Then
                        Context.Formular.UndoRedoManager.OpenUndoContainer("Kopieren")
                        SelectedFocusedControls.First.CopyContent()
                        Context.Formular.UndoRedoManager.CloseUndoContainer()
                    End If
                Catch ex As Exception
                    MsgBox("Beim Kopieren ist ein Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    clipboardLogger.Error("Fehler beim Kopieren", ex)
                End Try
            Finally
                UpdateClipboardButtons()
            End Try
        End Sub
        ''' <summary>
        ''' Pastes into the first target that allows it, using the same priority as cut and copy.
        ''' </summary>
        Private Sub Handle_PasteAction()
            Try
                Try
                    If CanPaste_PS Then
                        PS_PageSlider.PasteClipboardPages()
                    ElseIf CanPaste_Workspace Then
                        AWS_Main.PasteClipboardObjects()
                    ElseIf CanPaste_Text Then
                        Context.Formular.UndoRedoManager.OpenUndoContainer("Einfügen")
                        Try
                            SelectedFocusedControls.First.PasteContent()
                        Finally
                            Context.Formular.UndoRedoManager.CloseUndoContainer()
                        End Try
                    End If
                Catch ex As Exception
                    MsgBox("Beim Einfügen ist ein Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    ' An ExternalException, which the Windows Forms clipboard throws when it
                    ' cannot be accessed, is shown to the user but not logged.
                    If Not TypeOf ex Is System.Runtime.InteropServices.ExternalException Then
                        clipboardLogger.Error("Fehler beim Einfügen", ex)
                    End If
                End Try
            Finally
                UpdateClipboardButtons()
            End Try
        End Sub
        ''' <summary>
        ''' Deletes selected pages from the page slider, or otherwise the selected objects from the
        ''' workspace's current page. Text content is never deleted here. Errors are handled like
        ''' paste errors.
        ''' </summary>
        Private Sub Handle_DeleteAction()
            Try
                Try
                    If CanDelete_PS Then
                        PS_PageSlider.DeleteSelectedPages()
                    ElseIf CanDelete_Workspace Then
                        AWS_Main.SelectedPage.Objects.RemoveRange(AWS_Main.SelectedObjects)
                    End If
                Catch ex As Exception
                    MsgBox("Beim Einfügen ist ein Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                    If Not TypeOf ex Is System.Runtime.InteropServices.ExternalException Then
                        clipboardLogger.Error("Fehler beim Einfügen", ex)
                    End If
                End Try
            Finally
                UpdateClipboardButtons()
            End Try
        End Sub
        ''' <summary>
        ''' Duplicates the selected workspace objects in Edit mode when objects are selected on the
        ''' page. Only items of the load/save item type are passed, and all copies share one undo
        ''' step.
        ''' </summary>
        Private Sub Handle_DuplicateAction()
            If Context.Modus = SelectableControlBase.Modie.Edit And Workspace.SelPageObjects.Any() Then
                Try
                    Context.Formular.UndoRedoManager.OpenUndoContainer("Objekt(e) duplizieren")
                    Workspace.DuplicateObjects(Workspace.SelectedObjects.OfType(Of AppWorkspace.AppWorkspace.ILoadSaveableItem)())
                Finally
                    Context.Formular.UndoRedoManager.CloseUndoContainer()
                End Try
            End If
        End Sub

#Region "Formular: Checks"
        ''' <summary>
        ''' Returns True when output may go ahead. The overflow check runs only after the
        ''' required-field check passes or the user chose to continue.
        ''' </summary>
        Private Shared Function Formular_CheckReadyForPrintOrExport() As Boolean
            Return Not Formular_CheckNeedContent() AndAlso Not Formular_CheckOverflow()
        End Function

        ''' <summary>
        ''' Returns True to stop the output. It turns on missing-content highlighting, and if any
        ''' control shows it, the form leaves Edit mode, highlighting is applied again, focus is
        ''' cleared from all controls, and the view jumps to the first object before asking. Yes
        ''' switches highlighting off and returns False. No returns True and leaves the highlighting
        ''' visible.
        ''' </summary>
        Private Shared Function Formular_CheckNeedContent() As Boolean
            Context.SetShowNeedContent(True)

            If Context.AnyControlShowNeedContent Then
                If Context.Modus(SelectableControlBase.Modie.Edit) Then
                    Context.Modus(SelectableControlBase.Modie.Edit) = False
                    Context.SetShowNeedContent(True)
                End If
                For Each selControl In Context.Formular.SelControls
                    selControl.Focused = False
                Next
                SelectableObject.NavigateToFirstObj(Context.Formular.Pages)
                If MsgBox("Es sind nicht alle Pflichtfelder ausgefüllt. Soll der Vorgang trotzdem fortgesetzt werden?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2, Context.MsgBoxÜberschrift & " - Da fehlt noch was...") = MsgBoxResult.Yes Then
                    Context.SetShowNeedContent(False)
                Else
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns True to stop the output. The overflow display is switched on only for
        ''' overflowing controls while the user is asked, then every checkable control gets the
        ''' answer. For example, with 5 checkable controls and 2 overflowing, the 2 are shown, the
        ''' question names 2 text fields, and choosing to fix the problem leaves all 5 showing
        ''' overflow while continuing clears all 5.
        ''' </summary>
        Private Shared Function Formular_CheckOverflow() As Boolean
            Dim allCanCheckOverflow = Context.Formular.SelControls.OfType(Of ICanCheckOverflow).ToArray
            Dim controlsWithOverflow As ICanCheckOverflow() = (From x As ICanCheckOverflow In allCanCheckOverflow Where x.IsOverflow).ToArray
            Dim printerCheckOverflow As Boolean = False
            If controlsWithOverflow.Any Then
                For Each x In controlsWithOverflow
                    x.DisplayAndCheckOverflow = True
                Next

                printerCheckOverflow = WillCorrectOverflow(controlsWithOverflow.Cast(Of SelectableControlBase).ToArray)
            End If
            For Each x In allCanCheckOverflow
                x.DisplayAndCheckOverflow = printerCheckOverflow
            Next

            Return printerCheckOverflow
        End Function
        ''' <summary>
        ''' Selects the first overflowing control so the user can see it. The wording is singular
        ''' for one control and plural with a count otherwise. The method returns True when the user
        ''' chooses to cancel and fix the text.
        ''' </summary>
        Private Shared Function WillCorrectOverflow(controlsWithOverflow As IReadOnlyCollection(Of SelectableControlBase)) As Boolean
            controlsWithOverflow.First.SelectMe()
            Dim TextFelderMitText As String = If(controlsWithOverflow.Count = 1, "Es gibt ein Textfeld, bei dem", $"Es gibt {controlsWithOverflow.Count} Textfelder, bei welchen")
            If Context.Interactions.AskUser($"{TextFelderMitText} der Text abgeschnitten werden würde.{vbCrLf}Reduzieren Sie die Menge an Text, vergrößern Sie das Textfeld oder verkleinern Sie die Schriftgröße.{vbCrLf}Aus technischen Gründen wird der Text möglicherweise noch vollständig auf der Oberfläche angezeigt.{vbCrLf}{vbCrLf}Möchten Sie den Vorgang abbrechen und das Problem beheben?", NotificationLevel.Warning) Then
                Return True
            End If
            Return False
        End Function
#End Region
#Region "Formular TSM: Checks"
        ''' <summary>
        ''' Selecting all workspace items is allowed only in Edit mode outside DataConnect relation
        ''' configuration.
        ''' </summary>
        Private Shared ReadOnly Property CanSelectAllWorkspaceItems As Boolean
            Get
                Return Context.Modus(SelectableControlBase.Modie.Edit) AndAlso Not Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation)
            End Get
        End Property

        ''' <summary>
        ''' Selecting all content needs exactly one selected, focused control that supports it.
        ''' </summary>
        Private ReadOnly Property CanSelectAllContentInSelControl As Boolean
            Get
                Return SelectedFocusedControls.Length = 1 AndAlso SelectedFocusedControls.First.CanSelectAllContent
            End Get
        End Property
#End Region

    End Class
End Namespace
