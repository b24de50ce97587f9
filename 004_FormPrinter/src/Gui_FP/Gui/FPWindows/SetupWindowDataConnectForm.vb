' Runs a two-page setup wizard that connects a form to a spreadsheet. The data-source page picks a
' mode once, on its first display: no connection means offering a new sample workbook or an
' existing file, and an existing one means offering to edit or drop it. Slow provider calls run on
' a worker thread while the UI thread polls and pumps messages. The data-range page chooses a
' worksheet and start cell. Its handlers share UsedTable, InvalidTable and T8_Startzelle, use
' T8_Echo to ignore events raised by their own changes, and check the connection with
' T8_CheckAliveable first. Next then builds or refreshes the DataConnectManager on the setup file.
Imports System.Windows.Forms.Application
Imports System.Threading
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.SetupWindow
Imports FormPrinter.App.Core.DataConnect
Imports FormPrinter.App.Core.DataConnect.Provider
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Fenster des DataConnect-Setups (<see cref="SetupWindowFile_DataConnect"/>): Seite Datenquelle
''' (neue Mustertabelle, vorhandene Arbeitsmappe, Verbindung bearbeiten/löschen) und Seite Datenbereich
''' (Tabellenblatt und Startzelle).
''' </summary>
Public Class SetupWindowDataConnect
    Inherits SetupWindowBase
    ''' <summary>
    ''' The controls must exist before the setup file is attached, because the page handlers read
    ''' both. The file must be a SetupWindowFile_DataConnect, or the cast in T7_SetupFileData throws
    ''' an InvalidCastException.
    ''' </summary>
    Sub New(ByVal SetupFile As SetupWindowFile)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Me.SetSetupFile(SetupFile)

    End Sub
#Region "Eigenschaften"
    Private ReadOnly Property T7_SetupFileData() As SetupWindowFile_DataConnect
        Get
            Return CType(Me.SetupFile, SetupWindowFile_DataConnect)

        End Get
    End Property

    ''' <summary>
    ''' The connection lives on the setup file, not on the window. Both pages and the worker threads
    ''' of page 1 therefore read and replace the same object.
    ''' </summary>
    Private Property T7_ConnectionProperties() As IDataConenctConnectionProperties
        Get
            Return T7_SetupFileData.ConnectionProperties
        End Get
        Set(ByVal value As IDataConenctConnectionProperties)
            T7_SetupFileData.ConnectionProperties = value
        End Set
    End Property
#End Region

