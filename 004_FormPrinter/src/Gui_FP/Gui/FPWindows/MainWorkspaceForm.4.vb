' Routes clipboard, delete, select-all and keyboard commands to the page slider, the workspace or
' the focused control. It also keeps the selection-dependent toolbars, menus and property panel in
' step with the current project, mode and selection. Paste and delete try their targets in a fixed
' order and take only the first that applies; every outcome ends with a refresh of the clipboard
' buttons. The form joins the Win32 clipboard viewer chain in InitializeClipboardWatcher and must
' leave it through DisposeClipboardWatcher. In between, WndProc_ClipboardViewer forwards the chain
' messages and reports whether it consumed them. When the project is swapped, FormularChanged
' moves the event subscriptions from the old project to the new one, then rebuilds the page view
' and the enabled states.
#Region " Imports "

Imports System.Runtime.InteropServices
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.Gui_FP.Gui.SelControls.Interfaces

#End Region ' Imports

Namespace Gui_FP.Gui.FPWindows

    Partial Public Class MainWorkspaceForm
        Inherits Form

        Implements SetupWindow.IDataConnectMappingTab

        ' Clipboard
        Private Sub Handle_PasteAction()
            ' Paste priority is page slider pages, then workspace objects, then text into the
            ' focused control; each Can… property is checked in that order and only one branch
            ' runs.
            Try
                If CanPaste_PS Then
                    PS_PageSlider.PasteClipboardPages()
                ElseIf CanPaste_Workspace Then
                    AWS_Main.PasteClipboardObjects()
                ElseIf CanPaste_Text Then
                    ' Groups the paste into one undo step named "Einfügen". The inner Finally
                    ' closes the container even when PasteContent throws, so an exception cannot
                    ' leave it open for later edits.
                    Context.Formular.UndoRedoManager.OpenUndoContainer("Einfügen")
                    Try
                        ' Only the first focused control receives the text, even when several are
                        ' selected.
                        SelectedFocusedControls.First().PasteContent()
                    Finally
                        Context.Formular.UndoRedoManager.CloseUndoContainer()
                    End Try
                End If
            Catch ex As Exception
                ' Every failure is shown to the user. ExternalException, which the .NET clipboard
                ' throws when it cannot be accessed, gets only this message; all other exceptions
                ' also go to the error report.
                MsgBox("Beim Einfügen ist ein Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                If Not TypeOf ex Is ExternalException Then App.Core.Diag.ErrorReport.ReportError(App.Core.Diag.ErrorReport.ErrorIDs.PasteError, ex, Environment.StackTrace)
            Finally
                ' Runs on success and on failure alike, because the paste may have changed what
                ' can be pasted or deleted next.
                UpdateClipboardButtons()
            End Try
        End Sub
        ''' <summary>
        ''' Deletes with the same priority as paste: selected page slider pages first, then selected
        ''' workspace objects. There is no text branch here.
        ''' </summary>
        Private Sub Handle_DeleteAction()
            Try
                If CanDelete_PS Then
                    PS_PageSlider.DeleteSelectedPages()
                ElseIf CanDelete_Workspace Then
                    ' Removes every selected object from the selected page in a single RemoveRange
                    ' call.
                    AWS_Main.SelectedPage.Objects.RemoveRange(AWS_Main.SelectedObjects)
                End If
            Catch ex As Exception
                MsgBox("Beim Einfügen ist ein Fehler aufgetreten.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                If Not TypeOf ex Is ExternalException Then App.Core.Diag.ErrorReport.ReportError(App.Core.Diag.ErrorReport.ErrorIDs.PasteError, ex, Environment.StackTrace)
            Finally
                UpdateClipboardButtons()
            End Try
        End Sub
        ''' <summary>
        ''' Needs the window handle, so the form's handle must exist. SetClipboardViewer puts this
        ''' form at the head of the chain and returns the previous head, which is kept so that chain
        ''' messages can be passed on.
        ''' </summary>
        Private Sub InitializeClipboardWatcher()
            NextClipboardViewer = SetClipboardViewer(Me.Handle)

            ' Each call adds another "FormPrinter." prefix to both format names, so this method
            ' must run only once per form.
            AWS_Main.ClipboardType_Obj = "FormPrinter." & AWS_Main.ClipboardType_Obj
            AWS_Main.ClipboardType_Pages = "FormPrinter." & AWS_Main.ClipboardType_Pages
        End Sub

        ''' <summary>
        ''' Unlinks this window and hands the stored next viewer to the chain, so later viewers keep
        ''' getting notices. Call it while the handle is still valid.
        ''' </summary>
        Public Sub DisposeClipboardWatcher()
            ChangeClipboardChain(Me.Handle, NextClipboardViewer)
        End Sub

        ''' <summary>
        ''' Returns False once one of the two chain messages has been handled here, and True for any
        ''' other message.
        ''' </summary>
        Protected Function WndProc_ClipboardViewer(ByRef m As Message) As Boolean
            Dim oRet As Boolean = True

            Select Case m.Msg
                Case &H308
                    'The WM_DRAWCLIPBOARD message is sent to the first window  
                    'in the clipboard viewer chain when the content of the  
                    'clipboard changes. This enables a clipboard viewer  
                    'window to display the new content of the clipboard.  

                    Handle_ClipboardDataChanged()

                    'Each window that receives the WM_DRAWCLIPBOARD message   
                    'must call the SendMessage function to pass the message   
                    'on to the next window in the clipboard viewer chain. 
                    SendMessage(NextClipboardViewer, m.Msg, m.WParam, m.LParam)

                    ' Marks the clipboard change as consumed after it was processed and forwarded.
                    oRet = False

                Case &H30D
                    'This message is sent when a window is being removed from the 
                    'clipboard viewer chain.  
                    If m.WParam = NextClipboardViewer Then
                        '  When a clipboard viewer window receives the WM_CHANGECBCHAIN message,  
                        'it should call the SendMessage function to pass the message to the   
                        'next window in the chain, unless the next window is the window    
                        'being removed. In this case, the clipboard viewer should save   
                        'the handle specified by the lParam parameter as the next window in the chain.  

                        'wParam is the Handle to the window being removed   
                        'lParam is the Handle to the next window in the chain  
                        'following the window being removed.   

                        NextClipboardViewer = m.LParam
                    Else
                        'pass the message on 
                        SendMessage(NextClipboardViewer, m.Msg, m.WParam, m.LParam)
                    End If

                    ' Both branches of the chain change count as handled.
                    oRet = False

            End Select

            Return oRet
        End Function

        ' Commands

        Private Function Formular_CheckNeedContent() As Boolean
            ' Returns True when the caller should stop: mandatory fields are empty and the user
            ' chose No. It returns False when nothing is missing or the user chose to go on. The
            ' highlight is switched on first so that AnyControlShowNeedContent can find unfilled
            ' fields.
            Context.SetShowNeedContent(True)

            If Context.AnyControlShowNeedContent() Then
                ' Leaves edit mode, then switches the highlight on again after the mode change, so
                ' the marking holds whatever the mode setter did to it.
                If Context.Modus(SelControls.SelectableControlBase.Modie.Editieren) Then
                    Context.Modus(SelControls.SelectableControlBase.Modie.Editieren) = False
                    Context.SetShowNeedContent(True)
                End If
                ' Removes focus from every control before jumping to the first object of the
                ' pages.
                For Each ctrl In Context.Formular.SelControls
                    ctrl.Focused = False
                Next
                AppWorkspace.Objects.SelectableObject.NavigateToFirstObj(Context.Formular.Pages)
                If MsgBox("Es sind nicht alle Pflichtfelder ausgefüllt. Soll der Vorgang trotzdem fortgesetzt werden?", _
                            MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift & " - Da fehlt noch was...") = MsgBoxResult.Yes Then
                    ' Choosing to continue turns the highlight off again before returning False.
                    Context.SetShowNeedContent(False)
                    Return False
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Function

        ' Commands
        Private ReadOnly Property CanSelectAll_Workspace() As Boolean
            Get
                ' Selecting all workspace objects is allowed only in edit mode, and only when
                ' search mode is off.
                Return Context.Modus(SelControls.SelectableControlBase.Modie.Editieren) AndAlso Not (Context.Modus(SelControls.SelectableControlBase.Modie.Suchen))
            End Get
        End Property
        Private ReadOnly Property CanSelectAll_Content() As Boolean
            Get
                ' Selecting all content needs exactly one focused control, and that control must
                ' support it.
                Return SelectedFocusedControls.Length = 1 AndAlso SelectedFocusedControls.First.CanSelectAllContent
            End Get
        End Property
        Private Sub Handle_SelectAll()
            ' Content wins over workspace, so with one focused text control Select All marks its
            ' text, not all objects on the page.
            If CanSelectAll_Content Then
                SelectedFocusedControls.First.SelectAllContent()
            ElseIf CanSelectAll_Workspace Then
                AWS_Main.SelectedObjects.AddRange(AWS_Main.SelPageObjects)
            End If
        End Sub

        ''' <summary>
        ''' Every AddHandler here attaches once more on each call, so this must run only once per
        ''' form or each handler would fire repeatedly.
        ''' </summary>
        Private Sub RegisterInterfaceHandlings()
            Register_Menu_and_ToolBar()
            ' --- AWS_Main ---
            Register_AppWorkspace()
            ' --- Neu-Toolbar ---
            Register_NeueElemente()

            ' --- LeftBar ---
            Register_EditStrip()
            Register_DataConnectStrip()

            ' --- PageSlider ---
            Register_PageSlider()

            ' --- BottomInfoLine ---
            Register_BottomInfoLine()

            ' Close ---
            AddHandler PB_Close.Click, AddressOf PB_Close_Click
            AddHandler PB_Close.MouseEnter, AddressOf PB_Close_MouseEnter
            AddHandler PB_Close.MouseDown, AddressOf PB_Close_MouseDown
            AddHandler PB_Close.MouseUp, AddressOf PB_Close_MouseUp
            AddHandler PB_Close.MouseLeave, AddressOf PB_Close_MouseLeave
        End Sub

        Public Sub FormularChanged(ByVal oldFormular As App.Core.DataModel.FormularProject, ByVal newFormular As App.Core.DataModel.FormularProject)
            ' The three Static delegates are created once and reused, so the same delegate
            ' instances are attached to the new project and detached from the old one.
            Static formatChangedHandler As New EventHandler(Of EventArgs)(AddressOf HandleFormularFormatChanged)
            Static dataConnectChangedHandler As New EventHandler(Of App.Core.DataModel.FormularProject.DataConenctChangedEventArgs)(AddressOf DataConenctChanged)
            Static undoRedoListChangedHandler As New EventHandler(Of EventArgs)(AddressOf UndoRedoListChanged)

            Dim oldDCM As App.Core.DataConnect.DataConnectManager = Nothing
            Dim newDCM As App.Core.DataConnect.DataConnectManager = Nothing

            ' These auto-recognition lists belong to the previous project and are emptied before
            ' anything else.
            autoRecognizedCheckboxes.Clear()
            autoRecognizedLineTBs.Clear()
            autoRecognizedRectTBs.Clear()

            ' A data-connect setup still running for the old project is aborted before the swap.
            If DataConnect_SetupFileData IsNot Nothing Then DataConnect_SetupFileData.AbortSetup()

            If oldFormular IsNot Nothing Then
                RemoveHandler oldFormular.DataConnectChanged, dataConnectChangedHandler
                RemoveHandler oldFormular.UndoRedoManager.UndoRedoListChanged, undoRedoListChangedHandler
                RemoveHandler oldFormular.FormatChanged, formatChangedHandler

                oldDCM = oldFormular.DataConnect
            End If
            If newFormular IsNot Nothing Then
                AddHandler newFormular.DataConnectChanged, dataConnectChangedHandler
                AddHandler newFormular.UndoRedoManager.UndoRedoListChanged, undoRedoListChangedHandler
                AddHandler newFormular.FormatChanged, formatChangedHandler

                newDCM = newFormular.DataConnect

                ' The workspace shows the new project's page collection itself, not a copy made
                ' here.
                Workspace.Pages = newFormular.Pages

                ' Relies on Context.Formular already pointing to the new project, because
                ' HandleFormularFormatChanged reads the format from there, not from newFormular.
                HandleFormularFormatChanged()
            Else
                ' Without a project, the workspace gets an empty page collection.
                Workspace.Pages = New AppWorkspace.AppWorkspace.PageCollection
            End If
            ' Always called, with Nothing standing for a side that has no project or no data
            ' connection.
            DataConenctChanged(oldDCM, newDCM)
            UpdateUndoRedoButtons()

            UpdateInterfaceVisibility_FormularChanged()

            Me.Update()
        End Sub
        Public Sub HandleFormularFormatChanged()
            ' Height divided by width; a format 210 wide and 297 high gives a ratio of about 1.414
            ' for the page thumbnails.
            PS_PageSlider.PagePictAspectRatio = Context.Formular.Format.Height / Context.Formular.Format.Width
        End Sub

        Private Sub ProcessShortCuts(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            ' R resets the content. The digit keys 1 to 3 pick the Cursor, Split or Merge tool,
            ' but only while the auto-detection tab is selected.
            If e.IsPossibleShortcutCombination Then
                Select Case e.KeyCode
                    Case Keys.R
                        Formular_ResetContent()
                        e.Handled = True
                End Select

                If GP_NE_SelectedTab = NEAT_Tab.AutoDetection Then
                    Select Case e.KeyCode
                        Case Keys.D1
                            SelectedTool = Tool.Cursor
                            e.Handled = True
                        Case Keys.D2
                            SelectedTool = Tool.Split
                            e.Handled = True
                        Case Keys.D3
                            SelectedTool = Tool.Merge
                            e.Handled = True
                    End Select
                End If
            End If

            ' DataConnect Refresh
            If (e.KeyData = Keys.F5) AndAlso Context.Formular IsNot Nothing AndAlso Context.Formular.DataConnect IsNot Nothing Then
                Context.Formular.RefreshSelDatensatz()
                e.Handled = True
            End If
        End Sub

        Private Sub EditChagend()
            ' Toggles edit mode by negating its current value.
            Context.Modus(SelControls.SelectableControlBase.Modie.Editieren) = Not Context.Modus(SelControls.SelectableControlBase.Modie.Editieren)
        End Sub

        Public Sub UpdateInterfaceVisibility()
            Dim istEdit As Boolean = Context.Modus(SelControls.SelectableControlBase.Modie.Editieren)

            ' Selection-dependent parts are refreshed first; the lines below adjust only what
            ' depends on edit mode.
            UpdateControlDependingFunctionality()

            ' Menues
            P_LeftBar.Visible = istEdit

            AWS_Main.Update() 'PageSlider nicht bei jedenModeChanged händisch Updaten. Wird automatisch gemacht. Wenn entfernt dann weil Page.Invalide()
            TSB_EditFormular.Checked = istEdit
            TSM_EditFormular.Checked = istEdit

            ' Outside edit mode only the Cursor tool is allowed, so any other tool is reset.
            If Not istEdit AndAlso SelectedTool <> Tool.Cursor Then SelectedTool = Tool.Cursor

            ' Edit mode allows several selected elements, hence the plural tooltips; otherwise a
            ' single element is meant.
            TSB_Font.ToolTipText = If(istEdit, "Schrift der ausgewählten Elemente ändern", "Schrift des ausgewählten Elements ändern")
            TSB_ForeColor.ToolTipText = If(istEdit, "Schriftfarbe der ausgewählten Elemente ändern", "Schriftfarbe des ausgewählten Elements ändern")
        End Sub
        Private Sub UpdateInterfaceVisibility_FormularChanged()
            ' Every command below is enabled exactly when a project is loaded.
            Dim istLeeresFormular As Boolean = (Context.Formular Is Nothing)

            TSM_NewPage.Enabled = Not istLeeresFormular
            TSB_NewPage.Enabled = Not istLeeresFormular

            ' Formular save
            CheckCanSaveChanges()
            TSM_Save.Enabled = Not istLeeresFormular
            TSM_SaveAs.Enabled = Not istLeeresFormular
            TSB_Save.Enabled = Not istLeeresFormular
            TSM_Exports.Enabled = Not istLeeresFormular

            ' Print
            TSM_SerialPrint.Enabled = Not istLeeresFormular
            TSB_ResetContent.Enabled = Not istLeeresFormular

            TSM_PrintingOptions.Enabled = Not istLeeresFormular
            TSM_Print.Enabled = Not istLeeresFormular
            TSB_QuickPrint.Enabled = Not istLeeresFormular

            ' Modus change
            TSM_EditFormular.Enabled = Not istLeeresFormular
            TSB_EditFormular.Enabled = Not istLeeresFormular
            TSM_ResetContent.Enabled = Not istLeeresFormular

            TSB_ResetContent.Enabled = Not istLeeresFormular
            TSM_DataConnect.Enabled = Not istLeeresFormular

            ' PageSlider
            PS_PageSlider.AllowDrop = Not istLeeresFormular
            PS_PageSlider.EnableContextMenu = Not istLeeresFormular

            ' BottomInfoLine
            UpdateDataConnectControlsVisible()
            ' An empty selection resets the property panel and the selection-dependent buttons.
            SelControlsChanged(New AppWorkspace.AppWorkspace.ISelectableObject() {})

            UpdateTitle()
        End Sub
        Private Sub UpdateTitle()
            If Context.Formular Is Nothing Then
                Me.Text = Context.ProgrammName
            Else
                ' The title gets a read-only note when the project's data connection is read-only.
                Me.Text = Context.Formular(True) & " - " & Context.ProgrammName & If(Context.Formular.DataConnect IsNot Nothing AndAlso Context.Formular.DataConnect.IsReadOnly, " [DataConenct schreibgeschützt]", "")
            End If
        End Sub

        Public Sub UpdateControlDependingFunctionality()
            ' Re-entrancy guard: while the flag is set, nested calls return at once, so updates
            ' triggered inside this method do not start a second pass.
            If FlagUpdateControlDependingFunctionality Then Return

            FlagUpdateControlDependingFunctionality = True

            BeginUpdateFLP()

            L_NoAtrAvailable.Visible = False
            Dim selProperties_ElementSelected As Boolean = SelectedFocusedControls.Count > 0
            ' *** Logik der Darstellung / Sichtbarkeit / Aktivierung ***

            ' ------ Format ------
            Dim selTypeSet As New HashSet(Of Type)

            ' Starts True only when something is selected, then stays True only while every
            ' selected control implements IAlignable.
            Dim selProperties_Alignable As Boolean = SelectedFocusedControls.Count > 0
            For Each c As SelectableControlBase In SelectedFocusedControls
                selTypeSet.Add(c.GetType)
                selProperties_Alignable = selProperties_Alignable AndAlso TypeOf c Is IAlignable
            Next
            ' SetEquals with GetType means each selected control must be exactly SelTextBox. A
            ' selection holding a SelTextBox and a SelCheckBox yields False, and so does an empty
            ' one.
            Dim selProperties_NeedContent As Boolean = selTypeSet.SetEquals({GetType(SelTextBox)})
            Dim selProperties_DTPFormat As Boolean = selTypeSet.SetEquals({GetType(SelDateTimePicker)})

            ' ------ Clipboard ------
            UpdateClipboardButtons()
            TSM_SelectAll.Enabled = CanSelectAll_Workspace OrElse CanSelectAll_Content

            ' ------ Font-Button ------
            TSB_Font.Enabled = selTypeSet.Except({GetType(SelCheckBox), GetType(SelPictureBox)}).Any
            ' ------ ForeColor-Button ------
            TSB_ForeColor.Enabled = selTypeSet.Except({GetType(SelPictureBox)}).Any
            '       KontextMenue
            RMB_Font.Visible = TSB_Font.Enabled
            RMB_ForeColor.Visible = TSB_ForeColor.Enabled

            ' ------ AlignmentBar ------
            Dim al As HorizontalAlignment = -1
            If selProperties_Alignable Then
                al = CType(SelectedFocusedControls(0), IAlignable).TextAlign
                For Each ia As IAlignable In SelectedFocusedControls
                    If ia.TextAlign <> al Then
                        al = -1
                        Exit For
                    End If
                Next
            End If
            P_TextAlign.Visible = selProperties_Alignable
            RMB_AlignLeft.IsPressed = al = HorizontalAlignment.Left
            RMB_AlignCenter.IsPressed = al = HorizontalAlignment.Center
            RMB_AlignRight.IsPressed = al = HorizontalAlignment.Right

            ' Layout is suspended so that toggling several children causes one relayout instead of
            ' one per change.
            FLP_ElementProperties.SuspendLayout()
            FLP_ElementProperties.Visible = selProperties_ElementSelected
            PB_Spacer.Visible = selProperties_NeedContent
            CB_NeedContent.Visible = selProperties_NeedContent
            CB_CharWidthFixed.Visible = selProperties_NeedContent
            FLP_MaxLength.Visible = selProperties_NeedContent
            FLP_Format.Visible = selProperties_DTPFormat
            FLP_ElementProperties.ResumeLayout()

            If selProperties_NeedContent Then
                ' Boolean to Int32 gives 1 for True and 0 for False, which map to Checked and
                ' Unchecked. One mismatch switches the box to Indeterminate: two text boxes, one
                ' required and one not, give Indeterminate.
                Dim nc As CheckState = CType(Convert.ToInt32(CType(SelectedFocusedControls(0), SelTextBox).NeedContent), CheckState)
                Dim cwf As CheckState = CType(Convert.ToInt32(CType(SelectedFocusedControls(0), SelTextBox).CharWidthFixed), CheckState)
                ' Casting every control to SelTextBox is sound here, since the type set equals
                ' SelTextBox alone.
                For Each sel As SelTextBox In SelectedFocusedControls
                    If nc <> CheckState.Indeterminate AndAlso nc <> Convert.ToInt32(sel.NeedContent) Then
                        nc = CheckState.Indeterminate
                    End If
                    If cwf <> CheckState.Indeterminate AndAlso cwf <> Convert.ToInt32(sel.CharWidthFixed) Then
                        cwf = CheckState.Indeterminate
                    End If
                Next
                CB_NeedContent.CheckState = nc
                CB_CharWidthFixed.CheckState = cwf
                UpdateMaxCharLength()
            End If
            If FLP_Format.Visible Then
                Dim dtpFormat As String = CType(SelectedFocusedControls(0), SelDateTimePicker).Format

                ' The format is shown only when all selected pickers share it; otherwise the box
                ' is cleared instead of showing one control's value.
                If SelectedFocusedControls.CastPossibleValues(Of SelDateTimePicker)().All(Function(dtp) dtp.Format = dtpFormat) Then
                    TB_DTP_Format.Text = dtpFormat
                Else
                    TB_DTP_Format.Text = ""
                End If
            End If

            Dim flag_any_element_in_FLP_ElementProperties_IsVisible As Boolean = False
            ' The "no attributes" label is shown only when no other child of the panel is visible.
            For Each c As System.Windows.Forms.Control In FLP_ElementProperties.Controls
                If c IsNot L_NoAtrAvailable AndAlso c.Visible Then flag_any_element_in_FLP_ElementProperties_IsVisible = True : Exit For
            Next
            L_NoAtrAvailable.Visible = Not flag_any_element_in_FLP_ElementProperties_IsVisible

            EndUpdateFLP()
            FlagUpdateControlDependingFunctionality = False
        End Sub
        Private Shared Sub SetAppearance(ByVal item As ToolStripMenuItem, ByVal feature As App.Core.Permission.Feature)
            ' Kept in a Static so the same bitmap instance is assigned and later compared by
            ' reference to spot items already showing the badge.
            Static Permission_HS_GetFile As Bitmap = My.Resources.GetPermissionHS

            Dim istHS As Boolean = item.Image Is Permission_HS_GetFile

            ' When licensed, the normal back colour returns, and the original image comes back
            ' from Tag if the badge is showing.
            If Context.LizenzRechte(feature) Then
                item.BackColor = item.GetCurrentParent.BackColor
                If istHS Then item.Image = CType(item.Tag, Image)
            ElseIf Context.LizenzRechte.ShowPromotion(feature) Then
                ' The original image is stored in Tag only when the badge is not yet set, so a
                ' second call cannot overwrite it with the badge.
                If Not istHS Then item.Tag = item.Image
                item.Image = Permission_HS_GetFile
                item.BackColor = Color.Silver
            End If
            ' Items with neither a licence nor a promotion end up hidden.
            item.Visible = FeatureVisible(feature)
        End Sub
        Private Shared Function FeatureVisible(ByVal feature As App.Core.Permission.Feature) As Boolean
            ' A feature counts as visible when licensed or when its promotion is shown.
            Return Context.LizenzRechte(feature) OrElse Context.LizenzRechte.ShowPromotion(feature)
        End Function


        Private Sub Register_Menu_and_ToolBar()
            AddHandler TSM_NewPage.Click, AddressOf SetupWindow_BtnNewPage_Click
            AddHandler TSM_NewFormular.Click, AddressOf CreateNewFormular
            AddHandler TSM_Open.Click, AddressOf SetupWindow_BtnOpen_Click
            AddHandler TSM_Save.Click, AddressOf SaveFormularNewerRevisionHandler_FP
            AddHandler TSM_SaveAs.Click, AddressOf SetupWindow_BtnSaveAs_Click
            AddHandler TSM_ExportToImage.Click, AddressOf SetupWindow_Export
            AddHandler TSM_ExportToPDF.Click, AddressOf SetupWindow_Export
            AddHandler TSM_ResetContent.Click, AddressOf Formular_ResetContent
            AddHandler TSM_PrintingOptions.Click, AddressOf SetupWindow_BtnPrinterSetupDialog_Click
            AddHandler TSM_Print.Click, AddressOf SetupWindow_BtnPrint_Click
            AddHandler TSM_SerialPrint.Click, AddressOf SerialPrint
            AddHandler TSM_Exit.Click, AddressOf SetupWindow_Close
            AddHandler TSM_Undo.Click, AddressOf UndoLast
            AddHandler TSM_Redo.Click, AddressOf RedoLast
            AddHandler TSM_Cut.Click, AddressOf Cut
            AddHandler TSM_Copy.Click, AddressOf Copy
            AddHandler TSM_Paste.Click, AddressOf Paste
            AddHandler TSM_Delete.Click, AddressOf Delete
            AddHandler TSM_EditFormular.Click, AddressOf EditChagend
            AddHandler TSM_SelectAll.Click, AddressOf Handle_SelectAll
            AddHandler TSM_Launcher.Click, AddressOf SetupWindow_BtnAppChangeFormular_Click
            AddHandler TSM_DataConnect.Click, AddressOf SetupWindow_WB_DataConnect_Click
            AddHandler TSM_Zoom.Click, AddressOf SetupWindow_BtnZoom_Click
            AddHandler TSM_Calibration.Click, AddressOf SetupWindow_BtnCalibrate_Click
            AddHandler TSM_Options.Click, AddressOf SetupWindow_BtnAppChangeOptions_Click
            AddHandler TSM_Help.Click, AddressOf SetupWindow_BtnHelp_Click
            AddHandler TSM_Support.Click, AddressOf SetupWindow_BtnContactSupport_Click
            AddHandler TSM_Druckprobleme_beheben.Click, AddressOf SetupWindow_BtnTroubleShooter_Click
            AddHandler TSM_Updates.Click, AddressOf SetupWindow_BtnUpdates_Click
            AddHandler TSM_Info.Click, AddressOf SetupWindow_BtnAboutThisApp_Click

            AddHandler TSB_new.ButtonClick, AddressOf CreateNewFormular
            AddHandler TSB_NewPage.Click, AddressOf SetupWindow_BtnNewPage_Click
            AddHandler TSB_NewFormular.Click, AddressOf CreateNewFormular
            AddHandler TSB_Open.Click, AddressOf SetupWindow_BtnOpen_Click
            AddHandler TSB_Save.Click, AddressOf SaveFormularNewerRevisionHandler_FP
            AddHandler TSB_ResetContent.Click, AddressOf Formular_ResetContent
            AddHandler TSB_QuickPrint.Click, AddressOf SetupWindow_BtnPrint_Click
            AddHandler TSB_Cut.Click, AddressOf Cut
            AddHandler TSB_Copy.Click, AddressOf Copy
            AddHandler TSB_Paste.Click, AddressOf Paste
            ' The undo and redo toolbar buttons fire on SelectionDone rather than Click.
            AddHandler TSB_Undo.SelectionDone, AddressOf UndoLast
            AddHandler TSB_Redo.SelectionDone, AddressOf RedoLast
            AddHandler TSB_EditFormular.Click, AddressOf SwichModus_Editieren
            AddHandler TSB_Font.Click, AddressOf ShowSelControlsFontDialog
            AddHandler TSB_ForeColor.Click, AddressOf SetupWindow_BtnColor_Click

            AddHandler TSM_DCD_Refresh.Click, AddressOf TSM_DCD_Refresh_Click
            AddHandler TSM_DCD_Neu.Click, AddressOf TSM_DCD_Neu_Click
            AddHandler TSM_DCD_Duplicate.Click, AddressOf TSM_DCD_Duplicate_Click
            AddHandler TSM_DCD_Rename.Click, AddressOf TSM_DCD_Rename_Click
            AddHandler TSM_DCD_Move.Click, AddressOf TSM_DCD_Move_Click
            AddHandler TSM_DCD_Delete.Click, AddressOf TSM_DCD_Delete_Click
            AddHandler PB_DTP_info.Click, AddressOf PB_DTP_info_Click
        End Sub

        Private Sub ShowSelControlsFontDialog()
            ' Starts with the first focused control's font; it expects at least one focused
            ' control, since First fails on an empty selection.
            Dim f As Font = SelectedFocusedControls.First.Font
            For Each c In SelectedFocusedControls.Where(Function(sc) sc.Font IsNot Nothing)
                ' Controls whose font is Nothing are skipped. At the first differing font, the
                ' project's last chosen font is offered instead.
                If Not c.Font.Equals(f) Then
                    ' falls unterschiedliche Font-Attribute vorhanden sind -> letzte getroffene wird als Datei verwendet
                    f = Context.Formular.LastSettedFont
                    Exit For
                End If
            Next
            Dim newFont As Font = Gui_FP.Gui.Dialogs.Dialogs.ShowDialog_Font(f)
            ' A Nothing result changes nothing; otherwise the font is applied to every focused
            ' control and remembered as the project's last font.
            If newFont IsNot Nothing Then
                ChangeFont(SelectedFocusedControls, newFont, Nothing)
                Context.Formular.LastSettedFont = newFont
            End If
        End Sub
    End Class
End Namespace
