' Serves the database provider operations through ODBC with MySQL syntax. Each public operation
' opens its own connection, runs SQL assembled from the table name and the table's column
' metadata, and fills a DataTable through an OdbcDataAdapter. Column metadata comes from an empty
' SELECT and is cached per table name. FindRows and the insert/update/delete adapter both read
' that cache, and _typeMap turns each column's CLR type into the DbType of its parameter. Every
' parameter is a positional "?" placeholder, so the order in which parameters are added must match
' their order in the SQL text.
Imports System.Data.Odbc

Namespace App.Core.Database
    Public Class MySqlDatabaseProvider : Implements IDatabaseProvider

        Public Const ProviderId As Integer = 100

#Region "Felder"

        Private ReadOnly _connectionString As String

        ''' <summary>
        ''' Nullable types map to the same DbType as their base type. Any column type not listed
        ''' here, such as TimeSpan, makes AddColumnParametersToCommand throw.
        ''' </summary>
        Private ReadOnly _typeMap As New Dictionary(Of Type, DbType)

        ''' <summary>
        ''' Keyed by the table name exactly as passed, using the default case-sensitive comparer.
        ''' Entries never expire, so a change to a table's columns after its first use is not seen
        ''' by this instance.
        ''' </summary>
        Private ReadOnly _columnCache As Dictionary(Of String, IReadOnlyCollection(Of DataColumn)) = New Dictionary(Of String, IReadOnlyCollection(Of DataColumn))

#End Region

#Region "Konstruktor"

        ''' <summary>
        ''' Only stores the connection string; no connection is opened until an operation runs.
        ''' </summary>
        Sub New(connectionString As String)
            Me._connectionString = connectionString

            _typeMap(GetType(Byte)) = DbType.Byte
            _typeMap(GetType(SByte)) = DbType.SByte
            _typeMap(GetType(Short)) = DbType.Int16
            _typeMap(GetType(UShort)) = DbType.UInt16
            _typeMap(GetType(Integer)) = DbType.Int32
            _typeMap(GetType(UInteger)) = DbType.UInt32
            _typeMap(GetType(Long)) = DbType.Int64
            _typeMap(GetType(ULong)) = DbType.UInt64
            _typeMap(GetType(Single)) = DbType.[Single]
            _typeMap(GetType(Double)) = DbType.Double
            _typeMap(GetType(Decimal)) = DbType.[Decimal]
            _typeMap(GetType(Boolean)) = DbType.[Boolean]
            _typeMap(GetType(String)) = DbType.String
            _typeMap(GetType(Char)) = DbType.StringFixedLength
            _typeMap(GetType(Guid)) = DbType.Guid
            _typeMap(GetType(DateTime)) = DbType.DateTime
            _typeMap(GetType(DateTimeOffset)) = DbType.DateTimeOffset
            _typeMap(GetType(Byte())) = DbType.Binary
            _typeMap(GetType(Byte?)) = DbType.Byte
            _typeMap(GetType(SByte?)) = DbType.SByte
            _typeMap(GetType(Int16?)) = DbType.Int16
            _typeMap(GetType(UInt16?)) = DbType.UInt16
            _typeMap(GetType(Int32?)) = DbType.Int32
            _typeMap(GetType(UInt32?)) = DbType.UInt32
            _typeMap(GetType(Int64?)) = DbType.Int64
            _typeMap(GetType(UInt64?)) = DbType.UInt64
            _typeMap(GetType(Single?)) = DbType.[Single]
            _typeMap(GetType(Double?)) = DbType.Double
            _typeMap(GetType(Decimal?)) = DbType.[Decimal]
            _typeMap(GetType(Boolean?)) = DbType.[Boolean]
            _typeMap(GetType(Char?)) = DbType.StringFixedLength
            _typeMap(GetType(Guid?)) = DbType.Guid
            _typeMap(GetType(DateTime?)) = DbType.DateTime
            _typeMap(GetType(DateTimeOffset?)) = DbType.DateTimeOffset
        End Sub

#End Region

#Region "Methoden"

