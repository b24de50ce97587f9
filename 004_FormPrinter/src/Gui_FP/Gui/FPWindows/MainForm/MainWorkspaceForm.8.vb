' Wires the main window's menus, toolbar, page slider, data-connect strip and zoom controls to
' their actions. It also keeps their enabled, checked and visible states in step with the current
' form project, the edit mode and the selected or focused elements. Context calls back into
' FormularChanged, ModusChanged_Edit, ModusChanged_DataConenctMapping and UpdateScaleFactor, and
' these funnel into SelControlsChanged. SelControlsChanged rebuilds the selection array that the
' property bar, the ruler and the element actions all read. Element edits are wrapped in undo
' containers, and UndoRedoListChanged refreshes the property bar only after a container is closed.
' Event subscriptions to the project, its data connect and the selected elements use Static
' delegates, so each RemoveHandler detaches the exact instance that was added.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports AppWorkspace
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.Gui_FP.Gui.Theme
Imports UndoRedo.Controls

Namespace Gui_FP.Gui.FPWindows.MainForm
    ''' <summary>
    ''' Verbindet Menüs, Symbolleisten und Leisten des Hauptfensters mit ihren Aktionen und hält die
    ''' Oberfläche mit Formular, Modus und Auswahl abgeglichen.
    ''' </summary>
    Partial Public NotInheritable Class MainWorkspaceForm
        Inherits System.Windows.Forms.Form

#Region "Registrierung"

        ''' <summary>
        ''' Darf nur einmal aufgerufen werden (MainWorkspace_Load), da jeder AddHandler sonst doppelt
        ''' ausgeführt würde.
        ''' </summary>
        Private Sub RegisterInterfaceHandlings()
            Register_Menu_and_ToolBar()
            Register_AppWorkspace()
            Register_EditStrip()
            Register_DataConnectStrip()
            Register_DatabaseConnection()
            Register_ZoomControls()
            ' Closing the panel only switches edit mode off in Context. Context then calls
            ' ModusChanged_Edit, which hides P_LeftBar and resets the tool to the cursor.
            AddHandler PB_Close.Click, Sub() Context.Modus(SelectableControlBase.Modie.Edit) = False
        End Sub

        Private Sub Register_Menu_and_ToolBar()
            ' Datei
            AddHandler TSM_NewPage.Click, Sub() Formular_NewPage()
            AddHandler TSM_NewFormular.Click, Sub() Formular_NewProject()
            AddHandler TSM_Open.Click, Sub() Formular_Open()
            AddHandler TSM_Save.Click, Sub() Formular_Save()
            ' Save As reuses Formular_Save with its flag set to True. Print from the menu and from
            ' the toolbar both pass True to Formular_Print.
            AddHandler TSM_SaveAs.Click, Sub() Formular_Save(True)
            AddHandler TSM_ExportToImage.Click, Sub() Formular_Export_Bild()
            AddHandler TSM_ExportToPDF.Click, Sub() Formular_Export_PDF()
            AddHandler TSM_ResetContent.Click, Sub() ResetFormularContent()
            AddHandler TSM_PrintingOptions.Click, Sub() ShowDruckoptionen()
            AddHandler TSM_Print.Click, Sub() Formular_Print(True)
            AddHandler TSM_SerialPrint.Click, Sub() Formular_SerialPrint()
            AddHandler TSM_Exit.Click, Sub() Close()

            ' Bearbeiten
            AddHandler TSM_Undo.Click, Sub() PerformUndoRedo(UndoRedoButtonStyle.Undo, 1)
            AddHandler TSM_Redo.Click, Sub() PerformUndoRedo(UndoRedoButtonStyle.Redo, 1)
            AddHandler TSM_Cut.Click, Sub() Handle_CutAction()
            AddHandler TSM_Copy.Click, Sub() Handle_CopyAction()
            AddHandler TSM_Paste.Click, Sub() Handle_PasteAction()
            AddHandler TSM_Duplicate.Click, Sub() Handle_DuplicateAction()
            AddHandler TSM_Delete.Click, Sub() Handle_DeleteAction()
            AddHandler TSM_EditFormular.Click, Sub() SwitchModusEdit()
            AddHandler TSM_SelectAll.Click, Sub() Handle_SelectAll()

            ' Extras
            AddHandler TSM_Launcher.Click, Sub() ShowLauncher()
            AddHandler TSM_DataConnect.Click, Sub() ShowDataConnectSetup()
            AddHandler TSM_Datenbankanbindung.Click, Sub() ShowDatabaseSetup()
            AddHandler TSM_Zoom.Click, Sub() ShowZoomDialog()
            AddHandler TSM_PrintResultOptimization.Click, Sub() ShowPrintResultOptimization()
            AddHandler TSM_Options.Click, Sub() ShowOptions()

            ' Hilfe
            AddHandler TSM_Help.Click, Sub() Dialogs.Dialogs.OpenUrl(Weblinks.UrlHilfe)
            AddHandler TSM_Support.Click, Sub() Dialogs.Dialogs.OpenUrl(Weblinks.UrlSupport)
            AddHandler TSM_Druckprobleme_beheben.Click, Sub() Dialogs.Dialogs.OpenUrl(Weblinks.UrlDruckproblemeBeheben)
            AddHandler TSM_Updates.Click, Sub() Updates.CheckForNewUpdates(Me, True, False)
            AddHandler TSM_ActivateLicense.Click, Sub() ShowActivateLicense()
            AddHandler TSM_BuyLicense.Click, Sub() Dialogs.Dialogs.OpenUrl(Weblinks.UrlEditionen)
            AddHandler TSM_Info.Click, Sub() ShowInfo()

            ' Symbolleiste
            AddHandler TSB_new.ButtonClick, Sub() Formular_NewProject()
            AddHandler TSB_NewPage.Click, Sub() Formular_NewPage()
            AddHandler TSB_NewFormular.Click, Sub() Formular_NewProject()
            AddHandler TSB_Open.Click, Sub() Formular_Open()
            AddHandler TSB_Save.Click, Sub() Formular_Save()
            AddHandler TSB_ResetContent.Click, Sub() ResetFormularContent()
            AddHandler TSB_Print.Click, Sub() Formular_Print(True)
            AddHandler TSB_Cut.Click, Sub() Handle_CutAction()
            AddHandler TSB_Copy.Click, Sub() Handle_CopyAction()
            AddHandler TSB_Paste.Click, Sub() Handle_PasteAction()
            ' Each button is told which side of the history it serves. SelectionDone then reports
            ' e.SelectionCount, the number of entries the user highlighted in the list, as the
            ' step count.
            TSB_Undo.Style = UndoRedoButtonStyle.Undo
            TSB_Redo.Style = UndoRedoButtonStyle.Redo
            AddHandler TSB_Undo.SelectionDone, Sub(sender, e) PerformUndoRedo(UndoRedoButtonStyle.Undo, e.SelectionCount)
            AddHandler TSB_Redo.SelectionDone, Sub(sender, e) PerformUndoRedo(UndoRedoButtonStyle.Redo, e.SelectionCount)
            AddHandler TSB_EditFormular.Click, Sub() SwitchModusEdit()
            AddHandler TSB_Font.Click, Sub() ShowSelControlsFontDialog()
            AddHandler TSB_ForeColor.Click, Sub() ShowSelControlsForeColorDialog()

            ' Seitenleiste (Kontextmenü der Seitenleiste)
            AddHandler TSM_PS_Ausschneiden.Click, Sub() PS_PageSlider.CutSelectedPages()
            AddHandler TSM_PS_Kopieren.Click, Sub() PS_PageSlider.CopySelectedPages()
            AddHandler TSM_PS_Einfügen.Click, Sub() PS_PageSlider.PasteClipboardPages()
            AddHandler TSM_PS_Formularschablone_ändern.Click, Sub() SelPage_ChangeSchablone()
            AddHandler TSM_PS_neueSeite.Click, Sub() Formular_NewPage()
            AddHandler TSM_PS_löschen.Click, Sub() PS_PageSlider.DeleteSelectedPages()

            ' Hilfe zum Datumsformat
            AddHandler PB_DTP_info.Click, Sub() Dialogs.Dialogs.OpenUrl(Weblinks.UrlDatumselementFormatierungen)
        End Sub

        Private Sub Register_AppWorkspace()
            ' Both a selection change and a page switch rebuild the selection array. In fill-in
            ' mode the focused field is searched only among the selected page's objects.
            AddHandler AWS_Main.SelectedObjectsChanged, Sub() SelControlsChanged()
            AddHandler AWS_Main.GotFocus, Sub() UpdateClipboardButtons()
            AddHandler AWS_Main.LostFocus, Sub() UpdateClipboardButtons()
            AddHandler AWS_Main.SelectedPageChanged, Sub() SelControlsChanged()
            ' Im Ausfüllmodus ist das fokussierte Feld das ausgewählte Element.
            AddHandler SelectableControlBase.FocusChanged, Sub() SelControlsChanged()
            ' FocusChanged and EditValueChanged are accessed through the type
            ' SelectableControlBase, so they are shared events. One subscription here therefore
            ' covers every element on every page without any per-element wiring.
            AddHandler SelectableControlBase.EditValueChanged, Sub() UpdateClipboardButtons()
        End Sub

        Private Sub Register_DataConnectStrip()
            ' Both this Refresh item and the F5 branch in ProcessShortCuts end in
            ' RefreshCurrentRecord.
            AddHandler TSM_DCD_Refresh.Click, Sub() If Context.Formular IsNot Nothing Then Context.Formular.RefreshCurrentRecord()
            AddHandler TSM_DCD_Neu.Click, Sub() DCD_New()
            AddHandler TSM_DCD_Duplicate.Click, Sub() DCD_Duplicate()
            AddHandler TSM_DCD_Rename.Click, Sub() DCD_Rename()
            AddHandler TSM_DCD_Move.Click, Sub() DCD_Move()
            AddHandler TSM_DCD_Delete.Click, Sub() DCD_Delete()

            ' Zuordnungs-Tab (P_DataConnect)
            AddHandler B_DC_FertigStellen.Click, Sub() If _dataConnectSetupFileData IsNot Nothing Then _dataConnectSetupFileData.CompleteSetup()
            ' The mapping-tab controls act on the setup object stored by ShowTab. Until ShowTab
            ' has run, _dataConnectSetupFileData is Nothing and each of these clicks does nothing.
            AddHandler B_DC_Abbrechen.Click, Sub() If _dataConnectSetupFileData IsNot Nothing Then _dataConnectSetupFileData.AbortSetup()
            AddHandler PB_DataConnectSetupMoveBack.Click, Sub() If _dataConnectSetupFileData IsNot Nothing Then _dataConnectSetupFileData.MovePrevious()
            AddHandler LL_DC_EditOrginCell.LinkClicked, Sub() If _dataConnectSetupFileData IsNot Nothing Then _dataConnectSetupFileData.ShowWorkbook()
            AddHandler CB_DC_TitelColumn.SelectedIndexChanged,
                Sub()
                    ' Clearing the items in ShowTab can raise this event with SelectedIndex -1.
                    ' The check keeps that transient value from being written back as the title
                    ' column.
                    If _dataConnectSetupFileData IsNot Nothing AndAlso CB_DC_TitelColumn.SelectedIndex >= 0 Then
                        _dataConnectSetupFileData.DatensatzTitleColumnIndex = CB_DC_TitelColumn.SelectedIndex
                    End If
                End Sub
            AddHandler CB_DC_TitelColumn.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        End Sub

        Private Sub Register_ZoomControls()
            AddHandler ZC_Zoom.ValueChange,
                Sub(sender As Object, e As AdditionalControls.ZoomControl.ValueEventArgs)
                    ' The flag tells UpdateScaleFactor, which runs when Context.ScaleFactor is
                    ' set, not to write the value back into the slider that is reporting it.
                    ' Finally resets the flag even if the zoom change throws.
                    ChangingZoomByZoomSlider = True
                    Try
                        Context.ScaleFactor = e.NewValue
                    Finally
                        ChangingZoomByZoomSlider = False
                    End Try
                End Sub
            ' Zoom per Mausrad im Workspace
            AddHandler AWS_Main.ScaleFactorChanged, Sub() If AWS_Main.LogicScaleFactor <> Context.ScaleFactor Then Context.ScaleFactor = AWS_Main.LogicScaleFactor
            ' Mouse-wheel zoom changes the workspace first. The inequality check in the handler
            ' above ends the round trip, because setting Context.ScaleFactor reaches
            ' UpdateScaleFactor, which assigns LogicScaleFactor again. Auto-adjust lets the
            ' workspace compute the fit-to-window factor, and Context spreads it to all zoom
            ' displays.
            AddHandler B_AutoAdjustZoom.Click, Sub() Context.ScaleFactor = AWS_Main.CalculateOptimalScaleFactor()
            AddHandler l_Zoom.Click, Sub() ShowZoomDialog()
        End Sub

