' Drives the database-connection step of a form setup wizard. The user picks a stored connection
' and a table on two setup pages, then maps the form's selection controls to table columns on a
' separate mapping tab. Changes made during the wizard are collected in one undo container opened
' in the constructor, so going back from the table page or aborting undoes exactly the entries
' added since then. The chosen connection and table stay in this object until CompleteSetup writes
' them into the form's DatabaseProperties. Column names are fetched once per connection and table
' through a disposable provider and then cached. Completion and abort both end in FinalizeSetup,
' which hides the mapping tab, disposes the provider and closes the undo container.
Imports FormPrinter.App.Common.Utils
Imports TableColumnNameCollection = System.Collections.Generic.IReadOnlyCollection(Of String)

Namespace Gui_FP.Gui.FPWindows

    ''' <summary>
    ''' Also serves as the data source of the mapping tab, which calls back into it for the column
    ''' list and the title column index.
    ''' </summary>
    Public Class SetupWindowFile_Database : Inherits Gui_FP.Gui.SetupWindow.SetupWindowFile : Implements ISetupFileForMappingTab


        ''' <summary>
        ''' Tab shown after both setup pages; it receives this object through ShowTab so it can
        ''' query columns.
        ''' </summary>
        Private ReadOnly mappingPage As IDataConnectMappingTab

        ''' <summary>
        ''' Backing field; change it only through MappingPageVisible so the index mapping and
        ''' ShowTab/HideTab run.
        ''' </summary>
        Private _MappingPageVisible As Boolean = False

        ''' <summary>
        ''' Undo title count taken before the wizard's container is opened;
        ''' RollbackToDatabaseSetupInitializion undoes every entry above this baseline.
        ''' </summary>
        Private ReadOnly undoCountAtSetupInitializion As Integer

        Private ReadOnly _urManager As UndoRedo.UndoRedoManager

        ''' <summary>
        ''' Constructor. Die Datenbankverindung wird als einzelner UndoRedo-Container aufgezeichnet
        ''' </summary>
        ''' <param name="mappingPage">Dateinformat: Das Setup kann den Schritt "Datenbankverbindung einrichten" durch Weiterklicken abschließen bzw. zurückgehen. Der nachfolgende Schritt ist QuickMapping.</param>
        ''' <exception cref="ArgumentNullException"></exception>
        Public Sub New(mappingPage As IDataConnectMappingTab)

            MyBase.New("Datenbank-Verbindung einrichten")

            If mappingPage Is Nothing Then Throw New ArgumentNullException(NameOf(mappingPage))
            _urManager = Context.Formular.UndoRedoManager

            Me.mappingPage = mappingPage

            undoCountAtSetupInitializion = Manager.UndoTitles.Count

            Manager.OpenUndoContainer("Datenbank-Verbindung")
            ' When the form already has a connection, the wizard starts from its current
            ' connection, table and title column.
            SynchronizeConnectionPropertiesWithDatabaseInstance()

        End Sub

        Public Overrides ReadOnly Property SetupWindowClass As Type
            Get
                Return GetType(SetupWindowDatabase)
            End Get
        End Property

        Public Shadows Property SetupWindow As SetupWindowDatabase
            Get
                Return MyBase.SetupWindow
            End Get
            Set(value As SetupWindowDatabase)
                MyBase.SetupWindow = value
            End Set
        End Property


        Protected Overrides Function GetSetupPages() As IEnumerable(Of Controls.SetupPage)
            With SetupWindow
                ' Only these two pages belong to the wizard; the mapping step is shown as a
                ' separate tab.
                Return {.SP_DB_Datenquelle, .SP_DB_Tabelle}
            End With
        End Function

        Public Overrides ReadOnly Property GoOnButtonTitle As String
            Get
                Return "Weiter"
            End Get
        End Property

        ''' <summary>
        ''' QuickMapping Tab hinzufügen, Tab entfernen
        ''' </summary>
        Protected Property MappingPageVisible As Boolean
            Get
                Return _MappingPageVisible
            End Get
            Set(value As Boolean)
                ' An unchanged value returns early, so the tab is not shown twice and indices are
                ' not recomputed.
                If value = MappingPageVisible Then Exit Property
                _MappingPageVisible = value
                If value Then
                    ' Each control's stored column name becomes its position in the current column
                    ' list. For example, with columns Id, Name, Ort, a control bound to "Name"
                    ' gets 1, and one bound to "Plz" gets -1.
                    For Each sc In Context.Formular.SelControls
                        sc.DataConnectColumnIndex = GetColumnIndexByColumnName(sc.DataColumnName)
                    Next
                    mappingPage.ShowTab(Me)
                Else
                    mappingPage.HideTab()
                End If
            End Set
        End Property

        Public Sub ShowWorkbook() Implements ISetupFileForMappingTab.ShowWorkbook
            Context.Interactions.InformUser("Diese Funktion steht für eine Datenbank-Verbindung nicht zur Verfügung.", App.Common.Interactions.NotificationLevel.INFO)
        End Sub

        Public Overrides Sub MovePrevious() Implements ISetupFileForMappingTab.MovePrevious

            If MappingPageVisible Then

                ' Going back from the mapping tab hides it and reopens the setup window dialog.
                MappingPageVisible = False
                Dialogs.Dialogs.ShowDialog_SetupWindow(Me, Nothing)

            Else

                ' Leaving the table page for the data source page discards changes made since
                ' setup start and reloads the form's connection settings.
                If CurrentSetupPage Is SetupWindow.SP_DB_Tabelle Then
                    Try
                        RollbackToDatabaseSetupInitializion()
                    Catch ex As InvalidOperationException
                        ' If the rollback throws, the undo state is uncertain, so the wizard is
                        ' closed and aborted instead of moving back.
                        MsgBox("Unbekannter Fehler bei der Datenbank-Verbindung. Das Setup muss beendet werden.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
                        SetupWindow.Close()
                        FinalizeSetup()
                        MyBase.AbortSetup()
                        Return
                    End Try
                End If

                MyBase.MovePrevious()
            End If
        End Sub

        Public Overrides Sub CompleteSetup() Implements ISetupFileForMappingTab.CompleteSetup

            ' When no connection was chosen, the form's DatabaseProperties stay untouched.
            If ConnectionName Is Nothing Then
                FinalizeSetup()

            ElseIf MappingPageVisible Then
                ' Indices are turned back into names. An index of -1 gives Nothing, which is
                ' stored as "". In the example, index 1 writes back "Name".
                For Each sc In Context.Formular.SelControls
                    sc.DataColumnName = If(GetColumnNameByIndex(sc.DataConnectColumnIndex), "")
                Next
                ' The chosen connection, table and title column replace the form's database
                ' settings.
                Context.Formular.DatabaseProperties = New App.Core.DataModel.DatabaseProperties(ConnectionName, TableName, 100, DatensatzTitleColumn)
                FinalizeSetup()
            Else
                ' The first completion only opens the mapping tab; the next CompleteSetup call
                ' commits.
                MappingPageVisible = True
            End If

        End Sub

        Public Overrides Sub AbortSetup() Implements ISetupFileForMappingTab.AbortSetup
            RollbackToDatabaseSetupInitializion()
            FinalizeSetup()
            MyBase.AbortSetup()
        End Sub

        Private Sub FinalizeSetup()
            ' Errors while hiding the tab are ignored so the provider is still disposed and the
            ' container still closed.
            Try
                MappingPageVisible = False
            Catch ex As Exception
            End Try
            DatabaseProvider = Nothing
            Manager.CloseUndoContainer()
        End Sub

        Private Sub RollbackToDatabaseSetupInitializion()

            ' Example: a baseline of 3 and 7 titles now gives 4 undos.
            Dim numOfUndosRequested = Manager.UndoTitles.Count - undoCountAtSetupInitializion

            If numOfUndosRequested > 0 Then
                ' The container is closed before undoing and reopened afterwards so later setup
                ' changes are still collected. Redo entries are deleted so undone setup steps
                ' cannot be redone.
                Manager.CloseUndoContainer()
                Manager.Undo(numOfUndosRequested)
                Manager.DeleteAllRedoElements()
                Manager.OpenUndoContainer(Nothing)
            End If


            ' Runs even when nothing was undone, so the fields always match the form afterwards.
            SynchronizeConnectionPropertiesWithDatabaseInstance()

        End Sub


        Private Sub SynchronizeConnectionPropertiesWithDatabaseInstance()
            With Context.Formular.DatabaseProperties
                If .HasDatabaseConnection Then
                    SetConnectionString(.ConnectionName)
                    TableName = .TableName
                    DatensatzTitleColumn = .TitleColumnName
                End If
            End With
        End Sub

        Public Property ConnectionName As String

        Public Property TableName As String
            Get
                Return _tableName
            End Get
            Set(value As String)
                ' VB string comparison treats Nothing and "" as equal, so switching between them
                ' keeps the cache. Any other change clears it because the columns belong to the
                ' previous table.
                If TableName <> value Then
                    _tableName = value
                    _availableColumnCache = Nothing
                End If
            End Set
        End Property

        Public Property DatensatzTitleColumn As String

        ''' <summary>
        ''' The mapping tab works with indices while the title column is stored by name. A name
        ''' missing from the list reads as -1.
        ''' </summary>
        Public Property DatensatzTitleColumnIndex As Integer Implements ISetupFileForMappingTab.DatensatzTitleColumnIndex
            Get
                Return GetColumnIndexByColumnName(DatensatzTitleColumn)
            End Get
            Set(value As Integer)
                DatensatzTitleColumn = GetColumnNameByIndex(value)
            End Set
        End Property

        Private Function GetColumnIndexByColumnName(columnName As String) As Integer
            ' Array.IndexOf returns -1 when the name is not found, including for Nothing.
            Return Array.IndexOf(GetAvailableColumns.ToArray, columnName)
        End Function


        Private Function GetColumnNameByIndex(columnIndex As Integer) As String
            ' -1 maps back to Nothing; any other index outside the list throws on the array
            ' access.
            Return If(columnIndex = -1, Nothing, GetAvailableColumns.ToArray(columnIndex))
        End Function


        Private _DatabaseProvider As App.Core.Database.IDatabaseProvider
        Private Property DatabaseProvider As App.Core.Database.IDatabaseProvider
            Get
                Return _DatabaseProvider
            End Get
            Set(value As App.Core.Database.IDatabaseProvider)
                ' The previous provider is disposed before it is replaced, so assigning Nothing
                ' simply closes the current one.
                Call _DatabaseProvider?.Dispose()
                _DatabaseProvider = value
            End Set
        End Property

        Public ReadOnly Property Manager As UndoRedo.UndoRedoManager
            Get
                Return _urManager
            End Get
        End Property

        Private _availableColumnCache As TableColumnNameCollection

        Private _tableName As String
        Public Function GetConnectionNames() As IEnumerable(Of String)
            Return Context.Config.DbConnectionStrings.Keys
        End Function
        Public Function GetConnecitonString(connName As String) As String
            Return Context.Config.DbConnectionStrings(connName)
        End Function
        Public Sub AddOrUpdateConnection(name As String, connectionString As String)
            Context.Config.DbConnectionStrings(name) = connectionString
        End Sub
        Public Sub DeleteConnection(name As String)
            Call Context.Config.DbConnectionStrings.Remove(name)
        End Sub
        ''' <summary>
        ''' Returns the failure instead of throwing; Nothing means tables could be listed. Uses a
        ''' temporary provider that is disposed, and the wizard's own provider is not touched.
        ''' </summary>
        Public Function TestConnection(connectionString) As Exception
            Try
                Using db = New App.Core.Database.MySqlDatabaseProvider(connectionString)
                    db.GetAvailableTables()
                End Using
                Return Nothing
            Catch ex As Exception
                Return ex
            End Try
        End Function

        Public Sub SetConnectionString(connName As String)
            Dim connString = Context.Config.DbConnectionStrings(connName)
            ' The setter disposes the old provider. The column cache is cleared because its names
            ' came from the previous connection.
            DatabaseProvider = New App.Core.Database.MySqlDatabaseProvider(connString)
            _availableColumnCache = Nothing
            If ConnectionName <> connName Then
                ConnectionName = connName
            End If
        End Sub
        Public Function GetAvailableTables() As IEnumerable(Of String)
            ' The list is materialized into an array before it is returned.
            Return DatabaseProvider.GetAvailableTables.ToArray
        End Function
        Public Function GetAvailableColumns() As IEnumerable(Of String) Implements ISetupFileForMappingTab.GetAvailableColumns
            Try
                If _availableColumnCache Is Nothing Then
                    ' Column names come from the schema of an empty table for TableName. They are
                    ' loaded once and reused until SetConnectionString or a TableName change
                    ' clears the cache.
                    _availableColumnCache = DatabaseProvider.GetEmptyDataTable(TableName).Columns.OfType(Of DataColumn).Select(Function(x) x.ColumnName).ToArray
                End If
                Return _availableColumnCache
            Catch ex As Exception When MappingPageVisible
                Context.Interactions.InformUser($"Beim Zugriff auf die Spalten der Tabelle ist der folgene Fehler aufgetreten:{vbNewLine}{vbNewLine}{ex.Message}{vbNewLine}{vbNewLine}Das Setup wird beendet.", App.Common.Interactions.NotificationLevel.ERROR)
                AbortSetup()
                Return {}
            End Try
        End Function

        Public Sub CloseConnection()
            ' Setting TableName to Nothing clears the column cache; the provider stays open.
            ConnectionName = Nothing
            TableName = Nothing
            ' The form's settings and every control's column name are cleared immediately rather
            ' than at CompleteSetup.
            Context.Formular.DatabaseProperties = App.Core.DataModel.DatabaseProperties.Empty
            For Each sc In Context.Formular.SelControls
                sc.DataColumnName = ""
            Next
        End Sub

    End Class

End Namespace
