' Wires the main workspace's toolbar buttons, picture-box buttons and panels to their actions in
' this part of the MainWorkspaceForm class. Most handlers pass straight on to form methods or
' dialogs, often wrapping the call in a lambda that is given to an Invoker and invoked at once.
' The record commands (new, duplicate, rename, move, delete) each first pass
' EnsureDataConnectIsWriteable. They then work on Context.Formular.DataConnect.Datensätze, the
' shared record list whose selected index the ECB_Datensatz combo box also writes. Further
' handlers drive the data-connect setup steps, text alignment, tool selection, tooltips and the
' wait cursor.
#Region "Imports"

Imports System.Drawing.Drawing2D
Imports FormPrinter.App

Imports FormPrinter.App.Common.Network
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataConnect.DataConnectManager
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.Dialogs
Imports FormPrinter.Gui_FP.Gui.Exporters
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports UndoRedo.Controls
Imports Excel = Microsoft.Office.Interop.Excel

#End Region

Namespace Gui_FP.Gui.FPWindows
    Partial Public Class MainWorkspaceForm
        Inherits Form
        Implements IDataConnectMappingTab
#Region "Member - Private"

#Region "Objects, Controls..."

#End Region
#End Region

#Region "Methods - Event Handlers"

        Private Sub pb_SelectAll_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Handle_SelectAll()
        End Sub

        ''' <summary>
        ''' Opens the launcher as a window owned by this form, and only when it is not already
        ''' visible, so repeated clicks do not show it again.
        ''' </summary>
        Private Sub pb_OpenLauncher(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 If (Not CBool(Launcher.Visible)) Then
                                     Launcher.Show(Me)
                                 End If
                             End Sub).Invoke()
        End Sub
        ''' <summary>
        ''' Shared because it uses no instance state; when the license does not grant the
        ''' DataConnect feature, the lambda returns before any dialog opens.
        ''' </summary>
        Private Shared Sub pb_DataConnect_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 If (Not Context.LizenzRechte.ValidateUseFeature(Permission.Feature.DataConnect)) Then Return

                                 Dialogs.Dialogs.ShowDialog_DataConnect(Of SetupWindowFile_DataConnect)()
                             End Sub).Invoke()
        End Sub

        Private Sub pb_ZoomTool_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            ShowZoomDialog()
        End Sub
        Private Shared Sub pb_Kalibrieren_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 Dialogs.Dialogs.ShowDialog_SetupWindow(Dialogs.Dialogs.GetSetupFile_Kalibrierung(), Nothing)
                             End Sub).Invoke()

        End Sub
        ''' <summary>
        ''' Optionen is shown modally, so UpdateQuickPrintPrinter runs only after the dialog closes
        ''' and sees whatever settings it left.
        ''' </summary>
        Private Sub pb_ShowOptionen(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 Optionen.ShowDialog(Me)
                                 UpdateQuickPrintPrinter()
                             End Sub).Invoke()
        End Sub
        ''' <summary>
        ''' This handler and the next two differ only in which Weblinks entry they pass to
        ''' [Global].OpenUrl.
        ''' </summary>
        Private Shared Sub pb_Hilfe_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 [Global].OpenUrl(Weblinks.URL_Hilfe_allgemein)
                             End Sub).Invoke()

        End Sub
        Private Shared Sub pb_Support_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 [Global].OpenUrl(Weblinks.URL_Support)
                             End Sub).Invoke()

        End Sub
        Private Shared Sub pb_LinkDruckprobleme_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 [Global].OpenUrl(Weblinks.URL_Druckprobleme_beheben)
                             End Sub).Invoke()

        End Sub
        Private Sub pb_Updates_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 My.Forms.Updates.CheckForNewUpdates(Me, True, False)
                             End Sub).Invoke()
        End Sub
        Private Sub pb_Info_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 My.Forms.info.ShowDialog(Me)
                             End Sub).Invoke()
        End Sub

        ''' <summary>
        ''' With the multi-page feature licensed and a form already loaded, a page is added to it;
        ''' otherwise, including when no form is open, a new project is started.
        ''' </summary>
        Private Sub pb_NewTool_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 'Neues Formular öffnen:
                                 If (Context.LizenzRechte(Permission.Feature.MultiPages) AndAlso Context.Formular IsNot Nothing) Then
                                     Formular_NewPage()
                                 Else
                                     Formular_NewProject()
                                 End If
                             End Sub).Invoke()

        End Sub
        ''' <summary>
        ''' Calls Formular_NewPage directly, with no license or open-form test, unlike
        ''' pb_NewTool_MouseDown.
        ''' </summary>
        Private Sub pb_new_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Formular_NewPage()

        End Sub
        Private Sub pb_open_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Formular_NewProject()

        End Sub
        Private Sub pb_LauncherOpen_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 Formular_Open(Nothing, True)
                             End Sub).Invoke()

        End Sub
        Private Sub pb_LauncherSave_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 Formular_Save(False)
                             End Sub).Invoke()

        End Sub
        Private Sub pb_LauncherResetConent_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Formular_ResetContent()

        End Sub
        Private Sub pb_LauncherPrint_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 Formular_Print(False, Nothing)
                             End Sub).Invoke()

        End Sub

        Private Sub pb_Cut_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Handle_CutAction()
        End Sub
        Private Sub pb_Copy_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Handle_CopyAction()
        End Sub
        Private Sub pb_Paste_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Handle_PasteAction()
        End Sub

        ''' <summary>
        ''' The undo button reports how many steps were chosen in its selection list, and that count
        ''' (for example 3) is passed unchanged to Undo; both undo and redo expect Context.Formular
        ''' to be set.
        ''' </summary>
        Private Shared Sub pb_Undo_MouseDown(ByVal sender As Object, ByVal e As SelectionDoneEventArgs)
            Context.Formular.UndoRedoManager.Undo(e.SelectionCount)
        End Sub
        Private Shared Sub pb_redo_MouseDown(ByVal sender As Object, ByVal e As SelectionDoneEventArgs)
            Context.Formular.UndoRedoManager.Redo(e.SelectionCount)
        End Sub

        ''' <summary>
        ''' Reloading the selected record goes through EditChagend.
        ''' </summary>
        Private Sub pb_ReloadSelectedDatasett(ByVal sender As Object, ByVal e As EventArgs)
            EditChagend()
        End Sub
        Private Sub pb_Font_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            ShowSelControlsFontDialog()
        End Sub
        Private Sub pb_Color_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            ShowSelControlsForeColorDialog()
        End Sub
        ''' <summary>
        ''' Without a loaded form there is nothing to refresh, so the lambda returns early.
        ''' </summary>
        Private Shared Sub pb_Update_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 If (Context.Formular Is Nothing) Then Return

                                 Context.Formular.RefreshSelDatensatz()
                             End Sub).Invoke()
        End Sub

        Private Sub pb_EditDataconnect_NewDatasett_MouseDown(ByVal sender As Object, _
                                                             ByVal e As EventArgs)
            DCD_New()

        End Sub
        Private Sub pb_EditDataconnect_DuplicateDatasett_MouseDown(ByVal sender As Object, _
                                                                   ByVal e As EventArgs)
            DCD_Duplicate()

        End Sub
        Private Sub pb_EditDataconnect_RenameDatasett_MouseDown(ByVal sender As Object, _
                                                                ByVal e As EventArgs)
            DCD_Rename()

        End Sub

        Private Sub pb_EditDataconnect_MoveDatasett_MouseDown(ByVal sender As Object, _
                                                              ByVal e As EventArgs)
            DCD_Move()
        End Sub
        Private Sub pb_EditDataconnect_DeleteDatasett_MouseDown(ByVal sender As Object, _
                                                                ByVal e As EventArgs)
            DCD_Delete()

        End Sub

        Private Shared Sub pb_DatumElementHelp_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 [Global].OpenUrl(Weblinks.URL_Datumselement_Formatierungen)
                             End Sub).Invoke()
        End Sub

        ''' <summary>
        ''' Returns True for any selectable control except SelCheckBox and SelPictureBox; for
        ''' example a SelPictureBox yields False.
        ''' </summary>
        Private Shared Function SelControlFilter_ZeitdatumElement(ByVal item As SelectableControlBase) As Boolean
            Return _
                Not TypeOf item Is SelCheckBox _
                AndAlso Not TypeOf item Is SelPictureBox
        End Function
        ''' <summary>
        ''' Same shape with only SelPictureBox excluded, so a SelCheckBox passes here but not in the
        ''' filter above.
        ''' </summary>
        Private Shared Function SelControlFilter_Bildelement(ByVal item As SelectableControlBase) As Boolean
            Return _
                Not TypeOf item Is SelPictureBox
        End Function

        Private Sub ecb_Datensatz_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            UpdateECB_Datensatz_SelectedItem()
        End Sub

        ''' <summary>
        ''' Copies the combo box's selected index into the record list, and does nothing while no
        ''' form or no DataConnect is loaded; an index of -1 (nothing selected) is passed on as it
        ''' is.
        ''' </summary>
        Private Sub UpdateECB_Datensatz_SelectedItem()
            Try
                If (Context.Formular IsNot Nothing) Then
                    If (Context.Formular.DataConnect IsNot Nothing) Then
                        Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex = ECB_Datensatz.SelectedIndex
                    End If
                End If
            Catch ex As ArgumentOutOfRangeException
                ' When the record list rejects the index, the report carries MD5 hashes of the
                ' combo item texts rather than the texts themselves.
                Dim values() As String
                Dim GenerateMD5Hash As Func(Of String, String) = _
                    Function(ByVal strString As String) As String
                        Dim bytes() As Byte
                        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
                        Dim result As String = ""
                        Dim hash() As Byte
                        Dim hexPart As String = ""
                        ' Encoding.ASCII turns each non-ASCII character, such as ä, into '?'
                        ' before hashing.
                        bytes = System.Text.Encoding.ASCII.GetBytes(strString)
                        hash = md5.ComputeHash(bytes)
                        For index As Integer = 0 To hash.Length - 1
                            ' Hex gives no leading zero for values below 16, so 10 becomes "A" and
                            ' is padded to "0A"; the 16 MD5 bytes therefore always form 32 hex
                            ' characters.
                            hexPart = Hex(hash(index))
                            If (Len(hexPart) = 1) Then hexPart = "0" & hexPart
                            result &= hexPart
                        Next index
                        Return result
                    End Function
                Dim tempList As New List(Of String)
                With tempList
                    Dim i As Integer
                    ' Hashes at most the first 100 items: Math.Min(99, Count - 1) is the last
                    ' index, so 250 items give indices 0 to 99, while an empty list gives 0 To -1,
                    ' no iterations and an empty array.
                    For i = 0 To Math.Min(99, ECB_Datensatz.Items.Count - 1)
                        .Add(GenerateMD5Hash(ECB_Datensatz.Items(i).ToString()))
                    Next i
                End With
                values = tempList.ToArray
                ' Environment.StackTrace is captured here inside the handler, in addition to the
                ' trace carried by the exception itself.
                Core.Diag.ErrorReport.ReportError(Core.Diag.ErrorReport.ErrorIDs.DataConnect_OperateFuncError, _
                                                  ex, Environment.StackTrace, values)
                ' Rethrows the same exception after the report, so the caller still sees the
                ' failure with its original stack.
                Throw
            End Try

        End Sub

        Private Shared Sub DCD_New()
            ' Each DCD_ method stops at this point unless EnsureDataConnectIsWriteable returns
            ' True.
            If (Not EnsureDataConnectIsWriteable()) Then Exit Sub

            Dim tempInputBoxName As String
            ' Each match bumps the number and Continue Do restarts the whole scan, so list order
            ' does not matter: with Datensatz2 then Datensatz1 in the list, pass one finds
            ' Datensatz1 and moves to 2, pass two finds Datensatz2 and moves to 3, and pass three
            ' finds nothing, leaving Datensatz3.
            Dim DSTitleNeueNummer As Integer = 1
            Dim DSTitel As String = "Datensatz" & DSTitleNeueNummer
            Do
                For Each ds As Datensatz In Context.Formular.DataConnect.Datensätze
                    If (ds.Title.Equals(DSTitel)) Then
                        DSTitleNeueNummer += 1
                        DSTitel = "Datensatz" & DSTitleNeueNummer
                        Continue Do
                    End If
                Next
                Exit Do
            Loop

            tempInputBoxName = InputBox("Name des Datensatzes:", Context.MsgBoxÜberschrift, DSTitel)
            ' InputBox returns an empty string when the user cancels or clears the field, so no
            ' record is added in that case.
            If (tempInputBoxName <> "") Then
                Context.Formular.DataConnect.Datensätze.Add(New Datensatz(Context.Formular.DataConnect, tempInputBoxName, True, Nothing))

                ' Selects the last index, Count - 1, after the Add; with two records before the
                ' Add, that is index 2.
                Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex = Context.Formular.DataConnect.Datensätze.Count - 1
                Context.Formular.SelDatensatz_CutAutoSyncValue()
            End If
        End Sub
        Private Shared Sub DCD_Duplicate()
            If (Not EnsureDataConnectIsWriteable()) Then Exit Sub

            If (Context.Formular.DataConnect.Datensätze.SelectedDatensatz Is Nothing) Then
                MsgBox("Bitte selektieren Sie in der DropDownliste den Datensatz, den Sie duplizieren möchten", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            Else

                Dim neuerTitel As String
                ' Returns True when no record in the list has the given title yet.
                Dim AktueberVorhandeneTitelName As Func(Of String, Boolean) = _
                    Function(ByVal CheckTitle As String) As Boolean
                        For Each vorhanden As Datensatz In Context.Formular.DataConnect.Datensätze
                            If (vorhanden.Title = CheckTitle) Then
                                Return False
                            End If
                        Next
                        Return True
                    End Function

                neuerTitel = Context.Formular.DataConnect.Datensätze.SelectedDatensatz.Title & " - Kopie"

                ' If "<title> - Kopie" is taken, numbers from 2 upward are appended without a
                ' space until one is free: with "Liste - Kopie" and "Liste - Kopie(2)" present,
                ' the result is "Liste - Kopie(3)".
                If (Not AktueberVorhandeneTitelName(neuerTitel)) Then
                    Dim i As Integer = 2
                    Do Until AktueberVorhandeneTitelName(neuerTitel & "(" & CStr(i) & ")")
                        i = i + 1
                    Loop
                    neuerTitel = neuerTitel & "(" & CStr(i) & ")"
                End If


                Dim ds As Datensatz
                ' The undo container groups building and adding the copy into a single undo step.
                Context.Formular.UndoRedoManager.OpenUndoContainer("Datensatz duplizieren")
                ' The copy starts from the RecordItems of the selected record.
                ds = New Datensatz(Context.Formular.DataConnect, neuerTitel, True, Context.Formular.DataConnect.Datensätze.SelectedDatensatz.RecordItems)
                Context.Formular.DataConnect.Datensätze.Add(ds)
                Context.Formular.UndoRedoManager.CloseUndoContainer()
                Context.Formular.SelDatensatz_CutAutoSyncValue()
            End If
        End Sub
        Private Shared Sub DCD_Rename()
            If (Not EnsureDataConnectIsWriteable()) Then Exit Sub

            Dim tempInputBoxName As String
            If (Context.Formular.DataConnect.Datensätze.SelectedDatensatz Is Nothing) Then
                MsgBox("Bitte selektieren Sie in der DropDownliste den Datensatz, den Sie umbenennen möchten", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                Exit Sub
            End If
            ' The current title is the default text; an empty result (Cancel or a cleared field)
            ' leaves the title unchanged.
            tempInputBoxName = InputBox("Name des Datensatzes:", Context.MsgBoxÜberschrift, Context.Formular.DataConnect.Datensätze.SelectedDatensatz.Title)
            If (tempInputBoxName <> "") Then
                ' Only the title assignment sits inside the undo container, so a rename undoes as
                ' one step.
                Context.Formular.UndoRedoManager.OpenUndoContainer("Datensatz umbenennen")
                Context.Formular.DataConnect.Datensätze.SelectedDatensatz.Title = tempInputBoxName
                Context.Formular.UndoRedoManager.CloseUndoContainer()
            End If
        End Sub
        ''' <summary>
        ''' An instance method, unlike the other DCD_ methods, because the reorder dialog is shown
        ''' with this form as owner.
        ''' </summary>
        Private Sub DCD_Move()
            If (Not EnsureDataConnectIsWriteable()) Then Exit Sub

            DataConnectRecordOrder.ShowDialog(Me)
        End Sub
        Private Shared Sub DCD_Delete()
            If (Not EnsureDataConnectIsWriteable()) Then Exit Sub

            ' This check uses the selected index, whereas duplicate and rename test
            ' SelectedDatensatz; a negative index means no record is chosen.
            If (Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex < 0) Then
                MsgBox("Bitte selektieren Sie in der DropDownliste den Datensatz, den Sie löschen möchten", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                Exit Sub
            End If

            'Datensatz löschen
            Context.Formular.DataConnect.Datensätze.RemoveAt(Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex)
            ' Called after RemoveAt, just as DCD_New and DCD_Duplicate call it after changing the
            ' list.
            Context.Formular.SelDatensatz_CutAutoSyncValue()
        End Sub

        ''' <summary>
        ''' The back button swaps images by mouse state: hot on enter and on release, pressed while
        ''' held, normal once the pointer leaves; release returns to hot because the pointer is
        ''' still over the button.
        ''' </summary>
        Private Sub pb_DataConnectSetupMoveBack_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 PB_DataConnectSetupMoveBack.Image = My.Resources.back_hot
                             End Sub).Invoke()
        End Sub
        Private Sub pb_DataConnectSetupMoveBack_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Call New Invoker(Sub()
                                 PB_DataConnectSetupMoveBack.Image = My.Resources.back_pressed
                             End Sub).Invoke()
        End Sub
        ''' <summary>
        ''' The step back itself runs on Click, separate from the image changes made in the other
        ''' mouse handlers.
        ''' </summary>
        Private Sub pb_DataConnectSetupMoveBack_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 DataConnect_SetupFileData.MovePrevious()
                             End Sub).Invoke()
        End Sub
        Private Sub pb_DataConnectSetupMoveBack_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 PB_DataConnectSetupMoveBack.Image = My.Resources.back_normal
                             End Sub).Invoke()
        End Sub
        Private Sub pb_DataConnectSetupMoveBack_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            Call New Invoker(Sub()
                                 PB_DataConnectSetupMoveBack.Image = My.Resources.back_hot
                             End Sub).Invoke()
        End Sub
        ''' <summary>
        ''' Like the complete and abort buttons below, this hands the action straight to
        ''' DataConnect_SetupFileData.
        ''' </summary>
        Private Sub ll_DataConnectShowWorkbook_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            Call New Invoker(Sub()
                                 DataConnect_SetupFileData.ShowWorkbook()
                             End Sub).Invoke()
        End Sub
        Private Sub pb_DataConnectSetupComplete_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 DataConnect_SetupFileData.CompleteSetup()
                             End Sub).Invoke()
        End Sub
        Private Sub pb_DataConnectSetupAbort_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 DataConnect_SetupFileData.AbortSetup()
                             End Sub).Invoke()
        End Sub

        Private Sub pb_ChangeFormat_Click(ByVal sender As Object, ByVal e As EventArgs)
            SelPage_ChangeFormat()
        End Sub
        Private Sub pb_ChangeSchablone_Click(ByVal sender As Object, ByVal e As EventArgs)
            SelPage_ChangeSchablone()
        End Sub
        Private Sub pb_Druckoptionen_Click(ByVal sender As Object, ByVal e As EventArgs)
            ShowDruckoptionen()
        End Sub
        ''' <summary>
        ''' Same action as pb_Font_MouseDown, fired on Click instead of MouseDown.
        ''' </summary>
        Private Sub pb_SelFont_Click(ByVal sender As Object, ByVal e As EventArgs)
            ShowSelControlsFontDialog()
        End Sub
        Private Sub pb_SelColor_Click(ByVal sender As Object, ByVal e As EventArgs)
            ShowSelControlsForeColorDialog()
        End Sub

        ''' <summary>
        ''' Each alignment button passes its HorizontalAlignment value to ChangeTextAlign; only that
        ''' value differs among the three.
        ''' </summary>
        Private Sub pb_TextAlignLeft_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 ChangeTextAlign(HorizontalAlignment.Left)
                             End Sub).Invoke()
        End Sub
        Private Sub pb_TextAlignCenter_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 ChangeTextAlign(HorizontalAlignment.Center)
                             End Sub).Invoke()
        End Sub
        Private Sub pb_TextAlignRight_Click(ByVal sender As Object, ByVal e As EventArgs)
            Call New Invoker(Sub()
                                 ChangeTextAlign(HorizontalAlignment.Right)
                             End Sub).Invoke()
        End Sub

        ''' <summary>
        ''' Hover tracking uses the mouse position in the panel's own client coordinates, as
        ''' MouseEventArgs supplies them.
        ''' </summary>
        Private Sub gp_NewElementAutoDetection_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            UpdateGB_NE_HoverTab(e.Location)
        End Sub
        ''' <summary>
        ''' MouseLeave carries no position, so the current cursor position is converted with
        ''' PointToClient; after leaving, that point lies outside the panel.
        ''' </summary>
        Private Sub gp_NewElementAutoDetection_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            UpdateGB_NE_HoverTab(GP_NewElementAutoDetection.PointToClient(Control.MousePosition))
        End Sub
        Private Sub gp_NewElementAutoDetection_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            If (e.Button = MouseButtons.Left) Then
                UpdateGB_NE_HoverTab(e.Location)
                ' A click that hits no tab (None) keeps the previously selected tab, and buttons
                ' other than the left one are ignored.
                If (GP_NE_HoverTab <> NEAT_Tab.None) Then
                    GP_NE_SelectedTab = GP_NE_HoverTab
                End If
            End If
        End Sub

        ''' <summary>
        ''' Tool buttons only set SelectedTool; Cursor, Split and Merge are the three handled here.
        ''' </summary>
        Private Sub pb_ToolCursor_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Call New Invoker(Sub()
                                 SelectedTool = Tool.Cursor
                             End Sub).Invoke()
        End Sub
        Private Sub pb_ToolSplit_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Call New Invoker(Sub()
                                 SelectedTool = Tool.Split
                             End Sub).Invoke()
        End Sub
        Private Sub pb_ToolMerge_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Call New Invoker(Sub()
                                 SelectedTool = Tool.Merge
                             End Sub).Invoke()
        End Sub

        ''' <summary>
        ''' A ToolTip holds one ToolTipTitle for all of its controls, so each call builds a new
        ''' ToolTip that copies the delays and icon from TT_Info and takes its own title.
        ''' </summary>
        Private Sub SetInfoToolTip(ByVal target As Control, ByVal title As String, ByVal caption As String)
            Dim tip As New ToolTip()
            With TT_Info
                tip.AutomaticDelay = .AutomaticDelay
                tip.AutoPopDelay = .AutoPopDelay
                tip.InitialDelay = .InitialDelay
                tip.ReshowDelay = .ReshowDelay
                tip.ToolTipIcon = .ToolTipIcon
                tip.ToolTipTitle = title
            End With
            tip.SetToolTip(target, caption)
        End Sub

        ''' <summary>
        ''' ShowDefaultCursor and HideWaitCursor both set Cursors.Default, so either one ends the
        ''' wait cursor set here.
        ''' </summary>
        Private Sub ShowWaitCursor()
            Me.Cursor = Cursors.WaitCursor
        End Sub
        Private Sub ShowDefaultCursor()
            Me.Cursor = Cursors.Default
        End Sub
        Private Sub HideWaitCursor()
            Me.Cursor = Cursors.Default
        End Sub

#End Region

    End Class
End Namespace