#End Region

#Region "Formular und Modus"

        ''' <summary>
        ''' Wird von Context.Formular zweimal je Wechsel aufgerufen: erst (alt, Nothing), dann (Nothing, neu).
        ''' </summary>
        Public Sub FormularChanged(oldFormular As FormularProject, newFormular As FormularProject)
            ' Static locals are created once per form instance and reused on every call.
            ' RemoveHandler on the old project can therefore detach the very delegates that
            ' AddHandler attached earlier. A fresh lambda would not match, and the old project
            ' would keep calling back.
            Static formatChangedHandler As New EventHandler(Of EventArgs)(Sub() HandleFormularFormatChanged())
            Static dataConnectChangedHandler As New EventHandler(Of DataConnectChangedEventArgs)(Sub(s, e) DataConenctChanged(e.OldValue, e.NewValue))
            Static databaseChangedHandler As New EventHandler(Of DatabaseConnectionChangedEventArgs)(Sub(s, e) DatabaseConnectionChanged(e.OldValue, e.NewValue))
            Static undoRedoListChangedHandler As New EventHandler(Of EventArgs)(Sub() UndoRedoListChanged())

            ' Auto-detection results belong to the pages of the outgoing project, so they are
            ' dropped on every call, including the (old, Nothing) half of a switch.
            autoRecognizedCheckboxes.Clear()
            autoRecognizedLineTBs.Clear()
            autoRecognizedRectTBs.Clear()

            ' First half of a switch, (old, Nothing). A running mapping setup is aborted while the
            ' old project is still attached. DataConenctChanged(old, Nothing) then detaches the
            ' record-list handlers and empties the record combo.
            If oldFormular IsNot Nothing Then
                If _dataConnectSetupFileData IsNot Nothing Then _dataConnectSetupFileData.AbortSetup()
                RemoveHandler oldFormular.DataConnectChanged, dataConnectChangedHandler
                RemoveHandler oldFormular.DatabaseConnectionChanged, databaseChangedHandler
                RemoveHandler oldFormular.UndoRedoManager.UndoRedoListChanged, undoRedoListChangedHandler
                RemoveHandler oldFormular.FormatChanged, formatChangedHandler
                DataConenctChanged(oldFormular.DataConnect, Nothing)
            End If

            ' This runs on both halves. With newFormular Nothing it clears the view model's
            ' project and the undo buttons' manager; on the second half it binds the new
            ' project's. Redo shares whatever manager was just given to Undo.
            _databaseViewModel.SetFormular(newFormular)
            TSB_Undo.UndoRedoManager = If(newFormular Is Nothing, Nothing, newFormular.UndoRedoManager)
            TSB_Redo.UndoRedoManager = TSB_Undo.UndoRedoManager

            ' Second half, (Nothing, new). The code subscribes, hands the pages to the workspace,
            ' and selects page 0 only if no page is selected yet. It then syncs aspect ratio,
            ' record list and database connection as if each had just changed from nothing.
            If newFormular IsNot Nothing Then
                AddHandler newFormular.DataConnectChanged, dataConnectChangedHandler
                AddHandler newFormular.DatabaseConnectionChanged, databaseChangedHandler
                AddHandler newFormular.UndoRedoManager.UndoRedoListChanged, undoRedoListChangedHandler
                AddHandler newFormular.FormatChanged, formatChangedHandler
                Workspace.Pages = newFormular.Pages
                If newFormular.Pages.Count > 0 AndAlso Workspace.SelectedPage Is Nothing Then Workspace.SelectedPage = newFormular.Pages(0)
                HandleFormularFormatChanged()
                DataConenctChanged(Nothing, newFormular.DataConnect)
                _databaseViewModel.SetConnection(newFormular.DatabaseProperties)
            ElseIf oldFormular Is Nothing Then
                ' Kein Formular: der Workspace bekommt eine leere Seitenliste
                Workspace.Pages = New AppWorkspace.AppWorkspace.PageCollection
            End If

            ' The interface refresh runs on both halves, so between them the window briefly
            ' reflects the no-project state. Update then paints invalidated areas at once.
            UpdateUndoRedoButtons()
            UpdateInterfaceVisibility_FormularChanged()
            Update()
        End Sub

        Private Sub HandleFormularFormatChanged()
            If Context.Formular Is Nothing OrElse PS_PageSlider Is Nothing Then Return
            ' The slider's thumbnails take the page's height-to-width ratio. For example, a format
            ' of width 210 and height 297 gives 297 / 210 ≈ 1.414. The / operator divides as
            ' floating point, so whole-number sizes are not truncated.
            PS_PageSlider.PagePictAspectRatio = Context.Formular.Format.Height / Context.Formular.Format.Width
        End Sub

        Private Sub UpdateInterfaceVisibility_FormularChanged()
            ' One flag enables every command that needs a project. CheckCanSaveChanges runs in
            ' between to settle the save state from the undo history.
            Dim hasFormular As Boolean = Context.Formular IsNot Nothing

            TSM_NewPage.Enabled = hasFormular
            TSB_NewPage.Enabled = hasFormular
            CheckCanSaveChanges()
            TSM_Save.Enabled = hasFormular
            TSM_SaveAs.Enabled = hasFormular
            TSM_Exports.Enabled = hasFormular
            TSM_SerialPrint.Enabled = hasFormular
            TSM_PrintingOptions.Enabled = hasFormular
            TSM_Print.Enabled = hasFormular
            TSB_Print.Enabled = hasFormular
            TSM_EditFormular.Enabled = hasFormular
            TSB_EditFormular.Enabled = hasFormular
            TSM_ResetContent.Enabled = hasFormular
            TSB_ResetContent.Enabled = hasFormular
            TSM_DataConnect.Enabled = hasFormular
            TSM_PrintResultOptimization.Enabled = hasFormular
            TSM_Zoom.Enabled = hasFormular
            PS_PageSlider.AllowDrop = hasFormular
            PS_PageSlider.EnableContextMenu = hasFormular

            ' Data-connect visibility, mode-dependent controls, selection and title are re-derived
            ' from Context, because any earlier values referred to the previous project.
            UpdateDataConnectControlsVisible(Context.Formular)
            ModusChanged_Edit(Context.Modus(SelectableControlBase.Modie.Edit))
            SelControlsChanged()
            UpdateTitle()
        End Sub

        Private Sub SwitchModusEdit()
            ' Without a project the toggle is ignored. Otherwise flipping the mode in Context
            ' makes Context call ModusChanged_Edit.
            If Context.Formular Is Nothing Then Return
            Context.Modus(SelectableControlBase.Modie.Edit) = Not Context.Modus(SelectableControlBase.Modie.Edit)
        End Sub

        ''' <summary>
        ''' Vom Context aufgerufen, wenn der Bearbeiten-Modus ein- oder ausgeschaltet wurde.
        ''' </summary>
        Public Sub ModusChanged_Edit(isEdit As Boolean)
            ' Ausserhalb des Bearbeiten-Modus bleibt nur der Zeiger als Werkzeug
            If Not isEdit AndAlso SelectedTool <> Tool.Cursor Then SelectedTool = Tool.Cursor
            ' The left bar holds the new-element and property panels and is shown only in edit
            ' mode. The tooltips switch to the singular outside edit mode because the selection is
            ' then the focused field.
            P_LeftBar.Visible = isEdit
            TSB_EditFormular.Checked = isEdit
            TSM_EditFormular.Checked = isEdit
            TSM_Duplicate.Enabled = isEdit
            TSB_Font.ToolTipText = If(isEdit, "Schrift der ausgewählten Elemente ändern", "Schrift des ausgewählten Elements ändern")
            TSB_ForeColor.ToolTipText = If(isEdit, "Schriftfarbe der ausgewählten Elemente ändern", "Schriftfarbe des ausgewählten Elements ändern")
            ' The selection has to be re-read because its source switches between the workspace
            ' selection (edit mode) and the focused field (fill-in mode).
            SelControlsChanged()
            AWS_Main.Update()
        End Sub

        ''' <summary>
        ''' Vom Context aufgerufen, wenn die DataConnect-Zuordnung (Felder anklicken) beginnt oder endet.
        ''' </summary>
        Public Sub ModusChanged_DataConenctMapping(isMapping As Boolean)
            ' During mapping the left bar shows the data-connect panel; otherwise it shows the
            ' edit panel. The property bar is refreshed for either state.
            PGH_LeftBar.DisplayPanel = If(isMapping, P_DataConnect, P_EditFormular)
            UpdateControlDependingFunctionality()
        End Sub

        Public Sub UpdateDataConnectControlsVisible(formular As FormularProject)
            ' The record strip needs a project with a data connect. It stays hidden while fields
            ' are being mapped, even if a data connect already exists.
            SP_DataConnect.Visible = formular IsNot Nothing AndAlso formular.HasDataConnect AndAlso Not Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation)
            UpdateDatabaseDependingApperance(formular)
        End Sub

        Private Sub UpdateTitle()
            ' The title is built from the current project and the title of the current database
            ' record.
            Text = _titleBuilder.GetTitle(Context.Formular, _databaseViewModel.RecordTitle)
        End Sub

        ''' <summary>
        ''' Zeigt gesperrte Funktionen der aktuellen Lizenz an.
        ''' </summary>
        Private Sub UpdateLicenseApereance()
            ' The database menu is visible when the feature is licensed or when a demo may be
            ' offered. The auto-recognition lock picture appears only while that feature is not
            ' licensed.
            TSM_Datenbankanbindung.Visible = Context.LicenseManager.HasPermission(Features.DatabaseConnection) OrElse Context.LicenseManager.OfferDemo(Features.DatabaseConnection)
            PB_LicenseAutoRecognition.Visible = Not Context.LicenseManager.HasPermission(Features.AutoRegognition)
            UpdateTitle()
        End Sub

        ''' <summary>
        ''' Gleicht die Liste "Neue Elemente" und die einfügbaren Typen der Zwischenablage mit den
        ''' erlaubten SelControl-Typen ab.
        ''' </summary>
        Private Sub UpdateAccepedClipboardTypes()
            ' ToArray takes one snapshot of the allowed types, so the clipboard filter and the
            ' list are built from the same set.
            Dim allowed = Context.SelControlTypeMapping.AllowedSelControlTypes.ToArray()
            AWS_Main.AcceptedClipboardTypes.UpdateByCollection(allowed)

            ' The list is rebuilt in ToolboxEntries order, keeping only allowed types. For
            ' example, if only SelTextBox and SelLabel are allowed, two entries remain and the
            ' list is 2 × ItemHeight tall.
            LB_newElement.Items.Clear()
            For Each entry In ToolboxEntries()
                If allowed.Contains(entry.ElementType) Then LB_newElement.Items.Add(entry)
            Next
            ' Die Liste zeigt alle Einträge ohne Bildlaufleiste
            LB_newElement.Height = LB_newElement.ItemHeight * LB_newElement.Items.Count
        End Sub

        Private Shared Function ToolboxEntries() As SelControlToolboxEntry()
            ' Each call returns a new array of new entries. Entries are compared by element type,
            ' so entries from different calls still match.
            Return {
                New SelControlToolboxEntry("Textfeld", GetType(SelTextBox), My.Resources.NewTextBox, "Ein Feld, in das beim Ausfüllen Text geschrieben wird."),
                New SelControlToolboxEntry("Beschriftung", GetType(SelLabel), My.Resources.NewLabel, "Ein fester Text, der mit dem Formular gedruckt wird."),
                New SelControlToolboxEntry("Kontrollkästchen", GetType(SelCheckBox), My.Resources.NewCheckBox, "Ein Kästchen, das beim Ausfüllen angekreuzt wird."),
                New SelControlToolboxEntry("Datumselement", GetType(SelDateTimePicker), My.Resources.NewDateTimePicker, "Ein Datum in einem wählbaren Format."),
                New SelControlToolboxEntry("Bildelement", GetType(SelPictureBox), My.Resources.NewPictureBox, "Ein Bild, das mit dem Formular gedruckt wird.")
            }
        End Function

