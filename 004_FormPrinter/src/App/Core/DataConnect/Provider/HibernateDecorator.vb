' Wraps a provider so that its connection can be released and later opened again.
' HibernateConnection records the workbook path and id, then disposes the inner provider. Any
' later member that needs a live connection goes through Current, which reopens the workbook via
' ProviderFactory from that path. Id, WorkbookPath and IsConnected answer from the recorded state
' without waking, so inspecting a sleeping connection does not reopen the workbook. After Dispose,
' Current throws ObjectDisposedException and HibernateConnection does nothing.
Namespace App.Core.DataConnect.Provider
    ''' <summary>
    ''' Hält die Verbindung eines DataConnectManagers. Ein Manager, der nur noch in der Undo-Historie
    ''' liegt, gibt mit <see cref="HibernateConnection"/> seine Verbindung (und damit ggf. die
    ''' Arbeitsmappe) frei; <see cref="AwakeConnection"/> öffnet die Arbeitsmappe über ihren Pfad wieder.
    ''' </summary>
    Friend Class HibernateDecorator
        Implements IDataProvider

        ''' <summary>
        ''' Nothing while hibernated. IsHibernated is derived from this field.
        ''' </summary>
        Private inner As IDataProvider
        ''' <summary>
        ''' Taken from WorkbookPath on hibernation. For a workbook never saved it is empty or
        ''' Nothing, and AwakeConnection then refuses to reopen.
        ''' </summary>
        Private hibernatedPath As String
        ''' <summary>
        ''' Reported as Id while asleep. It is refreshed from the provider created on waking, whose
        ''' id may differ.
        ''' </summary>
        Private lastId As Integer
        Private disposedValue As Boolean

        Public Sub New(inner As IDataProvider)
            If inner Is Nothing Then Throw New ArgumentNullException("inner")
            Me.inner = inner
            Me.lastId = inner.Id
        End Sub

        Public ReadOnly Property IsHibernated As Boolean
            Get
                Return inner Is Nothing
            End Get
        End Property

        ''' <summary>
        ''' Gibt die Verbindung frei und merkt sich den Pfad der Arbeitsmappe
        ''' </summary>
        Public Sub HibernateConnection()
            If IsHibernated OrElse disposedValue Then Return
            ' Path and id are read before the inner provider is disposed, since disposing closes
            ' the workbook they describe.
            hibernatedPath = inner.WorkbookPath
            lastId = inner.Id
            inner.Dispose()
            inner = Nothing
        End Sub

        ''' <summary>
        ''' Stellt die Verbindung über den gemerkten Pfad wieder her
        ''' </summary>
        Public Sub AwakeConnection()
            If Not IsHibernated Then Return
            ' An unsaved workbook has no path to reopen; ExcelProvider, for instance, reports ""
            ' for it.
            If String.IsNullOrEmpty(hibernatedPath) Then
                Throw New DataConnectException("Die Arbeitsmappe wurde nie gespeichert und kann nicht wieder geöffnet werden", DataConnectErrorCode.DataSourceOpenException)
            End If
            ' ProviderFactory resolves and opens a new provider for the stored path, replacing the
            ' disposed one.
            inner = ProviderFactory.Instance.ResolveProvider(hibernatedPath)
            lastId = inner.Id
        End Sub

        ''' <summary>
        ''' Jeder Zugriff auf eine ruhende Verbindung weckt sie zuerst auf.
        ''' </summary>
        Private ReadOnly Property Current As IDataProvider
            Get
                ' Checked before waking, so a disposed decorator never reopens a workbook.
                If disposedValue Then Throw New ObjectDisposedException(NameOf(HibernateDecorator))
                ' Waking runs on each access, so callers receive a live provider. If the reopen
                ' throws, the member fails with that exception and the decorator stays hibernated.
                AwakeConnection()
                Return inner
            End Get
        End Property

        Public ReadOnly Property Id As Integer Implements IDataConenctConnectionProperties.Id
            Get
                ' Answers from the stored id without reopening the workbook.
                If IsHibernated Then Return lastId
                Return inner.Id
            End Get
        End Property

        Public ReadOnly Property ProviderInfo As ProviderType Implements IDataProvider.ProviderInfo
            Get
                Return Current.ProviderInfo
            End Get
        End Property

        Public ReadOnly Property WorkbookPath As String Implements IDataConenctConnectionProperties.WorkbookPath
            Get
                ' Answers from the stored path without reopening the workbook.
                If IsHibernated Then Return hibernatedPath
                Return inner.WorkbookPath
            End Get
        End Property

        Public Property WorkbookVisible As Boolean Implements IDataConenctConnectionProperties.WorkbookVisible
            Get
                Return Current.WorkbookVisible
            End Get
            Set(value As Boolean)
                Current.WorkbookVisible = value
            End Set
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements IDataConenctConnectionProperties.IsReadOnly
            Get
                Return Current.IsReadOnly
            End Get
        End Property

        Public ReadOnly Property IsConnected As Boolean Implements IDataConenctConnectionProperties.IsConnected
            Get
                ' A hibernated connection counts as not connected, and the check does not wake it.
                Return Not IsHibernated AndAlso inner.IsConnected
            End Get
        End Property

        Public Function GetWorksheets() As IEnumerable(Of String) Implements IDataConenctConnectionProperties.GetWorksheets
            Return Current.GetWorksheets()
        End Function

        Public Sub BringToFront() Implements IDataConenctConnectionProperties.BringToFront
            Current.BringToFront()
        End Sub

        Public Sub Save() Implements IDataProvider.Save
            Current.Save()
        End Sub

        Public Sub Reconnect() Implements IDataProvider.Reconnect
            Current.Reconnect()
        End Sub

        Public Function TryExecuteMacro(macroName As String, ParamArray parameters() As Object) As Boolean Implements IDataProvider.TryExecuteMacro
            Return Current.TryExecuteMacro(macroName, parameters)
        End Function

        Public Function GetText(range As TableCellRange, Optional abortByEmtyNotMergedCell As Boolean = False) As IEnumerable(Of String) Implements IDataProvider.GetText
            Return Current.GetText(range, abortByEmtyNotMergedCell)
        End Function

        Public Function GetValue(range As TableCellRange, Optional abortByEmty As Boolean = False) As IEnumerable(Of String) Implements IDataProvider.GetValue
            Return Current.GetValue(range, abortByEmty)
        End Function

        Public Function HasFormula(cell As TableCell) As Boolean Implements IDataProvider.HasFormula
            Return Current.HasFormula(cell)
        End Function

        Public Sub SetValue(cell As TableCell, value As String) Implements IDataProvider.SetValue
            Current.SetValue(cell, value)
        End Sub

        Public Sub InsertRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.InsertRow
            Current.InsertRow(workSheet, rowIndex)
        End Sub

        Public Sub DeleteRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.DeleteRow
            Current.DeleteRow(workSheet, rowIndex)
        End Sub

        Public Sub SetTextAlign(range As TableCellRange, hAlign As HorizontalAlignment) Implements IDataProvider.SetTextAlign
            Current.SetTextAlign(range, hAlign)
        End Sub

        Public Sub SetBold(range As TableCellRange, value As Boolean) Implements IDataProvider.SetBold
            Current.SetBold(range, value)
        End Sub

        Public Sub SetBorder(range As TableCellRange, border As Borders, borderWeight As BorderWeights, lineStyle As LineStyles) Implements IDataProvider.SetBorder
            Current.SetBorder(range, border, borderWeight, lineStyle)
        End Sub

        Public Sub SetUnderlineStyle(range As TableCellRange, underlineStyle As UnderlineStyles) Implements IDataProvider.SetUnderlineStyle
            Current.SetUnderlineStyle(range, underlineStyle)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' A hibernated decorator has already disposed its inner provider. The flag keeps a
            ' second Dispose from disposing inner again.
            If Not disposedValue AndAlso Not IsHibernated Then inner.Dispose()
            disposedValue = True
        End Sub
    End Class
End Namespace