#Region "Select-Befehle"

        Public Function GetAvailableTables() As IEnumerable(Of String) Implements IDatabaseProvider.GetAvailableTables
            Using connection As OdbcConnection = OpenConnection()
                Try
                    ' OfType(Of String) drops DBNull entries from the TABLE_NAME column.
                    Return connection.GetSchema("Tables").AsEnumerable().Select(Function(x) x("TABLE_NAME")).OfType(Of String).ToArray()
                Catch ex As ArgumentNullException
                    ' Mono's System.Data lacks the ODBC metadata that GetSchema reads; the tables
                    ' are then listed by the server.
                    Return ExecuteSelectStatement(New OdbcCommand("SHOW TABLES", connection)).AsEnumerable().Select(Function(x) x(0)).OfType(Of String).ToArray()
                End Try
            End Using
        End Function

        Public Function GetEmptyDataTable(tablename As String) As DataTable Implements IDatabaseProvider.GetEmptyDataTable
            Using connection As OdbcConnection = OpenConnection()
                ' The condition matches no rows, but Fill still creates the columns with their
                ' names and CLR types; GetColumnsCached relies on this.
                Dim command As New OdbcCommand(String.Format("SELECT * FROM {0} WHERE 0 = 1", tablename), connection)
                Return ExecuteSelectStatement(command)
            End Using
        End Function

        ''' <summary>
        ''' Runs the given statement text unchanged and returns every row it produces.
        ''' </summary>
        Public Function ExecuteSelect(selectStatement As String) As DataTable
            Using connection As OdbcConnection = OpenConnection()
                Dim command As New OdbcCommand(selectStatement, connection)
                Return ExecuteSelectStatement(command)
            End Using
        End Function

        Public Function GetById(tablename As String, id As Object) As DataRow Implements IDatabaseProvider.GetById
            Using connection As OdbcConnection = OpenConnection()
                ' Two rows are enough to detect a duplicate ID without reading more. The id is
                ' bound as its string form.
                Dim command As New OdbcCommand(String.Format("SELECT * FROM {0} WHERE ID = ? LIMIT {1}", tablename, 2), connection)
                command.Parameters.AddWithValue("ID", id.ToString())
                Dim data As DataTable = ExecuteSelectStatement(command)

                If data.Rows.Count > 1 Then Throw New InvalidOperationException("Der Datensatz konnte nicht eindeutig identifiziert werden")
                If data.Rows.Count = 1 Then Return data.Rows(0)
                Return Nothing
            End Using
        End Function

        ''' <summary>
        ''' Each keyword must appear in at least one string column: columns are OR-ed and keywords
        ''' are AND-ed. With keywords {"ab","cd"} and string columns Name and City, the WHERE clause
        ''' is (Name LIKE ? OR City LIKE ?) AND (Name LIKE ? OR City LIKE ?), with the parameters
        ''' %ab%, %ab%, %cd%, %cd%.
        ''' </summary>
        Public Function FindRows(tablename As String, keywords As IEnumerable(Of String), rowLimit As Integer) As DataTable Implements IDatabaseProvider.FindRows
            Dim columns = GetColumnsCached(tablename)

            Dim stringColumns = columns.Where(Function(x) x.DataType Is GetType(String)).ToArray()

            Dim where As New List(Of String)
            Dim parameterValues As New List(Of String)

            For Each keyword As String In keywords
                Dim cur_keyword = keyword 'Closure beachten
                ' If the table has no string columns, any keyword turns into 1=0, so the result is
                ' empty.
                where.Add(If(stringColumns.Any(), "(" & String.Join(" OR ", stringColumns.Select(Function(x) String.Format("{0} LIKE ?", x.ColumnName))) & ")", "1=0"))
                ' One value is added per string column, which keeps the parameter count equal to
                ' the number of placeholders.
                parameterValues.AddRange(stringColumns.Select(Function(x) "%" & cur_keyword & "%"))
            Next
            ' With no keywords the filter is 1=1, so the first rowLimit rows are returned.
            If Not where.Any() Then where.Add("1=1")

            Dim concatWhere = String.Join(" AND ", where)

            Dim result As DataTable

            Using connection As OdbcConnection = OpenConnection()
                Dim command As New OdbcCommand(String.Format("SELECT * FROM {0} WHERE {1} LIMIT {2}", tablename, concatWhere, rowLimit), connection)
                For Each value In parameterValues
                    ' All parameters share one name; ODBC binds "?" placeholders by position, so
                    ' only the order of the additions matters.
                    command.Parameters.AddWithValue("keyword", value)
                Next
                result = ExecuteSelectStatement(command)
            End Using

            Return result
        End Function

#End Region

#Region "Insert/Update/Delete-Befehle"

        Function AddOrUpdate(tablename As String, datarow As DataRow) As DataRow Implements IDatabaseProvider.AddOrUpdate
            ' An unchanged row is returned as-is, without opening a connection.
            If datarow.RowState = DataRowState.Unchanged Then Return datarow

            Using connection = OpenConnection()
                ' This is read before Update because a successful Update accepts the changes and
                ' resets RowState to Unchanged.
                Dim isInsert As Boolean = datarow.RowState = DataRowState.Added

                Dim da = Me.CreateCreateUpdateDeleteOdbcDataAdapter(tablename, connection)
                da.Update(New DataRow() {datarow})

                ' LAST_INSERT_ID is tracked per connection in MySQL, so it must run on the same
                ' connection that performed the insert.
                Dim last_id_command As New OdbcCommand("SELECT LAST_INSERT_ID()", connection)
                ' After an update the key is taken from the row's own ID column, and CInt requires
                ' a value that converts to an integer.
                Dim last_id = CInt(If(isInsert, last_id_command.ExecuteScalar(), datarow("ID")))

                Dim load_command As New OdbcCommand(String.Format("SELECT * FROM {0} WHERE ID = {1}", tablename, last_id), connection)
                ' The row is reloaded so the caller receives the stored values. Rows(0) throws if
                ' the reload finds nothing.
                Return ExecuteSelectStatement(load_command).Rows(0)
            End Using
        End Function

        Public Sub Delete(tablename As String, datarow As DataRow) Implements IDatabaseProvider.Delete
            Using connection = OpenConnection()
                Dim da = Me.CreateCreateUpdateDeleteOdbcDataAdapter(tablename, connection)
                ' Marking the row deleted is what makes the adapter run DeleteCommand for it.
                datarow.Delete()
                da.Update(New DataRow() {datarow})
            End Using
        End Sub

#End Region

#Region "Hilfsmethoden"

        ''' <summary>
        ''' The caller owns the returned open connection; every use here wraps it in Using.
        ''' </summary>
        Private Function OpenConnection() As OdbcConnection
            Dim connection As New OdbcConnection(_connectionString)
            connection.Open()
            Return connection
        End Function