#End Region

#Region "Auswahl"

        ''' <summary>
        ''' SelControlsChanged replaces the array as a whole rather than editing it, so a caller
        ''' holding the old array keeps a consistent snapshot.
        ''' </summary>
        Private ReadOnly Property SelectedFocusedControls As SelectableControlBase()
            Get
                Return _SelectedFocusedControls
            End Get
        End Property

        ''' <summary>
        ''' Liest die ausgewählten (Bearbeiten-Modus) bzw. das fokussierte Feld (Ausfüllmodus) neu ein.
        ''' </summary>
        Private Sub SelControlsChanged()
            ' The handlers must be the same delegate instances on every call, so the first loop
            ' can detach exactly what the previous call attached.
            Static boundsChangedHandler As EventHandler = Sub() UpdateRulerInfo()
            Static maxCharLengthChangedHandler As EventHandler(Of EventArgs) = Sub() UpdateControlDependingFunctionality()

            ' Detach from the previous selection first. Otherwise deselected elements would keep
            ' refreshing the ruler and the property bar.
            For Each selControl In SelectedFocusedControls
                RemoveHandler selControl.BoundsChanged, boundsChangedHandler
                If TypeOf selControl Is SelTextBox Then RemoveHandler DirectCast(selControl, SelTextBox).MaxCharLengthChanged, maxCharLengthChangedHandler
            Next

            ' There are three sources. No project or no page gives an empty array, edit mode takes
            ' the workspace selection, and fill-in mode takes the focused elements of the selected
            ' page.
            If Context.Formular Is Nothing OrElse AWS_Main.SelectedPage Is Nothing Then
                _SelectedFocusedControls = New SelectableControlBase() {}
            ElseIf Context.Modus(SelectableControlBase.Modie.Edit) Then
                _SelectedFocusedControls = AWS_Main.SelectedObjects.OfType(Of SelectableControlBase)().ToArray()
            Else
                _SelectedFocusedControls = AWS_Main.SelPageObjects.OfType(Of SelectableControlBase)().Where(Function(c) c.Focused).ToArray()
            End If

            For Each selControl In SelectedFocusedControls
                AddHandler selControl.BoundsChanged, boundsChangedHandler
                If TypeOf selControl Is SelTextBox Then AddHandler DirectCast(selControl, SelTextBox).MaxCharLengthChanged, maxCharLengthChangedHandler
            Next

            ' Both updates read the new array, so they have to run after it is assigned.
            UpdateControlDependingFunctionality()
            UpdateRulerInfo()
        End Sub

        ''' <summary>
        ''' Zeigt Position und Größe des ausgewählten Elements in der unteren Leiste (cm).
        ''' </summary>
        Private Sub UpdateRulerInfo()
            ' Ruler values appear only for exactly one element; none or several hide the ruler
            ' row.
            Dim show = SelectedFocusedControls.Length = 1
            FLP_RulerInfos.Visible = show
            If Not show Then Return
            Dim r = SelectedFocusedControls(0).Rect
            L_RulerX.Text = "X: " & ConvertToCm(r.X) & " cm"
            L_RulerY.Text = "Y: " & ConvertToCm(r.Y) & " cm"
            L_RulerWidth.Text = "Breite: " & ConvertToCm(r.Width) & " cm"
            L_RulerHeight.Text = "Höhe: " & ConvertToCm(r.Height) & " cm"
        End Sub

        ''' <summary>
        ''' Passt die Eigenschaften-Leiste und die Schaltflächen an die aktuelle Auswahl an.
        ''' </summary>
        Public Sub UpdateControlDependingFunctionality()
            ' Reentrancy guard. Setting CheckState, Value or Text below raises change events, and
            ' TB_DTP_Format_TextChanged tests this flag so it does not write the value back into
            ' the elements. A nested call simply returns.
            If FlagUpdateControlDependingFunctionality Then Return
            FlagUpdateControlDependingFunctionality = True
            ' BeginUpdateFLP and EndUpdateFLP bracket every layout change. Finally guarantees the
            ' end call and the flag reset even if something throws.
            BeginUpdateFLP()
            Try
                L_NoAtrAvailable.Visible = False
                Dim selControls = SelectedFocusedControls
                ' The distinct runtime types of the selection drive the layout. For example, two
                ' SelTextBox and one SelLabel give {SelTextBox, SelLabel}, so onlyTextBoxes and
                ' onlyLabels are both False. An empty selection makes all three only-flags False.
                Dim selTypeSet As New HashSet(Of Type)(selControls.Select(Function(c) c.GetType()))
                ' The length check is needed because All returns True on an empty sequence.
                Dim alignable As Boolean = selControls.Length > 0 AndAlso selControls.All(Function(c) TypeOf c Is IAlignable)
                Dim onlyTextBoxes As Boolean = selTypeSet.SetEquals({GetType(SelTextBox)})
                Dim onlyDatePickers As Boolean = selTypeSet.SetEquals({GetType(SelDateTimePicker)})
                Dim onlyLabels As Boolean = selTypeSet.SetEquals({GetType(SelLabel)})

                UpdateClipboardButtons()
                TSM_SelectAll.Enabled = CanSelectAllWorkspaceItems OrElse CanSelectAllContentInSelControl

                ' Font is enabled if at least one selected type is neither a checkbox nor a
                ' picture. Fore color is enabled if at least one type is not a picture. For
                ' example, {SelCheckBox} enables color but not font, and an empty selection
                ' disables both.
                TSB_Font.Enabled = selTypeSet.Except({GetType(SelCheckBox), GetType(SelPictureBox)}).Any()
                TSB_ForeColor.Enabled = selTypeSet.Except({GetType(SelPictureBox)}).Any()
                RMB_Font.Visible = TSB_Font.Enabled
                RMB_ForeColor.Visible = TSB_ForeColor.Enabled

                ' Ausrichtung: gemeinsame Ausrichtung aller Elemente, sonst keine gedrückt
                Dim al As HorizontalAlignment = CType(-1, HorizontalAlignment)
                If alignable Then
                    al = DirectCast(selControls(0), IAlignable).TextAlign
                    ' The alignment starts from the first element; any element that differs resets
                    ' it to -1. For example, Left, Left, Center leaves all three buttons
                    ' unpressed.
                    If selControls.Any(Function(c) DirectCast(c, IAlignable).TextAlign <> al) Then al = CType(-1, HorizontalAlignment)
                End If
                P_TextAlign.Visible = alignable
                RMB_AlignLeft.IsPressed = al = HorizontalAlignment.Left
                RMB_AlignCenter.IsPressed = al = HorizontalAlignment.Center
                RMB_AlignRight.IsPressed = al = HorizontalAlignment.Right

                ' SuspendLayout and ResumeLayout keep the panel from laying itself out again after
                ' each visibility change.
                FLP_ElementProperties.SuspendLayout()
                FLP_ElementProperties.Visible = selControls.Length > 0
                FLP_Ausrichtung.Visible = onlyLabels
                CB_SkipForPrintAndExport.Visible = selControls.Length > 0
                PB_Spacer.Visible = onlyTextBoxes
                CB_NeedContent.Visible = onlyTextBoxes
                FLP_MaxLength.Visible = onlyTextBoxes
                PB_Spacer2.Visible = onlyTextBoxes
                RMB_SuggestedValues.Visible = onlyTextBoxes
                FLP_Format.Visible = onlyDatePickers
                FLP_ElementProperties.ResumeLayout()

                ' Values are pushed after the visibility pass. CommonCheckState turns mixed values
                ' into Indeterminate.
                If selControls.Length > 0 Then
                    CB_SkipForPrintAndExport.CheckState = CommonCheckState(selControls.Select(Function(c) c.SkipForPrintAndExport))
                End If
                If onlyTextBoxes Then
                    Dim textBoxes = selControls.Cast(Of SelTextBox)().ToArray()
                    CB_NeedContent.CheckState = CommonCheckState(textBoxes.Select(Function(tb) tb.NeedContent))
                    ' A text box counts as limited when MaxLength > 0. The spinner shows the first
                    ' box's LastMaxLength, clamped because NumericUpDown throws on values outside
                    ' its range. For example, with a Maximum of 255, a stored 500 is shown as 255.
                    CB_MaxLength.CheckState = CommonCheckState(textBoxes.Select(Function(tb) tb.MaxLength > 0))
                    Dim maxLength = textBoxes(0).LastMaxLength
                    NUP_Zeichenbegrenzung.Value = Math.Max(NUP_Zeichenbegrenzung.Minimum, Math.Min(NUP_Zeichenbegrenzung.Maximum, maxLength))
                End If
                If onlyDatePickers Then
                    ' Assigning TB_DTP_Format.Text raises TextChanged. The flag set above turns
                    ' that handler into a no-op, so the shown format is not written back.
                    Dim dtpFormat As String = DirectCast(selControls(0), SelDateTimePicker).Format
                    ' Das Format wird nur gezeigt, wenn alle gewählten Datumselemente es teilen
                    TB_DTP_Format.Text = If(selControls.Cast(Of SelDateTimePicker)().All(Function(dtp) dtp.Format = dtpFormat), dtpFormat, "")
                End If

                ' The placeholder label is shown only when no other control in the property panel
                ' is visible.
                L_NoAtrAvailable.Visible = Not FLP_ElementProperties.Controls.Cast(Of Control)().Any(Function(c) c IsNot L_NoAtrAvailable AndAlso c.Visible)
            Finally
                EndUpdateFLP()
                FlagUpdateControlDependingFunctionality = False
            End Try
        End Sub

        ''' <summary>
        ''' Returns Checked when every value is True, Unchecked when every value is False, and
        ''' Indeterminate for a mix; for example, True, False gives Indeterminate. An empty sequence
        ''' satisfies the first All and yields Checked. Both callers pass non-empty sequences.
        ''' </summary>
        Private Shared Function CommonCheckState(values As IEnumerable(Of Boolean)) As CheckState
            If values.All(Function(v) v) Then Return CheckState.Checked
            If values.All(Function(v) Not v) Then Return CheckState.Unchecked
            Return CheckState.Indeterminate
        End Function

        Private Sub Handle_SelectAll()
            ' Selecting the content inside the single element takes priority. Otherwise the
            ' objects of the selected page are added to the workspace selection.
            If CanSelectAllContentInSelControl Then
                SelectedFocusedControls.First.SelectAllContent()
            ElseIf CanSelectAllWorkspaceItems AndAlso AWS_Main.SelectedPage IsNot Nothing Then
                AWS_Main.SelectedObjects.AddRange(AWS_Main.SelPageObjects)
            End If
        End Sub