#Region "Tabseite 1"
    ''' <summary>
    ''' Selects which group of page-1 controls T7_ShowOptions makes visible. Status shows only the
    ''' label and the progress bar while a worker thread runs.
    ''' </summary>
    Private Enum T7_Modie
        NewConnection
        EditConnection
        Status
    End Enum
    Private T7_Modus As T7_Modie

    ''' <summary>
    ''' The mode is chosen only on the first display, and later displays reuse T7_Modus. Replacing
    ''' the connection never switches the page to EditConnection.
    ''' </summary>
    Private Sub TabPage7_Shown(ByVal sender As Object, ByVal e As SetupPage.ExtendetEventArgs) Handles SP_DC_Datenquelle.Shown
        If e.IsFirstDisplaying Then
            If Me.T7_SetupFileData.DataConnect Is Nothing Then
                If ProviderFactory.AccessibleProviders.Any = False Then
                    MsgBox("DataConnect kann nicht genutzt werden, da weder Microsoft Excel größer Version 2000 noch OpenOffice Calc installiert ist.",
                            MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly,
                            Context.MsgBoxÜberschrift)
                    Me.Close()
                End If
                T7_Modus = T7_Modie.NewConnection
            Else
                T7_Modus = T7_Modie.EditConnection
            End If
        End If


        Me.T7_ShowOptions(T7_Modus)

        T7_CL_neue_Tabelle.Focus()


    End Sub

    ''' <summary>
    ''' Success is written by the lambda on the worker thread and read here only after
    ''' T7_RunAsynchronThread returns. That happens once the thread is no longer alive, so the read
    ''' sees the final value. Exceptions inside the worker are swallowed, so any failure ends in the
    ''' message and the new-connection links.
    ''' </summary>
    Private Sub T7_CL_neue_Tabelle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T7_CL_neue_Tabelle.Click
        Dim Success = False
        Try
            Me.T7_RunAsynchronThread(
                "erzeuge neue Arbeitsmappe...",
                New Action(Sub()
                               Try
                                   T7_ConnectionProperties = CreateNewSampleTableProvider()
                                   T7_ConnectionProperties.WorkbookVisible = True
                                   Success = True
                               Catch ex As Exception
                               End Try
                           End Sub))

            If Success Then
                TryMoveNext()
            Else
                MsgBox("Die Arbeitsmappe konnte nicht erzeugt werden.",
                       MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly,
                       Context.MsgBoxÜberschrift)
                Me.T7_ShowOptions(T7_Modie.NewConnection)
            End If


        Catch ex As Threading.ThreadStartException : ThreadLauncher.showThreadFailMsgOoM()
        End Try
    End Sub
    ''' <summary>
    ''' Creates an empty table connection and fills it with the sample table through its Id. The
    ''' start cell of that table is supplied by ProviderFactory on page 2.
    ''' </summary>
    Private Shared Function CreateNewSampleTableProvider() As IDataConenctConnectionProperties
        Dim Output = ProviderFactory.Instance.CreateNewEmptyTableConnection
        ProviderFactory.Instance.WriteSampleTableToProvider(Output.Id)

        Return Output
    End Function

    ''' <summary>
    ''' An empty path means the open dialog was cancelled, so nothing changes. A read-only workbook
    ''' is reported through the error handling but is still connected. If the worker thread cannot
    ''' start, Success stays False and the failure message follows the out-of-memory message.
    ''' </summary>
    Private Sub T7_CL_vorhandene_Tabelle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T7_CL_vorhandene_Tabelle.Click
        Dim FilePath = Me.OpenDataConnectSpreadsheet
        If FilePath = vbNullString Then Return
        Dim Success = False

        Try

            Me.T7_RunAsynchronThread("Arbeitsmappe wird geöffnet...",
                                    Sub()
                                        Try

                                            T7_ConnectionProperties = ProviderFactory.Instance.ResolveConnectionProperties(FilePath)

                                            If T7_ConnectionProperties.IsReadOnly Then Context.ErrorHandling.HandleDataConnectReadOnly()
                                            T7_ConnectionProperties.WorkbookVisible = True

                                            Success = True


                                        Catch ex As Exception

                                        End Try
                                    End Sub)
        Catch ex As Threading.ThreadStartException : ThreadLauncher.showThreadFailMsgOoM()
        End Try

        If Success Then
            TryMoveNext()
        Else
            ' The hint about choosing another spreadsheet program is added only when more than one
            ' provider is accessible.
            MsgBox(
                "Die DataConnect-Verbindung konnte nicht mit der Arbeitsmappe erzeugt werden. Stellen Sie sicher, dass die Arbeitsmappe geöffnet werden kann." & If(ProviderFactory.AccessibleProviders.Count > 1,
                       vbCrLf & "Eventuell hilft es auch, unter Extras-->Optionen die zu verwendende Tabellenkalkulation zu ändern.", ""),
                    MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly,
                    Context.MsgBoxÜberschrift)
            Me.T7_ShowOptions(T7_Modie.NewConnection)
        End If

    End Sub

    ''' <summary>
    ''' WaitTime hides every link for 200 ms before the new-connection links appear, so the change
    ''' is visible even though the links sit where the edit links were.
    ''' </summary>
    Private Sub T7_CL_SelectNewTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T7_CL_SelectNewTable.Click
        Me.T7_ShowOptions(T7_Modie.NewConnection, True)
    End Sub

    Private Sub T7_CL_ausgewählte_Tabelle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T7_CL_Tabelle_bearbeiten.Click
        TryMoveNext()
    End Sub

    ''' <summary>
    ''' The wait cursor is set and reset around the blocking CloseDataConnect call. The wizard then
    ''' completes at once, without visiting page 2.
    ''' </summary>
    Private Sub T7_CL_Connection_beenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T7_CL_Connection_beenden.Click
        Me.Cursor = Cursors.WaitCursor
        Me.T7_SetupFileData.CloseDataConnect()
        Me.Cursor = Cursors.Default
        MsgBox("Die Verbindung wurde aufgehoben.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
        CompleteSetup()
    End Sub

    Shared Function OpenDataConnectSpreadsheet() As String

        Return Dialogs.Dialogs.ShowDialog_OpenDataConnectSource()
    End Function


    ''' <summary>
    ''' Hides everything first and then shows one mode's controls. Refresh and DoEvents paint the
    ''' result at once, which matters when the UI thread is about to block in a polling loop or a
    ''' sleep.
    ''' </summary>
    Private Sub T7_ShowOptions(ByVal Modus As T7_Modie, Optional ByVal WaitTime As Boolean = False)
        Me.T7_CL_neue_Tabelle.Visible = False
        Me.T7_CL_vorhandene_Tabelle.Visible = False
        Me.T7_CL_SelectNewTable.Visible = False
        Me.T7_CL_Tabelle_bearbeiten.Visible = False
        Me.T7_CL_Connection_beenden.Visible = False
        Me.T7_L_Status.Visible = False
        Me.T7_PB_Status.Visible = False

        If WaitTime Then Thread.Sleep(200)

        Me.T7_CL_neue_Tabelle.Visible = Modus = T7_Modie.NewConnection
        Me.T7_CL_vorhandene_Tabelle.Visible = Modus = T7_Modie.NewConnection
        Me.T7_CL_SelectNewTable.Visible = Modus = T7_Modie.EditConnection
        Me.T7_CL_Tabelle_bearbeiten.Visible = Modus = T7_Modie.EditConnection
        Me.T7_CL_Connection_beenden.Visible = Modus = T7_Modie.EditConnection
        Me.T7_L_Status.Visible = Modus = T7_Modie.Status
        Me.T7_PB_Status.Visible = Modus = T7_Modie.Status

        Me.Refresh()
        DoEvents()
    End Sub
    ''' <summary>
    ''' Polls every 20 ms and calls DoEvents, so the window keeps painting and handling input while
    ''' Proc runs. If the window is hidden, for example closed, the worker is aborted. Afterwards
    ''' the page stays in Status mode, so callers must switch it themselves through TryMoveNext or
    ''' T7_ShowOptions.
    ''' </summary>
    Private Sub T7_RunAsynchronThread(ByVal Title As String, ByVal Proc As Action)


        Me.T7_L_Status.Text = Title
        Me.T7_ShowOptions(T7_Modie.Status)


        Dim Thread = New Threading.Thread(Sub() Proc.Invoke)
        Thread.Start()
        Do While Thread.IsAlive

            Threading.Thread.Sleep(20)
            DoEvents()

            If Not Me.Visible Then Thread.Abort()

        Loop

    End Sub


