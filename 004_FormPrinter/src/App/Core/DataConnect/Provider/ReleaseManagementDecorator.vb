' Wraps one factory-cached provider for one use: every data and formatting member forwards
' unchanged to the wrapped provider, and only Dispose adds behaviour. ProviderFactory hands out a
' new wrapper each time it raises a provider's use count. Disposing the wrapper passes it back to
' ProviderFactory.Instance.ReleaseProvider, which lowers the count or, at the last use, disposes
' the cached provider and removes it from the cache. Callers therefore dispose each wrapper
' exactly once, as WriteSampleTableToProvider does with Using.
Imports FormPrinter.App.Common

Namespace App.Core.DataConnect.Provider
    Friend Class ReleaseManagementDecorator
        Implements IDataProvider

        ''' <summary>
        ''' The cached provider as the factory stores it, already wrapped in BufferDecorator over
        ''' ErrorHandlerDecorator; several wrappers may share it.
        ''' </summary>
        Private ReadOnly inner As IDataProvider
        Private disposedValue As Boolean

        Public Sub New(inner As IDataProvider)
            If inner Is Nothing Then
                Throw New ArgumentNullException("inner")
            End If
            Me.inner = inner
        End Sub

        Public ReadOnly Property ProviderInfo As ProviderType Implements IDataProvider.ProviderInfo
            Get
                Return inner.ProviderInfo
            End Get
        End Property

        ''' <summary>
        ''' The factory matches this wrapper to its cache entry by this forwarded Id, so
        ''' ReleaseProvider finds the shared provider's use count through any wrapper of it.
        ''' </summary>
        Public ReadOnly Property Id As Integer Implements IDataConenctConnectionProperties.Id
            Get
                Return inner.Id
            End Get
        End Property

        Public ReadOnly Property WorkbookPath As String Implements IDataProvider.WorkbookPath
            Get
                Return inner.WorkbookPath
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements IDataConenctConnectionProperties.IsReadOnly
            Get
                Return inner.IsReadOnly
            End Get
        End Property

        Public Property WorkbookVisible As Boolean Implements IDataProvider.WorkbookVisible
            Get
                Return inner.WorkbookVisible
            End Get
            Set
                inner.WorkbookVisible = Value
            End Set
        End Property

        Public ReadOnly Property IsConnected As Boolean Implements IDataConenctConnectionProperties.IsConnected
            Get
                Return inner.IsConnected
            End Get
        End Property

        Public Sub Save() Implements IDataProvider.Save
            inner.Save()
        End Sub

        Public Sub Reconnect() Implements IDataProvider.Reconnect
            inner.Reconnect()
        End Sub

        Public Function TryExecuteMacro(macroName As String, ParamArray parameters() As Object) As Boolean _
            Implements IDataProvider.TryExecuteMacro
            ' The parameters array is passed on as a whole, so the wrapped provider receives the
            ' same arguments.
            Return inner.TryExecuteMacro(macroName, parameters)
        End Function

        Public Function GetText(range As TableCellRange, Optional abortByEmtyNotMergedCell As Boolean = False) _
            As IEnumerable(Of String) _
            Implements IDataProvider.GetText
            Return inner.GetText(range, abortByEmtyNotMergedCell)
        End Function

        Public Function GetValue(range As TableCellRange, Optional abortByEmty As Boolean = False) As IEnumerable(Of String) _
            Implements IDataProvider.GetValue
            Return inner.GetValue(range, abortByEmty)
        End Function

        Public Function HasFormula(cell As TableCell) As Boolean Implements IDataProvider.HasFormula
            Return inner.HasFormula(cell)
        End Function

        Public Sub SetValue(cell As TableCell, value As String) Implements IDataProvider.SetValue
            inner.SetValue(cell, value)
        End Sub

        Public Sub InsertRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.InsertRow
            inner.InsertRow(workSheet, rowIndex)
        End Sub

        Public Sub DeleteRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.DeleteRow
            inner.DeleteRow(workSheet, rowIndex)
        End Sub

        Public Sub SetTextAlign(range As TableCellRange, hAlign As HorizontalAlignment) _
            Implements IDataProvider.SetTextAlign
            inner.SetTextAlign(range, hAlign)
        End Sub

        Public Sub SetBold(range As TableCellRange, value As Boolean) Implements IDataProvider.SetBold
            inner.SetBold(range, value)
        End Sub

        Public Sub SetBorder(range As TableCellRange, border As Borders, borderWeight As BorderWeights,
                             lineStyle As LineStyles) Implements IDataProvider.SetBorder
            inner.SetBorder(range, border, borderWeight, lineStyle)
        End Sub

        Public Sub SetUnderlineStyle(range As TableCellRange, underlineStyle As UnderlineStyles) _
            Implements IDataProvider.SetUnderlineStyle
            inner.SetUnderlineStyle(range, underlineStyle)
        End Sub

        Public Function GetWorksheets() As IEnumerable(Of String) Implements IDataConenctConnectionProperties.GetWorksheets
            Return inner.GetWorksheets
        End Function

        Public Sub BringToFront() Implements IDataConenctConnectionProperties.BringToFront
            inner.BringToFront()
        End Sub

        Protected Sub Dispose(disposing As Boolean)
            ' The flag makes repeated Dispose calls release only once, because each wrapper stands
            ' for exactly one use-count increment. For example, two resolves of the same path give
            ' a count of 2; the first wrapper's Dispose lowers it to 1, and the second's disposes
            ' the provider.
            If Not disposedValue Then
                If disposing Then
                    ' If the factory has already been disposed, its Cache property throws
                    ' ObjectDisposedException here, and the flag below is then not set.
                    ProviderFactory.Instance.ReleaseProvider(Me)
                End If
            End If
            ' Set also when called with disposing False, in which case nothing is released.
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Releases first, then suppresses finalization, following the standard dispose
            ' pattern.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