#End Region

#Region "Eigenschaften der Elemente"

        Private Sub ShowSelControlsFontDialog()
            ' Needs a selection and a project. The project's LastSettedFont is both the fallback
            ' offered in the dialog and the value stored afterwards.
            If SelectedFocusedControls.Length = 0 OrElse Context.Formular Is Nothing Then Return
            ' Bei unterschiedlichen Schriften wird die zuletzt gesetzte angeboten
            Dim f As Font = SelectedFocusedControls.First.Font
            ' The first element's font is offered only if no other element has a different,
            ' non-null font. For example, font A on every element offers A, while A plus B offers
            ' the project's last font.
            If f Is Nothing OrElse SelectedFocusedControls.Any(Function(c) c.Font IsNot Nothing AndAlso Not c.Font.Equals(f)) Then f = Context.Formular.LastSettedFont
            Dim newFont As Font = Dialogs.Dialogs.ShowDialog_Font(f)
            If newFont IsNot Nothing Then
                ' Passing Nothing as oldFont means every eligible element receives the new font.
                ChangeFont(SelectedFocusedControls, newFont, Nothing)
                Context.Formular.LastSettedFont = newFont
            End If
        End Sub

        ''' <summary>
        ''' Setzt die Schrift der Elemente in einem Undo-Schritt. Ist oldFont angegeben, werden nur
        ''' Elemente mit dieser Schrift geändert.
        ''' </summary>
        Private Shared Sub ChangeFont(controls As IEnumerable(Of SelectableControlBase), newFont As Font, oldFont As Font)
            ' The open and close pair sits in Try/Finally, so one undo step covers all elements
            ' and is closed even if a setter throws. This method reads Context.Formular directly,
            ' so callers must make sure a project exists.
            Context.Formular.UndoRedoManager.OpenUndoContainer("Schrift ändern")
            Try
                ' Checkboxes and pictures are skipped. ToArray fixes the filtered set before any
                ' font is assigned.
                For Each ctrl In controls.Where(Function(c) Not TypeOf c Is SelCheckBox AndAlso Not TypeOf c Is SelPictureBox).ToArray()
                    If oldFont Is Nothing OrElse oldFont.Equals(ctrl.Font) Then ctrl.Font = newFont
                Next
            Finally
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End Try
        End Sub

        Private Sub ShowSelControlsForeColorDialog()
            If SelectedFocusedControls.Length = 0 OrElse Context.Formular Is Nothing Then Return
            ' The dialog starts at the first element's color. A cancelled dialog returns no value,
            ' and nothing changes. After a change, the color is remembered in LastSettedColor.
            Dim newColor = Dialogs.Dialogs.ShowDialog_Color(SelectedFocusedControls.First.ForeColor)
            If Not newColor.HasValue Then Return
            Context.Formular.UndoRedoManager.OpenUndoContainer("Schriftfarbe ändern")
            Try
                ' Pictures are skipped; checkboxes do receive the color.
                For Each ctrl In SelectedFocusedControls.Where(Function(c) Not TypeOf c Is SelPictureBox)
                    ctrl.ForeColor = newColor.Value
                Next
            Finally
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End Try
            Context.Formular.LastSettedColor = newColor.Value
        End Sub

        Private Sub LeftAlignSelControls()
            ChangeTextAlign(HorizontalAlignment.Left)
        End Sub

        Private Sub CenterAlignSelControls()
            ChangeTextAlign(HorizontalAlignment.Center)
        End Sub

        Private Sub RightAlignSelControls()
            ChangeTextAlign(HorizontalAlignment.Right)
        End Sub

        Private Sub RotateSelControlsLeft()
            RotateSelControls(-90)
        End Sub

        Private Sub RotateSelControlsRight()
            RotateSelControls(90)
        End Sub

        ''' <summary>
        ''' Dreht die gewählten Beschriftungen (die einzigen drehbaren Elemente) in einem Undo-Schritt.
        ''' </summary>
        Private Sub RotateSelControls(angleDelta As Single)
            ' Only labels rotate, and other selected types are ignored. Without a label, no undo
            ' step is opened.
            Dim labels = SelectedFocusedControls.OfType(Of SelLabel)().ToArray()
            If labels.Length = 0 Then Return
            Context.Formular.UndoRedoManager.OpenUndoContainer("Drehen")
            Try
                For Each lbl In labels
                    ' Adding 360 before Mod keeps the angle in 0 to 359 for the ±90 steps used
                    ' here. For example, 0 − 90 gives 270, and 270 + 90 gives 720 Mod 360 = 0.
                    lbl.Angle = (lbl.Angle + angleDelta + 360) Mod 360
                Next
            Finally
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End Try
        End Sub

        Private Sub ShowSuggestedValuesDialog()
            Dim textBoxes = SelectedFocusedControls.OfType(Of SelTextBox)().ToArray()
            If textBoxes.Length = 0 Then Return
            ' The dialog starts from the first text box's list, or an empty list when it has none.
            ' Multiline values are allowed only if every selected box is multiline. On OK, the
            ' dialog's list is assigned to each selected box in one undo step.
            Using dialog As New SuggestedValues With {.SuggestedValueList = If(textBoxes(0).SuggestedValues, New List(Of (String, String))), .ValuesCanBeMultiline = textBoxes.All(Function(tb) tb.Multiline)}
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    Context.Formular.UndoRedoManager.OpenUndoContainer("Gespeicherte Texte")
                    Try
                        For Each tb In textBoxes
                            tb.SuggestedValues = dialog.SuggestedValueList
                        Next
                    Finally
                        Context.Formular.UndoRedoManager.CloseUndoContainer()
                    End Try
                End If
            End Using
        End Sub

        ''' <summary>
        ''' These tool selectors set the same SelectedTool property as Ctrl+1, Ctrl+2 and Ctrl+3 in
        ''' ProcessShortCuts.
        ''' </summary>
        Private Sub SelectCursor()
            SelectedTool = Tool.Cursor
        End Sub

        Private Sub SelectSplit()
            SelectedTool = Tool.Split
        End Sub

        Private Sub SelectMerge()
            SelectedTool = Tool.Merge
        End Sub

        ''' <summary>
        ''' Schreibt die Zeichenbegrenzung der Leiste in alle gewählten Textfelder (ein Undo-Schritt).
        ''' </summary>
        Private Sub UpdateTextBoxMaxLenth()
            Dim textBoxes = SelectedFocusedControls.OfType(Of SelTextBox)().ToArray()
            If textBoxes.Length = 0 Then Return
            Dim limited As Boolean = CB_MaxLength.Checked
            Dim maxLength As Integer = CInt(NUP_Zeichenbegrenzung.Value)
            Context.Formular.UndoRedoManager.OpenUndoContainer("Zeichenbegrenzung")
            Try
                For Each tb In textBoxes
                    ' An unlimited box is stored as MaxLength 0. When limited, a spinner value of
                    ' 0 keeps each box's own LastMaxLength. For example, checked with 40 sets
                    ' every box to 40, and unchecked sets every box to 0.
                    tb.MaxLength = If(limited, If(maxLength > 0, maxLength, tb.LastMaxLength), 0)
                Next
            Finally
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End Try
            ' The bar is refreshed explicitly so its check states and spinner show the values just
            ' written.
            UpdateControlDependingFunctionality()
        End Sub

        ''' <summary>
        ''' Schreibt das eingegebene Format in alle gewählten Datumselemente (ein Undo-Schritt).
        ''' </summary>
        Private Sub TB_DTP_Format_TextChanged(sender As Object, e As EventArgs) Handles TB_DTP_Format.TextChanged
            ' The flag check stops the Text assignment made in UpdateControlDependingFunctionality
            ' from being applied back to the elements as a user edit.
            If FlagUpdateControlDependingFunctionality OrElse Context.Formular Is Nothing Then Return
            Dim pickers = SelectedFocusedControls.OfType(Of SelDateTimePicker)().ToArray()
            If pickers.Length = 0 Then Return
            ' Der Text wird vorher gelesen: jede Änderung aktualisiert die Leiste (UndoRedoListChanged).
            Dim newFormat As String = TB_DTP_Format.Text
            Context.Formular.UndoRedoManager.OpenUndoContainer("Datumsformat")
            Try
                For Each dtp In pickers
                    dtp.Format = newFormat
                Next
            Finally
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End Try
        End Sub

#End Region

#Region "Export"

        ''' <summary>
        ''' Zusatz-Steuerelement des PDF-Speicherdialogs: PDF nach dem Export öffnen.
        ''' </summary>
        Private Function Formular_Export_PDF_CreateCustomControls() As Control
            ' The checkbox starts from the stored setting.
            ' Formular_Export_PDF_GetResultFromCustomControls reads it back by casting to
            ' CheckBox, so the two methods must stay paired.
            Return New CheckBox With {
                .Text = "PDF nach dem Export öffnen",
                .AutoSize = True,
                .Checked = Context.Config(Settings.FlagProperties.ShowPdfAfterExport)
            }
        End Function

        Private Sub Formular_Export_PDF_GetResultFromCustomControls(customControl As Control)
            ' Stores the checkbox state back into the same setting, so the choice is preselected
            ' the next time.
            Context.Config(Settings.FlagProperties.ShowPdfAfterExport) = DirectCast(customControl, CheckBox).Checked
        End Sub

