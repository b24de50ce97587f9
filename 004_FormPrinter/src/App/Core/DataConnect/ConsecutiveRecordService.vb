' Builds a series of numbered static records from one table record. Each record reads its data
' row, and the provider's update macro then runs before the next read, so each copy holds the
' values the macro produced. Every read uses the same range, which starts at the seed row cell and
' spans the configured column count. A macro that cannot be run stops the whole series with a
' DataConnectException.
Imports FormPrinter.App.Core.DataConnect.Provider

Namespace App.Core.DataConnect
Public Class ConsecutiveRecordService
    Private ReadOnly _dataProvider As IDataProvider
    Private ReadOnly _dataColumnCount As Integer

    ''' <summary>
    ''' The macro must exist in the provider under exactly this name, and it receives the seed row
    ''' number as text.
    ''' </summary>
    Public Const UpateMacroName As String = "FormPrinter_Seriendruck_Update"

    Public Sub New(dataProvider As IDataProvider, dataColumnCount As Integer)
        _dataProvider = dataProvider
        _dataColumnCount = dataColumnCount
    End Sub

    ''' <summary>
    ''' Produces records titled #1 through #count, and a count of zero or less gives an empty list
    ''' with no macro call. The macro also runs after the final record, so it runs count times in
    ''' all.
    ''' </summary>
    Public Function CreateCosecutiveRecords(originalRecord As ITableRecord, count As Integer) As IEnumerable(Of IRecord)
        Dim result = New List(Of IRecord)

        For i As Integer = 1 To count
            Dim newRecord = CreateConsecutiveStaticRecord(originalRecord, i)
            result.Add(newRecord)

            CallUpdateMacro(originalRecord)
        Next
        Return result
    End Function

    Private Sub CallUpdateMacro(seedRecord As ITableRecord)
        ' A False result is turned into an exception instead of being ignored, so the series never
        ' continues with stale data.
        Dim executed = _dataProvider.TryExecuteMacro(UpateMacroName, seedRecord.SeedRowCell.Row.ToString())
        If (Not executed) Then
            Throw New DataConnectException($"Das Aktualisierungsmakro ""{UpateMacroName}"" existiert nicht oder ist nicht zugreifbar", DataConnectErrorCode.MacroNotCallable)
        End If
    End Sub

    Private Function CreateConsecutiveStaticRecord(seedRecord As ITableRecord, consecutiveNumber As Integer) As ConsecutiveStaticRecord
        ' ToArray takes the values now, before the next macro call can change the source.
        Dim data = GetDataFromProvider(seedRecord).ToArray()
        Dim title = GetTitle(seedRecord, consecutiveNumber)
        Return New ConsecutiveStaticRecord(seedRecord, title, data)
    End Function

    Private Shared Function GetTitle(seedRecord As ITableRecord, i As Integer) As String
        ' For example, the title "Order" with number 3 gives "Order#3".
        Return $"{seedRecord.Title}#{i}"
    End Function

    Private Function GetDataFromProvider(seedRecord As ITableRecord) As IEnumerable(Of String)
        Dim cellInSeedRecord = seedRecord.SeedRowCell
        ' Subtracting one makes the range inclusive: with 4 data columns and the seed cell in
        ' column B, the range runs from B to E.
        Dim lastCellInNewRecord = cellInSeedRecord.AddColumns(_dataColumnCount - 1)
        Dim rangeOfRecord = New TableCellRange(cellInSeedRecord, lastCellInNewRecord)

        Dim data = _dataProvider.GetText(rangeOfRecord, False)

        Return data
    End Function
End Class
End Namespace
