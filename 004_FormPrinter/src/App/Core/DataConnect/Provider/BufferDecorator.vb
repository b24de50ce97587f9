' Wraps another IDataProvider and remembers its reads. GetText, GetValue and HasFormula results
' are stored in one dictionary, keyed by call kind, flag and address, and a repeated identical
' call returns the stored result without reaching the inner provider. The whole dictionary is
' emptied before passing on any call that writes a cell, inserts or deletes a row, runs a macro,
' reconnects, brings the window forward, changes visibility or disposes, so the next read goes to
' the inner provider again. The remaining members forward unchanged.
Namespace App.Core.DataConnect.Provider
    ''' <summary>
    ''' Lesepuffer vor einem Provider: Texte, Werte und Formel-Abfragen werden je Bereich gemerkt,
    ''' bis etwas geschrieben, eingefügt, gelöscht, neu verbunden oder die Arbeitsmappe dem Benutzer
    ''' gezeigt wird (dann kann er selbst ändern).
    ''' </summary>
    Friend Class BufferDecorator
        Implements IDataProvider

        ''' <summary>
        ''' Receives every call. Dispose disposes it as well, so the decorator takes over its
        ''' lifetime.
        ''' </summary>
        Private ReadOnly inner As IDataProvider
        ''' <summary>
        ''' Keys look like "T" or "V" plus the abort flag and the range text, or "F:" plus the cell
        ''' text. Values are materialized string arrays or boxed Booleans.
        ''' </summary>
        Private ReadOnly buffer As New Dictionary(Of String, Object)

        Public Sub New(inner As IDataProvider)
            ' Rejecting Nothing here lets every member use inner without a check.
            If inner Is Nothing Then Throw New ArgumentNullException("inner")
            Me.inner = inner
        End Sub

        ''' <summary>
        ''' Returns the stored entry for key, or calls read once and stores its result, even when
        ''' that result is Nothing. Example: GetValue(r) twice with the same range and flag builds
        ''' the key "VFalse:" plus the range text both times, so the second call does no inner read.
        ''' The DirectCast back to T holds because each key prefix is used with one result type.
        ''' </summary>
        Private Function Buffered(Of T)(key As String, read As Func(Of T)) As T
            Dim result As Object = Nothing
            If Not buffer.TryGetValue(key, result) Then
                result = read()
                buffer(key) = result
            End If
            Return DirectCast(result, T)
        End Function

        Private Sub ClearBuffer()
            buffer.Clear()
        End Sub

        Public ReadOnly Property Id As Integer Implements IDataConenctConnectionProperties.Id
            Get
                Return inner.Id
            End Get
        End Property

        Public ReadOnly Property ProviderInfo As ProviderType Implements IDataProvider.ProviderInfo
            Get
                Return inner.ProviderInfo
            End Get
        End Property

        Public ReadOnly Property WorkbookPath As String Implements IDataConenctConnectionProperties.WorkbookPath
            Get
                Return inner.WorkbookPath
            End Get
        End Property

        Public Property WorkbookVisible As Boolean Implements IDataConenctConnectionProperties.WorkbookVisible
            Get
                Return inner.WorkbookVisible
            End Get
            Set(value As Boolean)
                ' Cleared before the change: once the workbook is shown, the user can edit cells,
                ' so earlier reads may no longer match.
                ClearBuffer()
                inner.WorkbookVisible = value
            End Set
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements IDataConenctConnectionProperties.IsReadOnly
            Get
                Return inner.IsReadOnly
            End Get
        End Property

        Public ReadOnly Property IsConnected As Boolean Implements IDataConenctConnectionProperties.IsConnected
            Get
                Return inner.IsConnected
            End Get
        End Property

        Public Function GetWorksheets() As IEnumerable(Of String) Implements IDataConenctConnectionProperties.GetWorksheets
            Return inner.GetWorksheets()
        End Function

        Public Sub BringToFront() Implements IDataConenctConnectionProperties.BringToFront
            ' Bringing the window forward hands the workbook to the user, who may change cells, so
            ' the cached reads are dropped.
            ClearBuffer()
            inner.BringToFront()
        End Sub

        Public Sub Save() Implements IDataProvider.Save
            inner.Save()
        End Sub

        Public Sub Reconnect() Implements IDataProvider.Reconnect
            ' Reads made through the old connection are not kept across the reopen.
            ClearBuffer()
            inner.Reconnect()
        End Sub

        Public Function TryExecuteMacro(macroName As String, ParamArray parameters() As Object) As Boolean Implements IDataProvider.TryExecuteMacro
            ' A macro may change any cell.
            ClearBuffer()
            Return inner.TryExecuteMacro(macroName, parameters)
        End Function

        Public Function GetText(range As TableCellRange, Optional abortByEmtyNotMergedCell As Boolean = False) As IEnumerable(Of String) Implements IDataProvider.GetText
            ' ToArray fixes the sequence before it is cached, so the cached result can be
            ' enumerated repeatedly. The flag is part of the key because an aborting read can
            ' return fewer entries than a full read of the same range.
            Return Buffered($"T{abortByEmtyNotMergedCell}:{range}", Function() inner.GetText(range, abortByEmtyNotMergedCell).ToArray())
        End Function

        Public Function GetValue(range As TableCellRange, Optional abortByEmty As Boolean = False) As IEnumerable(Of String) Implements IDataProvider.GetValue
            ' The "V" prefix keeps values apart from GetText for the same range, since the
            ' formatted text and the value of a cell can differ.
            Return Buffered($"V{abortByEmty}:{range}", Function() inner.GetValue(range, abortByEmty).ToArray())
        End Function

        Public Function HasFormula(cell As TableCell) As Boolean Implements IDataProvider.HasFormula
            ' The Boolean is boxed into the cache and unboxed by the DirectCast in Buffered.
            Return Buffered($"F:{cell}", Function() inner.HasFormula(cell))
        End Function

        Public Sub SetValue(cell As TableCell, value As String) Implements IDataProvider.SetValue
            ' The whole cache is dropped, not just this cell, because a write can change formula
            ' results in other cells.
            ClearBuffer()
            inner.SetValue(cell, value)
        End Sub

        Public Sub InsertRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.InsertRow
            ' Inserting or deleting a row shifts the cells below it, so every cached address may
            ' now hold other content.
            ClearBuffer()
            inner.InsertRow(workSheet, rowIndex)
        End Sub

        Public Sub DeleteRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.DeleteRow
            ClearBuffer()
            inner.DeleteRow(workSheet, rowIndex)
        End Sub

        Public Sub SetTextAlign(range As TableCellRange, hAlign As HorizontalAlignment) Implements IDataProvider.SetTextAlign
            inner.SetTextAlign(range, hAlign)
        End Sub

        Public Sub SetBold(range As TableCellRange, value As Boolean) Implements IDataProvider.SetBold
            inner.SetBold(range, value)
        End Sub

        Public Sub SetBorder(range As TableCellRange, border As Borders, borderWeight As BorderWeights, lineStyle As LineStyles) Implements IDataProvider.SetBorder
            inner.SetBorder(range, border, borderWeight, lineStyle)
        End Sub

        Public Sub SetUnderlineStyle(range As TableCellRange, underlineStyle As UnderlineStyles) Implements IDataProvider.SetUnderlineStyle
            inner.SetUnderlineStyle(range, underlineStyle)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Cleared before the inner provider is disposed, so no cached reads outlive the
            ' connection.
            ClearBuffer()
            inner.Dispose()
        End Sub
    End Class
End Namespace