#End Region

#Region "Neue Elemente"

        ''' <summary>
        ''' Legt ein Bildelement mit der Bilddatei an der Bildschirmposition an. Läuft in einem
        ''' eigenen Thread (Datei lesen) und fügt das Element im UI-Thread ein.
        ''' </summary>
        Private Sub NewImageElement(path As String, screenPos As Point, workspace As AppWorkspace.AppWorkspace)
            Dim img As Image
            Try
                ' The file is decoded from a stream and copied into a new Bitmap inside the Using
                ' block. The image therefore stays usable after the stream and the file are
                ' closed.
                Using fs As New FileStream(path, FileMode.Open, FileAccess.Read), loaded = Image.FromStream(fs)
                    img = New Bitmap(loaded)
                End Using
            Catch ex As Exception
                ' Read and decode errors are reported on the workspace's UI thread, and no element
                ' is created.
                workspace.Invoke(Sub() MsgBox("Das Bild konnte nicht geladen werden:" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift))
                Return
            End Try
            workspace.Invoke(
                Sub()
                    ' These checks run on the UI thread just before insertion, because the page
                    ' selection can change while the file is still loading.
                    If workspace.SelectedPage Is Nothing OrElse Not Context.LicenseManager.HasPermissionAfterPromotion(Features.SelPictureBox) Then Return
                    Dim pictureBox As New SelPictureBox With {.Image = img}
                    Dim cnvsPnt = workspace.PointToCanvasClient(screenPos)
                    ' RotatePoint receives the drop point in canvas coordinates plus half the
                    ' element size. For example, a drop at (100, 50) with a 40 × 20 rect gives
                    ' (120, 60).
                    pictureBox.RotatePoint = New PointF(cnvsPnt.X + pictureBox.Rect.Width / 2, cnvsPnt.Y + pictureBox.Rect.Height / 2)
                    workspace.SelectedPage.Objects.Add(pictureBox)
                    ' The new picture becomes the only selected object, and the workspace takes
                    ' the keyboard focus.
                    workspace.SelectedObjects.Clear()
                    workspace.SelectedObjects.Add(pictureBox)
                    workspace.Focus()
                End Sub)
        End Sub