#End Region

#Region "Tabseite 2"


    ''' <summary>
    ''' T8_Echo marks changes made by code, so the combo box and text box handlers return early
    ''' instead of reacting. InvalidTable means index 0 of the combo box holds the placeholder for a
    ''' sheet that no longer exists. An empty T8_WorkbookPath means the workbook was never saved.
    ''' </summary>
    Private T8_Echo As Boolean = False
    Private InvalidTable As Boolean = False
    Private UsedTable As String = ""
    Private T8_Startzelle As TableCell
    Private T8_WorkbookPath As String

    ''' <summary>
    ''' The start cell comes from the existing connection, or from the sample table if the workbook
    ''' is unsaved. Otherwise the previous value is kept. The text is set after T8_Echo is cleared
    ''' on purpose, so TextChanged parses and validates it. Example: an existing cell on "Tabelle1"
    ''' makes UsedTable "Tabelle1" before T8_UpdateDatas selects it.
    ''' </summary>
    Private Sub TabPage8_Shown(ByVal sender As Object, ByVal e As SetupPage.ExtendetEventArgs) Handles SP_DC_Datenbreich.Shown

        T8_Echo = True
        InvalidTable = False
        UsedTable = ""
        If T7_SetupFileData.DataConnect IsNot Nothing Then
            T8_Startzelle = T7_SetupFileData.DataConnect.StartZelle
        ElseIf T7_ConnectionProperties.WorkbookPath = "" Then
            T8_Startzelle = ProviderFactory.Instance._sampletableStartzelle
        End If

        T8_CB_SelTabelle.Items.Clear()
        T8_CB_SelTabelle.Items.AddRange(T7_ConnectionProperties.GetWorksheets.ToArray)
        T8_TB_Startzelle.Text = ""
        T8_Echo = False
        If T8_Startzelle IsNot Nothing Then
            UsedTable = T8_Startzelle.Table
            T8_TB_Startzelle.Text = T8_Startzelle.ToString(False, "!")
        End If
        T8_UpdateDatas()
        T8_WorkbookPath = T7_ConnectionProperties.WorkbookPath

        Context.SetForegroundWindowEx(Me)
    End Sub
    ''' <summary>
    ''' Rereads the sheets whenever the window is activated on page 2, so sheets renamed or deleted
    ''' in the workbook meanwhile show up, or the placeholder appears.
    ''' </summary>
    Private Sub TabPage8_Activated() Handles Me.Activated
        If Me.SelectedPage Is SP_DC_Datenbreich Then T8_UpdateDatas()
    End Sub
    Private Sub TabPage8_NextButtonClicked(ByVal sender As Object, ByVal e As SetupPage.NextEventArgs) Handles SP_DC_Datenbreich.NextButtonClicked
        If Not T8_CheckAliveable() Then Return
        Try

            If T8_Startzelle Is Nothing Then Throw New Exception("Die Startzelle wurde in der Codestruktur nicht festgelegt")
            ' A new manager is built only when something differs: no connection, another provider
            ' Id, no start cell, or a different start cell. Otherwise only its column cache is
            ' refreshed.
            If T7_SetupFileData.DataConnect Is Nothing OrElse T7_SetupFileData.DataConnect.ProviderId <> T7_SetupFileData.ConnectionProperties.Id OrElse
               T7_SetupFileData.DataConnect.StartZelle Is Nothing OrElse Not T7_SetupFileData.DataConnect.StartZelle.Equals(T8_Startzelle) Then

                T7_SetupFileData.DataConnect = New DataConnectManager(T7_SetupFileData.Manager, T7_ConnectionProperties.Id, T8_Startzelle, 0)

            Else : T7_SetupFileData.DataConnect.UpdateColumnCache()
            End If


            ' Example: if nothing is found from start cell B2, the message names B2 and the cell
            ' AddColumns(1) gives to its right. Setting e.Handled in this branch, and likewise for
            ' an unsaved workbook or any exception, is how every rejection here is signalled.
            If T7_SetupFileData.DataConnect.ColumnCache.Count = 0 Then
                MsgBox("Es wurde keine Spalte gefunden. Wählen Sie eine andere Startzelle oder tragen Sie in der Tabelle mindestens einen Spaltennamen ein (entweder in Zelle """ & T7_SetupFileData.DataConnect.StartZelle.ToString(False, "!") & """ oder rechts daneben in """ & T7_SetupFileData.DataConnect.StartZelle.AddColumns(1).ToString(False, "!") & """).",
                          MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly,
                          Context.MsgBoxÜberschrift)
                e.Handled = True
            ElseIf T7_SetupFileData.DataConnect.WorkbookPath = "" Then
                MsgBox("Bitte speichern Sie die Arbeitsmappe ab.",
                       MsgBoxStyle.OkOnly Or MsgBoxStyle.Information,
                       Context.MsgBoxÜberschrift)
                e.Handled = True
            Else : T7_ConnectionProperties.WorkbookVisible = False
            End If


        Catch ex As Exception
            Context.Interactions.InformUser(
                "Beim Zugriff auf die Tabellenkalkulation ist ein unerwarteter Fehler aufgetreten. Ein Neustart des PC´s könnte das Problem beheben.",
                FormPrinter.App.Common.Interactions.NotificationLevel.Critical)
            e.Handled = True
        End Try
    End Sub


    '-------------------------------------------------------------------------------
    Private Sub T8_CB_SelTabelle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles T8_CB_SelTabelle.SelectedIndexChanged
        ' While the placeholder is still selected nothing happens. Choosing a real sheet removes
        ' the placeholder and reparses the start cell. The sheet part before "!" in the text is
        ' then replaced, so "Alt!B2" becomes "Tabelle2!B2" when "Tabelle2" is picked.
        If T8_Echo Then Return

        If InvalidTable Then
            If T8_CB_SelTabelle.SelectedIndex = 0 Then Return
            T8_CB_SelTabelle.Items.RemoveAt(0)
            InvalidTable = False
            UsedTable = CStr(T8_CB_SelTabelle.SelectedItem)
            T8_TB_Startzelle_TextChanged()
        End If

        UsedTable = CStr(T8_CB_SelTabelle.SelectedItem)
        T8_UpdateDatas()
        If T8_Startzelle IsNot Nothing Then T8_Startzelle = T8_Startzelle.ChangeTable(CStr(T8_CB_SelTabelle.SelectedItem))
        If T8_TB_Startzelle.Text.Contains("!"c) Then
            T8_TB_Startzelle.Text = UsedTable + "!" + T8_TB_Startzelle.Text.Split("!"c)(1)
        End If

    End Sub
    ''' <summary>
    ''' Pos keeps the caret so it can be restored after the text is rewritten. Text with "!" is
    ''' parsed as a full reference, and other text as a cell on UsedTable. A parse failure or an
    ''' unknown sheet falls through to the outer Catch, which sets ValidStartZelle to False.
    ''' </summary>
    Private Sub T8_TB_Startzelle_TextChanged() Handles T8_TB_Startzelle.TextChanged
        If T8_Echo Then Return
        T8_Echo = True
        Dim Pos = T8_TB_Startzelle.SelectionStart
        If Not T8_CheckAliveable() Then Return
        Try
            'Informieren, ob eingegebene Startzelle in Tabelle enthalten

            Dim Sheets As New List(Of String)
            For Each Item As String In T8_CB_SelTabelle.Items
                Sheets.Add(Item.ToLower)
            Next


            Try

                If T8_TB_Startzelle.Text.Contains("!"c) Then _
                    T8_Startzelle = New TableCell(T8_TB_Startzelle.Text) _
                 Else _
                    T8_Startzelle = New TableCell(UsedTable, T8_TB_Startzelle.Text)

            Catch ex As Exception
                T8_Startzelle = Nothing
                Throw New Exception
            End Try
            ' Sheets is built from the combo box items, so its indices match the box, placeholder
            ' included. The comparison ignores case, while ChangeTable takes the spelling of the
            ' list entry. Example: "tabelle2!b2" selects "Tabelle2".
            If Not Sheets.Contains(T8_Startzelle.Table.ToLower) Then
                Throw New InvalidProgramException("Worksheets sind nicht konsistent")

            Else
                T8_CB_SelTabelle.SelectedIndex = Sheets.IndexOf(T8_Startzelle.Table.ToLower)
                T8_Startzelle = T8_Startzelle.ChangeTable(CStr(T8_CB_SelTabelle.SelectedItem))
                If T8_TB_Startzelle.Text.Contains("!"c) Then
                    T8_TB_Startzelle.Text = T8_Startzelle.ToString()
                ElseIf Not Sheets.Contains(T8_TB_Startzelle.Text.ToLower) Then
                    T8_TB_Startzelle.Text = T8_Startzelle.ToString(False, "!")
                End If
                ' The caret is restored only if the rewritten text is still at least as long as
                ' its old position.
                If T8_TB_Startzelle.Text.Length >= Pos Then
                    T8_TB_Startzelle.SelectionStart = Pos
                End If
            End If

            Me.T7_SetupFileData.ValidStartZelle = Not InvalidTable

        Catch ex As Exception
            'Informieren, ob eingegebene Startzelle nicht in Tabelle enthalten

            Me.T7_SetupFileData.ValidStartZelle = False
        End Try

        T8_Echo = False
    End Sub

    Private Sub T8_LL_ShowWorkbook_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles T8_LL_ShowWorkbook.LinkClicked
        Me.T7_SetupFileData.ShowWorkbook()
    End Sub

    ''' <summary>
    ''' When UsedTable is empty, the first sheet is chosen. Selecting by name fails if that sheet
    ''' has left the workbook. In that case the placeholder is inserted at index 0, selected, and
    ''' becomes UsedTable, with InvalidTable set.
    ''' </summary>
    Private Sub T8_UpdateDatas()
        If T8_Echo Then Return
        T8_Echo = True
        If Not T8_CheckAliveable() Then Return

        T8_CB_SelTabelle.Items.Clear()
        T8_CB_SelTabelle.Items.AddRange(T7_ConnectionProperties.GetWorksheets.ToArray)

        If UsedTable = "" Then UsedTable = CStr(T8_CB_SelTabelle.Items(0))
        T8_CB_SelTabelle.SelectedItem = UsedTable

        'zeigt die ungültige Tabelle in der Aufklappliste an
        If T8_CB_SelTabelle.SelectedItem Is Nothing Then
            T8_CB_SelTabelle.Items.Insert(0, "UNGÜLTIGE TABELLE")
            T8_CB_SelTabelle.SelectedIndex = 0
            UsedTable = CStr(T8_CB_SelTabelle.SelectedItem)
            InvalidTable = True
        End If
        T8_Echo = False
    End Sub

    '-------------------------------------------------------------------------------
    Private Function T8_CheckAliveable() As Boolean
        ' Returns True while the provider is connected and records the workbook path. After a
        ' disconnect, an unsaved workbook can be recreated as a new sample table, which returns
        ' True only if it connects. Every other outcome, including any exception, shows a message,
        ' goes back to page 1 and returns False.
        Try
            Dim TableClosed = Not Me.T7_ConnectionProperties.IsConnected
            If TableClosed Then


                If Me.T8_WorkbookPath = "" Then
                    Dim ReCreate = MsgBox("Die nicht abgespeicherte Tabelle wurde geschlossen. Soll Sie neu erzeugt werden?",
                                          MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                          Context.MsgBoxÜberschrift)
                    If ReCreate = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                        T7_ConnectionProperties = Nothing
                        T7_ConnectionProperties = CreateNewSampleTableProvider()
                        T7_ConnectionProperties.WorkbookVisible = True
                        If T7_ConnectionProperties.IsConnected Then
                            Context.SetForegroundWindowEx(Me)
                            Return True
                        End If

                        MsgBox("Beim Erzeugen der Tabelle ist ein unbekannter Fehler aufgetreten.")

                    End If
                Else : MsgBox("Die Verbindung zur Datenquelle ist verloren gegangen und konnte nicht wiederhergestellt werden.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Context.MsgBoxÜberschrift)
                End If

                TryMovePrevious()

                Return False
            Else : T8_WorkbookPath = T7_ConnectionProperties.WorkbookPath
            End If


            Return True
        Catch ex As Exception
            MsgBox("Die Verbindung zur Datenquelle ist verloren gegangen und konnte nicht wiederhergestellt werden.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, Context.MsgBoxÜberschrift)
            TryMovePrevious()
            Return False
        End Try

    End Function
#End Region

End Class
End Namespace
