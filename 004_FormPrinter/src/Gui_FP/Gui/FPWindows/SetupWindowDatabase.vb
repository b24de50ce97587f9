' Edits the database setup through two pages: the data source page manages named connection
' strings and the table page picks the table and its title column. Selecting a connection name in
' the list loads its name and string into the text boxes, and the add, delete and test buttons
' work on those fields. The Next handlers check the input, store the choice in the setup file and
' set e.Handled when something is missing or the connection fails. The echo flag is shared by both
' pages and mutes the selection handlers while a list is being rebuilt.
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.SetupWindow

Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Fenster des Datenbank-Setups (<see cref="SetupWindowFile_Database"/>): Seite Datenquelle
''' (benannte Verbindungszeichenfolgen hinzufügen, ändern, löschen, testen) und Seite Tabelle
''' (Tabelle und Titelspalte).
''' </summary>
Public Class SetupWindowDatabase
    Inherits SetupWindowBase

    ''' <summary>
    ''' True only while a list's items are replaced, so that the SelectedIndexChanged events raised
    ''' by Clear and AddRange are ignored and only the selection made afterwards is handled.
    ''' </summary>
    Private echo As Boolean = False

    Sub New(ByVal setupFile As SetupWindowFile)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Me.SetSetupFile(setupFile)
    End Sub

    ''' <summary>
    ''' CType throws if the window was created with a SetupWindowFile of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseSetupFile As SetupWindowFile_Database
        Get
            Return CType(Me.SetupFile, SetupWindowFile_Database)
        End Get
    End Property

#Region "Seite Datenquelle"
    Private Sub SP_DB_Datenquelle_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_DB_Datenquelle.Shown
        FillConnectionNames(DatabaseSetupFile.ConnectionName)
        ' The link to close the connection is only shown when the form already has a database
        ' connection.
        LL_CloseConnection.Visible = Context.Formular.DatabaseProperties.HasDatabaseConnection
    End Sub

    ''' <summary>
    ''' Rebuilds the list in alphabetical order. If selectedName is still present, selecting it
    ''' (after echo is reset) runs LB_Connections_SelectedIndexChanged, which fills both text boxes.
    ''' Otherwise, including when selectedName is Nothing, both fields are emptied.
    ''' </summary>
    Private Sub FillConnectionNames(selectedName As String)
        echo = True
        LB_Connections.Items.Clear()
        LB_Connections.Items.AddRange(DatabaseSetupFile.GetConnectionNames().OrderBy(Function(x) x).ToArray())
        echo = False
        If selectedName IsNot Nothing AndAlso LB_Connections.Items.Contains(selectedName) Then
            LB_Connections.SelectedItem = selectedName
        Else
            TB_Name.Text = ""
            TB_ConnectionString.Text = ""
        End If
    End Sub

    Private Sub LB_Connections_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LB_Connections.SelectedIndexChanged
        ' A Nothing selection occurs while the list is cleared or has no entry chosen.
        If echo OrElse LB_Connections.SelectedItem Is Nothing Then Return
        Dim name = CStr(LB_Connections.SelectedItem)
        TB_Name.Text = name
        TB_ConnectionString.Text = DatabaseSetupFile.GetConnecitonString(name)
    End Sub

    Private Sub BT_AddOrUpdate_Click(sender As Object, e As EventArgs) Handles BT_AddOrUpdate.Click
        ' Blank or whitespace-only input is rejected. Both values are stored trimmed, so " Lager "
        ' and "Lager" name the same entry.
        If TB_Name.Text.Trim() = "" OrElse TB_ConnectionString.Text.Trim() = "" Then
            MsgBox("Bitte geben Sie einen Namen und eine Verbindungszeichenfolge ein.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            Return
        End If
        DatabaseSetupFile.AddOrUpdateConnection(TB_Name.Text.Trim(), TB_ConnectionString.Text.Trim())
        ' Reselects the entry just saved so the text boxes show the stored values.
        FillConnectionNames(TB_Name.Text.Trim())
    End Sub

    Private Sub BT_Delete_Click(sender As Object, e As EventArgs) Handles BT_Delete.Click
        If LB_Connections.SelectedItem Is Nothing Then Return
        Dim name = CStr(LB_Connections.SelectedItem)
        If MsgBox($"Soll die Verbindung ""{name}"" gelöscht werden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Context.MsgBoxÜberschrift) <> MsgBoxResult.Yes Then Return
        DatabaseSetupFile.DeleteConnection(name)
        ' Passing Nothing empties the text boxes, because the deleted entry can no longer be
        ' selected.
        FillConnectionNames(Nothing)
    End Sub

    Private Sub BT_Test_Click(sender As Object, e As EventArgs) Handles BT_Test.Click
        Me.Cursor = Cursors.WaitCursor
        ' Tests the text in the box rather than the stored entry, so unsaved edits can be tried. A
        ' Nothing result means success, otherwise its Message is shown.
        Dim result = DatabaseSetupFile.TestConnection(TB_ConnectionString.Text.Trim())
        Me.Cursor = Cursors.Default
        If result Is Nothing Then
            MsgBox("Die Verbindung zur Datenbank wurde erfolgreich hergestellt.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
        Else
            MsgBox($"Die Verbindung zur Datenbank ist fehlgeschlagen:{vbNewLine}{vbNewLine}{result.Message}", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
        End If
    End Sub

    Private Sub LL_CloseConnection_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_CloseConnection.LinkClicked
        DatabaseSetupFile.CloseConnection()
        MsgBox("Die Verbindung wurde aufgehoben.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
        ' CompleteSetup is called straight away, without passing through the Next handlers of
        ' either page.
        CompleteSetup()
    End Sub

    Private Sub SP_DB_Datenquelle_NextButtonClicked(sender As Object, e As SetupPage.NextEventArgs) Handles SP_DB_Datenquelle.NextButtonClicked
        If LB_Connections.SelectedItem Is Nothing Then
            MsgBox("Bitte wählen Sie eine Verbindung aus.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
            Return
        End If
        Try
            ' The page is only left with a selected connection that can actually be reached: a
            ' missing selection or any exception sets e.Handled.
            DatabaseSetupFile.SetConnectionString(CStr(LB_Connections.SelectedItem))
            ' The table list is requested only to probe the connection; the result is discarded
            ' here and loaded again on the table page.
            DatabaseSetupFile.GetAvailableTables()
        Catch ex As Exception
            MsgBox($"Die Verbindung zur Datenbank ist fehlgeschlagen:{vbNewLine}{vbNewLine}{ex.Message}", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
        End Try
    End Sub
#End Region

#Region "Seite Tabelle"
    Private Sub SP_DB_Tabelle_Shown(sender As Object, e As SetupPage.ExtendetEventArgs) Handles SP_DB_Tabelle.Shown
        ' The stored table name is read before the refill. Selecting it, or the first table when
        ' it is missing, triggers CB_Table_SelectedIndexChanged.
        Dim tableName = DatabaseSetupFile.TableName
        echo = True
        CB_Table.Items.Clear()
        CB_Table.Items.AddRange(DatabaseSetupFile.GetAvailableTables().ToArray())
        echo = False
        If tableName IsNot Nothing AndAlso CB_Table.Items.Contains(tableName) Then
            CB_Table.SelectedItem = tableName
        ElseIf CB_Table.Items.Count > 0 Then
            CB_Table.SelectedIndex = 0
        End If
    End Sub

    Private Sub CB_Table_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_Table.SelectedIndexChanged
        If echo OrElse CB_Table.SelectedItem Is Nothing Then Return
        ' The old title column is read before TableName changes. It is kept if the new table has a
        ' column of that name, otherwise the first column is taken. Example: "Name" stays selected
        ' when the new table also has "Name".
        Dim titleColumn = DatabaseSetupFile.DatensatzTitleColumn
        ' The table name is written as soon as it is selected, but the title column is only
        ' written on Next.
        DatabaseSetupFile.TableName = CStr(CB_Table.SelectedItem)
        CB_TitleColumn.Items.Clear()
        CB_TitleColumn.Items.AddRange(DatabaseSetupFile.GetAvailableColumns().ToArray())
        If titleColumn IsNot Nothing AndAlso CB_TitleColumn.Items.Contains(titleColumn) Then
            CB_TitleColumn.SelectedItem = titleColumn
        ElseIf CB_TitleColumn.Items.Count > 0 Then
            CB_TitleColumn.SelectedIndex = 0
        End If
    End Sub

    Private Sub SP_DB_Tabelle_NextButtonClicked(sender As Object, e As SetupPage.NextEventArgs) Handles SP_DB_Tabelle.NextButtonClicked
        If CB_Table.SelectedItem Is Nothing OrElse CB_TitleColumn.SelectedItem Is Nothing Then
            MsgBox("Bitte wählen Sie eine Tabelle und die Titelspalte aus.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            e.Handled = True
            Return
        End If
        DatabaseSetupFile.DatensatzTitleColumn = CStr(CB_TitleColumn.SelectedItem)
    End Sub
#End Region

End Class
End Namespace