#End Region

#Region "Seitenleiste und Workspace-Hintergrund"

        Private Sub PS_PageSlider_CreateContextMenu(sender As Object, e As AppWorkspace.AppWorkspace.ContextMenuEventArgs) Handles PS_PageSlider.CreateContextMenu
            If Context.Formular Is Nothing Then Return
            ' Items are confirmed into named groups of the slider's menu. Changing the template is
            ' enabled only when exactly one page is selected. Delete is enabled only when the
            ' slider reports that pages can be deleted.
            e.MenuData.ConfirmItems("FormularManipulationGroup", {
                New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("Formularschablone", New ToolStripMenuItem(TSM_PS_Formularschablone_ändern.Text, TSM_PS_Formularschablone_ändern.Image) With {.Enabled = PS_PageSlider.SelectedItems.Count = 1}, Sub(itm) AddHandler itm.Click, Sub() SelPage_ChangeSchablone())})
            e.MenuData.ConfirmItems("BasicOperationGroup", {
                New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("AddPage", New ToolStripMenuItem(TSM_PS_neueSeite.Text, TSM_PS_neueSeite.Image), Sub(itm) AddHandler itm.Click, Sub() Formular_NewPage()),
                New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("DeletePage", New ToolStripMenuItem(TSM_PS_löschen.Text, TSM_PS_löschen.Image) With {.Enabled = PS_PageSlider.CanDeletePages}, Sub(itm) AddHandler itm.Click, Sub() PS_PageSlider.DeleteSelectedPages())})
        End Sub

        ''' <summary>
        ''' Kontextmenü des Workspace: Formular bearbeiten (an/aus).
        ''' </summary>
        Private Sub AWS_Main_CreateContextMenu(sender As Object, e As AppWorkspace.AppWorkspace.ContextMenuEventArgs) Handles AWS_Main.CreateContextMenu
            If e.Button <> MouseButtons.Right OrElse Context.Formular Is Nothing Then Return
            ' Only right-clicks with an open project get the edit toggle. The item is checked to
            ' mirror the current mode and reuses the caption and shortcut display of
            ' TSM_Formular_Bearbeiten_Context.
            Dim item As New ToolStripMenuItem(TSM_Formular_Bearbeiten_Context.Text, Nothing, Nothing, TSM_Formular_Bearbeiten_Context.ShortcutKeys) With {.Checked = Context.Modus(SelectableControlBase.Modie.Edit)}
            e.MenuData.ConfirmItems("ApplicationGroup", {New AppWorkspace.AppWorkspace.MenuData.MenuDataItem("EditFormular", item, Sub(itm) AddHandler itm.Click, Sub() SwitchModusEdit())})
        End Sub

        Private Sub PS_PageSlider_DrawCanvasBackground(sender As Object, e As PaintEventArgs) Handles PS_PageSlider.DrawCanvasBackground
            Using b = Style.CurrentStyle.WorkspaceRenderBrush(PS_PageSlider.ClientRectangle)
                e.Graphics.FillRectangle(b, PS_PageSlider.ClientRectangle)
            End Using
        End Sub

        Private Sub AWS_Main_DrawCanvasBackground(sender As Object, e As PaintEventArgs) Handles AWS_Main.DrawCanvasBackground
            Using b = Style.CurrentStyle.WorkspaceRenderBrush(AWS_Main.ClientRectangle)
                ' Only the horizontal span of the visible clip is filled, over the full client
                ' height. The brush itself is created for the whole client rectangle.
                e.Graphics.FillRectangle(b, New RectangleF(e.Graphics.VisibleClipBounds.Left, 0, e.Graphics.VisibleClipBounds.Width, AWS_Main.ClientSize.Height))
            End Using
            If AWS_Main.SelectedPage IsNot Nothing Then
                ' Der Schattenrahmen liegt in Seitenkoordinaten um die skalierte Leinwand
                Dim m As New Matrix
                Dim v = AWS_Main.CanvasTranslationVector(AWS_Main.SelectedPage)
                m.Translate(v.X, v.Y)
                e.Graphics.Transform = m
                Context.ShadowFrameRenderer.RenderShadowFrame(e.Graphics, AWS_Main.CanvasRectScaled(AWS_Main.SelectedPage))
                e.Graphics.ResetTransform()
            End If
        End Sub

#End Region

#Region "DataConnect-Datensätze"

        ''' <summary>
        ''' Entry point of the mapping tab. It stores the setup object that the B_DC_ and CB_DC_
        ''' handlers use and fills the title-column list. It then switches Context into edit and
        ''' mapping mode, which leads Context to call back ModusChanged_Edit and
        ''' ModusChanged_DataConenctMapping.
        ''' </summary>
        Public Sub ShowTab(data As ISetupFileForMappingTab) Implements IDataConnectMappingTab.ShowTab
            _dataConnectSetupFileData = data
            dataConenctMappingTabActive = True
            CB_DC_TitelColumn.Items.Clear()
            CB_DC_TitelColumn.Items.AddRange(data.GetAvailableColumns().Cast(Of Object)().ToArray())
            ' A stored index outside the new column list leaves the combo unselected; for example,
            ' index 5 with 3 columns.
            If data.DatensatzTitleColumnIndex < CB_DC_TitelColumn.Items.Count Then CB_DC_TitelColumn.SelectedIndex = data.DatensatzTitleColumnIndex
            ' Die Spaltenliste über den Elementen: Eintrag 0 = keine Spalte, Eintrag n = Spalte n - 1.
            With SelControls.[Global].ControlDataConnectComboBox.Items
                ' The column list is filled again from GetAvailableColumns, behind a leading
                ' no-column entry.
                .Clear()
                .Add("(keine Spalte)")
                .AddRange(data.GetAvailableColumns().Cast(Of Object)().ToArray())
            End With
            Context.Modus(SelectableControlBase.Modie.Edit) = True
            Context.Modus(SelectableControlBase.Modie.ConfigDataConnectRelation) = True
            PGH_LeftBar.DisplayPanel = P_DataConnect
            UpdateControlDependingFunctionality()
        End Sub

        ''' <summary>
        ''' Meldet die Ereignisse des alten DataConnect ab, die des neuen an und füllt die Datensatzliste.
        ''' </summary>
        Private Sub DataConenctChanged(oldDCM As DataConnectManager, newDCM As DataConnectManager)
            ' Inserting or removing a record refills the whole list; a selection change only moves
            ' the highlighted index.
            Static listChangedHandler As New EventHandler(Of DataConnectManager.DatensatzCollection.AddRemoveEventArgs)(Sub() FillECB_Datensatz())
            Static selChangedHandler As New EventHandler(Of EventArgs)(Sub() UpdateECB_DatensatzSelection())

            If oldDCM IsNot Nothing Then
                RemoveHandler oldDCM.Datensätze.InsertElement, listChangedHandler
                RemoveHandler oldDCM.Datensätze.RemoveElement, listChangedHandler
                RemoveHandler oldDCM.Datensätze.SelectedDatensatzChanged, selChangedHandler
            End If
            If newDCM IsNot Nothing Then
                AddHandler newDCM.Datensätze.InsertElement, listChangedHandler
                AddHandler newDCM.Datensätze.RemoveElement, listChangedHandler
                AddHandler newDCM.Datensätze.SelectedDatensatzChanged, selChangedHandler
            End If
            ' The combo is refilled and the strip and title refreshed even when both arguments are
            ' Nothing.
            FillECB_Datensatz()
            UpdateDataConnectControlsVisible(Context.Formular)
            UpdateTitle()
        End Sub

        Private Sub FillECB_Datensatz()
            ECB_Datensatz.BeginUpdate()
            Try
                ECB_Datensatz.Items.Clear()
                If Context.Formular IsNot Nothing AndAlso Context.Formular.HasDataConnect Then
                    ' Items are the record titles in collection order, so a combo index equals a
                    ' record index.
                    ECB_Datensatz.Items.AddRange(Context.Formular.DataConnect.Datensätze.Select(Function(ds) CObj(ds.Title)).ToArray())
                End If
            Finally
                ECB_Datensatz.EndUpdate()
            End Try
            UpdateECB_DatensatzSelection()
        End Sub

        ''' <summary>
        ''' True while the combo selection is set from the model, so
        ''' ECB_Datensatz_SelectedIndexChanged does not send the value back.
        ''' </summary>
        Private updatingECB_Datensatz As Boolean

        Private Sub UpdateECB_DatensatzSelection()
            If Context.Formular Is Nothing OrElse Not Context.Formular.HasDataConnect Then Return
            updatingECB_Datensatz = True
            Try
                Dim index = Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex
                ' An index beyond the items, for example 4 with only 3 titles, shows no selection
                ' instead of throwing.
                ECB_Datensatz.SelectedIndex = If(index < ECB_Datensatz.Items.Count, index, -1)
            Finally
                updatingECB_Datensatz = False
            End Try
        End Sub

        Private Sub ECB_Datensatz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ECB_Datensatz.SelectedIndexChanged
            If updatingECB_Datensatz Then Return
            Try
                If Context.Formular IsNot Nothing AndAlso Context.Formular.HasDataConnect Then
                    ' Forwards the user's choice to the model. If the model rejects the index, the
                    ' error is logged and the combo is reset to the model's current selection.
                    Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex = ECB_Datensatz.SelectedIndex
                End If
            Catch ex As ArgumentOutOfRangeException
                guiLogger.Error($"Datensatz {ECB_Datensatz.SelectedIndex} konnte nicht gewählt werden (Anzahl Einträge: {ECB_Datensatz.Items.Count})", ex)
                UpdateECB_DatensatzSelection()
            End Try
        End Sub

        ''' <summary>
        ''' The button's location is relative to SP_DataConnect. Adding that panel's location gives
        ''' form client coordinates, and adding the button height puts the menu just below the
        ''' button before conversion to screen coordinates.
        ''' </summary>
        Private Sub B_DatensatzManipulation_MouseDown(sender As Object, e As MouseEventArgs) Handles B_DatensatzManipulation.MouseDown
            ' Das Menü öffnet sich unter der Schaltfläche (Lage relativ zu SP_DataConnect)
            CMS_DC_Options.Show(PointToScreen(B_DatensatzManipulation.Location + New Size(SP_DataConnect.Location) + New Size(0, B_DatensatzManipulation.Height)))
        End Sub

        Private Shared Function EnsureDataConnectIsWriteable() As Boolean
            ' Returns False without a project or data connect, and for a read-only table. Only the
            ' read-only case shows a message.
            If Context.Formular Is Nothing OrElse Not Context.Formular.HasDataConnect Then Return False
            If Context.Formular.DataConnect.IsReadOnly Then
                MsgBox("Die Tabelle ist schreibgeschützt geöffnet, daher können die Datensätze nicht verändert werden." & vbNewLine & vbNewLine & DCReadOnlyInfo, MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Neuer Datensatz; vorgeschlagen wird der erste freie Titel "DatensatzN".
        ''' </summary>
        Private Shared Sub DCD_New()
            If Not EnsureDataConnectIsWriteable() Then Exit Sub
            Dim datensätze = Context.Formular.DataConnect.Datensätze
            ' Proposes the lowest free number; for example, with Datensatz1 and Datensatz2 taken,
            ' Datensatz3 is offered. A cancelled InputBox returns an empty string, and nothing is
            ' added.
            Dim nummer As Integer = 1
            While datensätze.Any(Function(ds) ds.Title = "Datensatz" & nummer)
                nummer += 1
            End While
            Dim name As String = InputBox("Name des Datensatzes:", Context.MsgBoxÜberschrift, "Datensatz" & nummer)
            ' The new record is appended and then selected by its index at the end of the list.
            If name <> "" Then
                datensätze.Add(New DataConnectManager.Datensatz(Context.Formular.DataConnect, name, True, Nothing))
                datensätze.SelectedDatensatzIndex = datensätze.Count - 1
            End If
        End Sub

        ''' <summary>
        ''' Kopiert den gewählten Datensatz unter "X - Kopie", "X - Kopie(2)", ...
        ''' </summary>
        Private Shared Sub DCD_Duplicate()
            If Not EnsureDataConnectIsWriteable() Then Exit Sub
            Dim datensätze = Context.Formular.DataConnect.Datensätze
            If datensätze.SelectedDatensatz Is Nothing Then
                MsgBox("Bitte selektieren Sie in der DropDownliste den Datensatz, den Sie duplizieren möchten", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                Exit Sub
            End If
            ' The copy is named from the selected record's title. For example, A becomes "A -
            ' Kopie"; if that is taken, then "A - Kopie(2)", "A - Kopie(3)", and so on, with no
            ' space before the bracket.
            Dim titel As String = datensätze.SelectedDatensatz.Title & " - Kopie"
            If datensätze.Any(Function(ds) ds.Title = titel) Then
                Dim i As Integer = 2
                While datensätze.Any(Function(ds) ds.Title = titel & "(" & i & ")")
                    i += 1
                End While
                titel = titel & "(" & i & ")"
            End If
            Context.Formular.UndoRedoManager.OpenUndoContainer("Datensatz duplizieren")
            Try
                ' The copy takes the selected record's RecordItems and is added in one undo step.
                datensätze.Add(New DataConnectManager.Datensatz(Context.Formular.DataConnect, titel, True, datensätze.SelectedDatensatz.RecordItems))
            Finally
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End Try
        End Sub

        Private Sub DCD_Rename()
            ' Needs a writable data connect and a selected record. The rename is one undo step,
            ' and the combo is refilled because its items are the titles.
            If Not EnsureDataConnectIsWriteable() OrElse Context.Formular.DataConnect.Datensätze.SelectedDatensatz Is Nothing Then Exit Sub
            Dim name As String = InputBox("Name des Datensatzes:", Context.MsgBoxÜberschrift, Context.Formular.DataConnect.Datensätze.SelectedDatensatz.Title)
            If name <> "" Then
                Context.Formular.UndoRedoManager.OpenUndoContainer("Datensatz umbenennen")
                Try
                    Context.Formular.DataConnect.Datensätze.SelectedDatensatz.Title = name
                Finally
                    Context.Formular.UndoRedoManager.CloseUndoContainer()
                End Try
                FillECB_Datensatz()
            End If
        End Sub

        Private Sub DCD_Move()
            If Not EnsureDataConnectIsWriteable() Then Exit Sub
            ' The combo is refilled after the order dialog closes, whatever the dialog result.
            Using dialog As New DataConnectRecordOrder
                dialog.ShowDialog(Me)
            End Using
            FillECB_Datensatz()
        End Sub

        Private Shared Sub DCD_Delete()
            If Not EnsureDataConnectIsWriteable() Then Exit Sub
            Dim datensätze = Context.Formular.DataConnect.Datensätze
            ' An index of -1 means no record is selected. The combo follows the removal through
            ' the RemoveElement handler.
            If datensätze.SelectedDatensatzIndex < 0 Then Exit Sub
            datensätze.RemoveAt(datensätze.SelectedDatensatzIndex)
        End Sub

#End Region

#Region "Datenbank"

        Private Sub SearchIntoDatabase()
            _databaseViewModel.Search()
        End Sub

        Private Sub NewDatabaseRecord()
            _databaseViewModel.Add()
        End Sub

        Private Sub SaveDatabseRecord()
            _databaseViewModel.Save()
        End Sub

        Private Sub DeleteCurrentRecord()
            _databaseViewModel.Delete()
        End Sub

        ''' <summary>
        ''' Shows another database record: the title gains the record's title, and the workspace
        ''' redraws its fields.
        ''' </summary>
        Private Sub DisplayNewDatabaseRecord()
            UpdateTitle()
            AWS_Main.Redraw()
        End Sub

#End Region

#Region "Rückgängig / Wiederherstellen"

        Private Sub PerformUndoRedo(style As UndoRedoButtonStyle, steps As Integer)
            If Context.Formular Is Nothing Then Return
            Dim manager = Context.Formular.UndoRedoManager
            Try
                If style = UndoRedoButtonStyle.Undo Then
                    ' Steps are clamped to the history length; for example, asking for 5 with 3
                    ' undo titles undoes 3. Errors are logged and shown as a warning instead of
                    ' escaping the click handler.
                    manager.Undo(Math.Min(steps, manager.UndoTitles.Count()))
                Else
                    manager.Redo(Math.Min(steps, manager.RedoTitles.Count()))
                End If
            Catch ex As Exception
                guiLogger.Error("Fehler bei Rückgängig/Wiederherstellen", ex)
                Context.Interactions.InformUser("Der Vorgang konnte nicht rückgängig gemacht bzw. wiederhergestellt werden.", NotificationLevel.Warning)
            End Try
        End Sub

        Private Sub UndoRedoListChanged()
            ' The buttons and the save state update on every change, even while an undo container
            ' is still open.
            UpdateUndoRedoButtons()
            CheckCanSaveChanges()
            ' Während eines offenen Undo-Containers schreibt die Leiste noch in die Elemente.
            If Context.Formular IsNot Nothing AndAlso Context.Formular.UndoRedoManager.UndoContainerIsOpen Then Return
            UpdateControlDependingFunctionality()
            UpdateRulerInfo()
        End Sub

        Private Sub UpdateUndoRedoButtons()
            ' Without a project, both sides are disabled.
            Dim manager = If(Context.Formular Is Nothing, Nothing, Context.Formular.UndoRedoManager)
            Dim canUndo = manager IsNot Nothing AndAlso manager.UndoTitles.Any()
            Dim canRedo = manager IsNot Nothing AndAlso manager.RedoTitles.Any()
            TSM_Undo.Enabled = canUndo
            TSB_Undo.Enabled = canUndo
            TSM_Redo.Enabled = canRedo
            TSB_Redo.Enabled = canRedo
        End Sub

#End Region

#Region "Zoom"

        ''' <summary>
        ''' Vom Context (ScaleFactor) aufgerufen; hält Workspace, Zoomregler und Anzeige gleich.
        ''' </summary>
        Public Sub UpdateScaleFactor(scaleFactor As Single)
            ' The workspace always takes the new factor; the slider does so only when the change
            ' did not come from it.
            AWS_Main.LogicScaleFactor = scaleFactor
            If Not ChangingZoomByZoomSlider Then ZC_Zoom.Value = scaleFactor
            ' The label shows a rounded percentage; for example, 1.25 is shown as 125 %. Update
            ' repaints it at once.
            l_Zoom.Text = Math.Round(scaleFactor * 100, 0) & " %"
            l_Zoom.Update()
        End Sub

        Private Sub ShowZoomDialog()
            Using dialog As New Zoom()
                ' The dialog receives the fit-to-window factor and the current factor. Only OK
                ' applies the new value through Context.
                dialog.WindowZoomFactor = AWS_Main.CalculateOptimalScaleFactor()
                dialog.ZoomFactor = Context.ScaleFactor
                If dialog.ShowDialog(Me) = DialogResult.OK Then Context.ScaleFactor = dialog.ZoomFactor
            End Using
        End Sub