#End Region

#Region "Datenabfrage"

        ''' <summary>
        ''' Fill leaves an already open connection open, so later commands on the same connection,
        ''' as in AddOrUpdate, still work.
        ''' </summary>
        Private Shared Function ExecuteSelectStatement(command As OdbcCommand) As DataTable
            Dim result As New DataTable

            Dim da As New OdbcDataAdapter With {
                .SelectCommand = command
            }
            da.Fill(result)

            Return result
        End Function

        ''' <summary>
        ''' The first call for a table runs an empty SELECT; later calls are served from the cache.
        ''' </summary>
        Private Function GetColumnsCached(tablename As String) As IReadOnlyCollection(Of DataColumn)
            If Not _columnCache.ContainsKey(tablename) Then
                _columnCache(tablename) = GetEmptyDataTable(tablename).Columns.OfType(Of DataColumn).ToArray()
            End If

            Return _columnCache(tablename)
        End Function

#End Region


#Region "Weitere Hilfsmethoden"

        ''' <summary>
        ''' The key column is found case-insensitively ("ID", "Id" or "id"), and First throws if the
        ''' table has none. For columns ID, Name and City this builds INSERT INTO t (Name,City)
        ''' VALUES (?,?), UPDATE t SET Name = ?,City = ? WHERE ID = ?, and DELETE FROM t WHERE ID =
        ''' ?.
        ''' </summary>
        Private Function CreateCreateUpdateDeleteOdbcDataAdapter(tablename As String, connection As OdbcConnection) As OdbcDataAdapter
            Dim columns = GetColumnsCached(tablename)

            Dim id_column = columns.First(Function(x) x.ColumnName.ToLower() = "id")
            Dim columns_without_id = columns.Where(Function(x) x IsNot id_column).ToArray()

            Dim da As New OdbcDataAdapter

            'Insert
            Dim insertCommand As New OdbcCommand(
                String.Format(
                    "INSERT INTO {0} ({1}) VALUES ({2})",
                    tablename,
                    String.Join(",", columns_without_id.Select(Function(x) x.ColumnName)),
                    String.Join(",", columns_without_id.Select(Function(x) "?"))
                ), connection)

            ' The key column is omitted from INSERT, so the statement never supplies an ID value.
            AddColumnParametersToCommand(insertCommand, columns_without_id)
            da.InsertCommand = insertCommand

            'Update
            Dim updateCommand As New OdbcCommand(
                String.Format(
                    "UPDATE {0} SET {1} WHERE ID = ?",
                    tablename,
                    String.Join(",", columns_without_id.Select(Function(x) x.ColumnName.ToString() & " =  ?"))
                ), connection)

            ' The key is appended last because its placeholder follows all the SET placeholders.
            AddColumnParametersToCommand(updateCommand, columns_without_id.Concat({id_column}))
            da.UpdateCommand = updateCommand

            'Delete 
            Dim deleteCommand As New OdbcCommand(
                String.Format(
                    "DELETE FROM {0} WHERE {1}",
                    tablename,
                    (id_column.ColumnName.ToString() & " =  ?")
                ), connection)

            AddColumnParametersToCommand(deleteCommand, {id_column})
            da.DeleteCommand = deleteCommand

            Return da
        End Function

        ''' <summary>
        ''' Used for all three commands despite the parameter name. SourceColumn lets the adapter
        ''' copy each value from the row being written. An unsupported column type throws here,
        ''' before any statement is sent.
        ''' </summary>
        Private Sub AddColumnParametersToCommand(insertCommand As OdbcCommand, columns As IEnumerable(Of DataColumn))
            For Each column As DataColumn In columns
                If Not _typeMap.ContainsKey(column.DataType) Then
                    Throw New InvalidOperationException(String.Format("Der Datentyp {0} wird nicht unterstüzt", column.DataType.Name))
                End If

                Dim parameter = New OdbcParameter With {
                    .ParameterName = column.ColumnName,
                    .SourceColumn = column.ColumnName,
                    .DbType = _typeMap(column.DataType)
                }

                insertCommand.Parameters.Add(parameter)
            Next
        End Sub
#End Region

#End Region

#Region "IDisposable Support"
        ''' <summary>
        ''' Nothing is held between calls, because every connection is opened and disposed inside a
        ''' single method.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
