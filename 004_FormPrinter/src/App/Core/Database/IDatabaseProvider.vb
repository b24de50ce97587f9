' Table-based database access through ADO.NET DataTable and DataRow. It lists tables, returns an
' empty table, and searches by keywords up to a row limit. It also adds or updates a row, deletes
' a row and fetches a row by id. Implementations are disposable.
Imports System.Data

Namespace App.Core.Database
  Public Interface IDatabaseProvider
    Inherits IDisposable

    Function GetAvailableTables() As IEnumerable(Of String)

    Function GetEmptyDataTable(tablename As String) As DataTable

    Function FindRows(tablename As String, keywords As IEnumerable(Of String), rowLimit As Integer) As DataTable

    Function AddOrUpdate(tablename As String, datarow As DataRow) As DataRow

    Sub Delete(tablename As String, datarow As DataRow)

    Function GetById(tablename As String, id As Object) As DataRow

  End Interface
End Namespace