#End Region

#Region "Fenster und Dialoge"

        Private Sub ShowLauncher()
            ' The launcher is shown modeless with this form as owner. A launcher that is already
            ' visible is left as it is.
            If Not Launcher.Visible Then Launcher.Show(Me)
        End Sub

        Private Sub ShowDataConnectSetup()
            ' The data-connect setup requires the permission result after promotion. The database
            ' setup below checks the plain permission.
            If Context.Formular Is Nothing OrElse Not Context.LicenseManager.HasPermissionAfterPromotion(Features.DataConnect) Then Return
            Dialogs.Dialogs.ShowDialog_DataConnect(Of SetupWindowFile_DataConnect)()
        End Sub

        Private Sub ShowDatabaseSetup()
            If Context.Formular Is Nothing OrElse Not Context.LicenseManager.HasPermission(Features.DatabaseConnection) Then Return
            Dialogs.Dialogs.ShowDialog_DataConnect(Of SetupWindowFile_Database)()
        End Sub

        Private Sub ShowPrintResultOptimization()
            If Context.Formular Is Nothing Then Return
            Dialogs.Dialogs.ShowDialog_PrintResultOptimization(Context.Formular, Me)
        End Sub

        Private Sub ShowOptions()
            Using dialog As New Optionen
                dialog.ShowDialog(Me)
            End Using
        End Sub

        Private Sub ShowActivateLicense()
            Using dialog As New ActivateLicense(Context.LicenseManager.License, LicenseActivationService)
                dialog.ShowDialog(Me)
            End Using
        End Sub

        Private Sub ShowInfo()
            Using dialog As New Info
                dialog.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>
        ''' Tastenkürzel des Hauptfensters, die kein Menüeintrag des Hauptmenüs abdeckt.
        ''' </summary>
        Private Sub ProcessShortCuts(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            If e.Control AndAlso Not e.Alt Then
                Select Case e.KeyCode
                    Case Keys.D1, Keys.D2, Keys.D3
                        ' Werkzeuge nur, solange die Auto-Erkennung gezeigt wird
                        If Context.Modus(SelectableControlBase.Modie.Edit) AndAlso GP_NE_SelectedTab = NEAT_Tab.AutoDetection Then
                            ' Ctrl without Alt and the keys 1 to 3 pick cursor, split or merge.
                            ' This applies only in edit mode while the auto-detection tab is
                            ' shown; otherwise the key stays unhandled.
                            SelectedTool = If(e.KeyCode = Keys.D1, Tool.Cursor, If(e.KeyCode = Keys.D2, Tool.Split, Tool.Merge))
                            e.Handled = True
                        End If
                End Select
            ElseIf e.KeyData = Keys.F5 AndAlso Context.Formular IsNot Nothing AndAlso Context.Formular.HasDataConnect Then
                ' F5 des Datensatz-Menüs (das Menü gehört zu keinem Steuerelement)
                Context.Formular.RefreshCurrentRecord()
                ' F5 with no modifiers refreshes the current record, but only when the project has
                ' a data connect.
                e.Handled = True
            End If
        End Sub

#End Region

    End Class
End Namespace
