' Wraps another IDataProvider so that most calls go through a single retry path. On an unexpected
' exception, the path reconnects the inner provider, replays the unsaved writes, and retries the
' call once. SetValue, InsertRow and DeleteRow are recorded in a FIFO journal after the inner call
' succeeds, and Save empties the journal. Replay calls the same public write methods with
' journalWriteLock set, so replayed writes are not recorded a second time. ArgumentException and
' DataConnectException pass through untouched. Every other failure that survives the retry becomes
' a DataConnectException.
Imports System.Text
Imports FormPrinter.App.Common

Namespace App.Core.DataConnect.Provider

    Friend Class ErrorHandlerDecorator
        Implements IDataProvider


#Region "Fields"

        ''' <summary>
        ''' The wrapped provider. It is disposed together with this decorator when Dispose(True)
        ''' runs first.
        ''' </summary>
        Private ReadOnly inner As IDataProvider

        ''' <summary>
        ''' Writes since the last successful Save, oldest first. Order matters because inserting or
        ''' deleting a row shifts the indices that later entries refer to.
        ''' </summary>
        Private ReadOnly journal As New Queue(Of JournalItem)

        ''' <summary>
        ''' While True, SetJournalItem and ClearJournal do nothing. ReconstructJournal sets it
        ''' during replay.
        ''' </summary>
        Private journalWriteLock As Boolean = False

        ''' <summary>
        ''' Set by Dispose. Once it is set, every wrapped call throws InvalidOperationException
        ''' before reaching the inner provider.
        ''' </summary>
        Private disposedValue As Boolean

#End Region

        ''' <summary>
        ''' One recorded write. For SetValue, Args holds a TableCell and a String. For InsertRow and
        ''' DeleteRow, it holds a worksheet name and an Integer row index. ReconstructJournal reads
        ''' them back by position in that order.
        ''' </summary>
        Private NotInheritable Class JournalItem
            Public Enum Actions As Byte
                ' Kleinste Aktionsesnheit für die Aktionwarteschlagen einen aufzeichnen kann
                ' Generell gilt nur, dass durch die Verwendung der aufgezeichneten Methoden, die Prozesse wiederhergestellt werden können.
                ' Entweder daurch dass die Werte bereits bei DataConnect vorhanden sind oder solange noch nicht gecleart wurde
                ' Beim Clear werden die Aktionen, die automatisch wiederhergestellt werden können nicht aufgezeichnet
                SetValue = 0
                InsertRow = 1
                DeleteRow = 2
            End Enum

#Region "Fields"

            Public ReadOnly Property Action As Actions
            Public ReadOnly Property Args As Object()

#End Region


#Region "Constructor"

            ''' <summary>
            ''' The ParamArray array is stored as it is and becomes Args.
            ''' </summary>
            <DebuggerStepThrough>
            Public Sub New(action As Actions, ParamArray args() As Object)
                Me.Action = action
                Me.Args = args
            End Sub

#End Region

        End Class

#Region "Constructor"

        Public Sub New(inner As IDataProvider)
            If inner Is Nothing Then Throw New ArgumentNullException("inner")
            Me.inner = inner
        End Sub

#End Region


#Region "Properties"

        Public ReadOnly Property ProviderInfo As ProviderType Implements IDataProvider.ProviderInfo
            Get
                Return CType(WrapReconnectByError(Function() inner.ProviderInfo), ProviderType)
            End Get
        End Property

        Public ReadOnly Property Id As Integer Implements IDataProvider.Id
            Get
                ' Id is read directly, with no disposal check and no reconnect attempt.
                Return inner.Id
            End Get
        End Property

        Public ReadOnly Property WorkbookPath As String Implements IDataProvider.WorkbookPath
            Get
                Return CStr(WrapReconnectByError(Function() inner.WorkbookPath))
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements IDataProvider.IsReadOnly
            Get
                Return CBool(WrapReconnectByError(Function() inner.IsReadOnly))
            End Get
        End Property

        Public Property WorkbookVisible As Boolean Implements IDataProvider.WorkbookVisible
            Get
                Return CBool(WrapReconnectByError(Function() inner.WorkbookVisible))
            End Get
            Set(value As Boolean)
                WrapReconnectByError(Sub() inner.WorkbookVisible = value)
            End Set
        End Property

        Public ReadOnly Property IsConnected As Boolean Implements IDataProvider.IsConnected
            Get
                Try
                    ' The lambda throws when the inner provider reports no connection, which
                    ' pushes the call into the reconnect-and-replay path. If the check still fails
                    ' afterwards, or the decorator is disposed, the exception lands in the Catch
                    ' and the property reports False instead of throwing.
                    Return CBool(WrapReconnectByError(
                        Function()
                            If Not inner.IsConnected Then
                                Throw New InvalidOperationException("Die Verbindung sollte wiederhergestellt werden")
                            End If
                            Return True
                        End Function))
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

#End Region


#Region "Public Methods"
        Public Function GetWorksheets() As IEnumerable(Of String) Implements IDataProvider.GetWorksheets
            Return CType(WrapReconnectByError(Function() inner.GetWorksheets()), IEnumerable(Of String))
        End Function

        Public Sub BringToFront() Implements IDataProvider.BringToFront
            WrapReconnectByError(Sub() inner.BringToFront())
        End Sub

        Public Sub Save() Implements IDataProvider.Save
            ' The journal is cleared only after the inner Save returns. If Save throws, the
            ' recorded writes stay available for a later replay.
            WrapReconnectByError(Sub() inner.Save())
            ClearJournal()
        End Sub

        Public Sub Reconnect() Implements IDataProvider.Reconnect
            ' A direct Reconnect that succeeds does not replay the journal. Only the error path in
            ' WrapReconnectByError does that.
            WrapReconnectByError(Sub() inner.Reconnect())
        End Sub

        Public Function TryExecuteMacro(macroName As String, ParamArray parameters() As Object) As Boolean _
        Implements IDataProvider.TryExecuteMacro
            Return CType(WrapReconnectByError(Function() inner.TryExecuteMacro(macroName, parameters)), Boolean)
        End Function

        Public Function GetText(range As TableCellRange,
                                    Optional abortByEmtyNotMergedCell As Boolean = False) _
        As IEnumerable(Of String) Implements IDataProvider.GetText
            Return CType(WrapReconnectByError(Function() inner.GetText(range, abortByEmtyNotMergedCell)),
                     IEnumerable(Of String))
        End Function

        Public Function GetValue(range As TableCellRange, Optional abortByEmty As Boolean = False) As IEnumerable(Of String) _
        Implements IDataProvider.GetValue
            Return CType(WrapReconnectByError(Function() inner.GetValue(range, abortByEmty)), IEnumerable(Of String))
        End Function

        Public Function HasFormula(cell As TableCell) As Boolean Implements IDataProvider.HasFormula
            Return CType(WrapReconnectByError(Function() inner.HasFormula(cell)), Boolean)
        End Function

        Public Sub SetValue(cell As TableCell, value As String) Implements IDataProvider.SetValue
            ' Recording follows the inner call, so a write that ends in an exception is never
            ' journaled. If this call needed a reconnect, the older entries are replayed before
            ' the retry, and this write is then appended after them.
            WrapReconnectByError(Sub() inner.SetValue(cell, value))
            SetJournalItem _
            (New ErrorHandlerDecorator.JournalItem(ErrorHandlerDecorator.JournalItem.Actions.SetValue, cell, value))
        End Sub

        Public Sub InsertRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.InsertRow
            WrapReconnectByError(Sub() inner.InsertRow(workSheet, rowIndex))
            SetJournalItem _
            (New ErrorHandlerDecorator.JournalItem _
                (ErrorHandlerDecorator.JournalItem.Actions.InsertRow, workSheet, rowIndex))
        End Sub

        Public Sub DeleteRow(workSheet As String, rowIndex As Integer) Implements IDataProvider.DeleteRow
            WrapReconnectByError(Sub() inner.DeleteRow(workSheet, rowIndex))
            SetJournalItem _
            (New ErrorHandlerDecorator.JournalItem _
                (ErrorHandlerDecorator.JournalItem.Actions.DeleteRow, workSheet, rowIndex))
        End Sub

        Public Sub SetTextAlign(range As TableCellRange, hAlign As HorizontalAlignment) Implements IDataProvider.SetTextAlign
            WrapReconnectByError(Sub() inner.SetTextAlign(range, hAlign))
        End Sub

        Public Sub SetBold(range As TableCellRange, value As Boolean) Implements IDataProvider.SetBold
            WrapReconnectByError(Sub() inner.SetBold(range, value))
        End Sub

        Public Sub SetBorder(range As TableCellRange,
                                border As Borders,
                                borderWeight As BorderWeights,
                                lineStyle As LineStyles) Implements IDataProvider.SetBorder
            WrapReconnectByError(Sub() inner.SetBorder(range, border, borderWeight, lineStyle))
        End Sub

        Public Sub SetUnderlineStyle(range As TableCellRange, underlineStyle As UnderlineStyles) _
        Implements IDataProvider.SetUnderlineStyle
            WrapReconnectByError(Sub() inner.SetUnderlineStyle(range, underlineStyle))
        End Sub
#End Region


#Region "Protected Methods"

        ''' <summary>
        ''' Skipped during replay so that a replayed call can never wipe the journal it is
        ''' iterating.
        ''' </summary>
        Private Sub ClearJournal()
            If journalWriteLock Then
                Return
            End If

            journal.Clear()
        End Sub

        ''' <summary>
        ''' Skipped during replay. Enqueueing while ReconstructJournal enumerates the queue would
        ''' invalidate its enumerator and throw InvalidOperationException.
        ''' </summary>
        Private Sub SetJournalItem(item As JournalItem)
            If journalWriteLock Then
                Return
            End If

            journal.Enqueue(item)
        End Sub

        ''' <summary>
        ''' Walks the queue without dequeuing, so the entries survive for any later replay until
        ''' Save clears them. Each entry goes through the public write methods and therefore through
        ''' WrapReconnectByError again. A failure during replay can start a nested reconnect and
        ''' replay, and that is why the previous lock state is saved and restored.
        ''' </summary>
        Protected Sub ReconstructJournal()
            Dim wasLocked As Boolean = journalWriteLock
            journalWriteLock = True
            Try
                For Each item As JournalItem In journal
                    Select Case item.Action
                        Case JournalItem.Actions.SetValue
                            SetValue(CType(item.Args(0), TableCell), CStr(item.Args(1)))
                        Case JournalItem.Actions.InsertRow
                            InsertRow(CStr(item.Args(0)), CInt(item.Args(1)))
                        Case JournalItem.Actions.DeleteRow
                            DeleteRow(CStr(item.Args(0)), CInt(item.Args(1)))
                        Case Else
                            ' Raised for any Action value other than the three enum members.
                            Throw New InvalidOperationException("Das JournalItem ist ungültig")
                    End Select
                Next
            Finally
                ' Restored in Finally so a failed replay does not leave recording switched off for
                ' good, and a nested replay keeps the lock of the outer one.
                journalWriteLock = wasLocked
            End Try
        End Sub

#End Region


#Region "Private Methods"

        ''' <summary>
        ''' Runs innerFunc once. On an exception that is not expected, it makes exactly one recovery
        ''' attempt: reconnect, replay the journal, invoke again. The diagnosticInfo values are only
        ''' used to build the failure message.
        ''' </summary>
        Private Function WrapReconnectByError(ByVal innerFunc As Func(Of Object), ByVal ParamArray diagnosticInfo As Object()) _
        As Object
            If disposedValue Then _
                Throw New InvalidOperationException("Der Provider wurde bereits freigegeben")

            Try
                Return innerFunc.Invoke()
            Catch ex As Exception

                ' Argument errors and DataConnectException reach the caller unchanged, with their
                ' stack preserved, and cause no reconnect.
                If IsExpectedException(ex) Then _
                    Throw

                ' Reconnect comes first because the replay writes through the inner provider. The
                ' replay must finish before the retry so that the retried call sees the unsaved
                ' writes again.
                Try
                    inner.Reconnect()
                    ReconstructJournal()
                    Return innerFunc.Invoke()
                Catch ex2 As Exception

                    ' An expected exception raised during recovery or the retry is rethrown as it
                    ' is, not wrapped.
                    If IsExpectedException(ex2) Then _
                        Throw

                    Dim message = GetExecuteExceptionMessage(diagnosticInfo)
                    ' The wrapped inner exception is the first failure, ex, not the recovery
                    ' failure, ex2. Trim only removes whitespace, so with diagnosticInfo {"A", 5}
                    ' the message ends in "A, 5,".
                    Throw New DataConnectException(message.ToString().Trim(),
                                                   DataConnectErrorCode.OperationFailed,
                                                   ex)
                End Try
            End Try
        End Function

        <DebuggerStepperBoundary>
        Private Sub WrapReconnectByError(ByVal innerFunc As Action, ByVal ParamArray diagnosticInfo As Object())
            ' Adapts an Action to the Func overload. The True it returns is discarded.
            WrapReconnectByError(Function()
                                     innerFunc.Invoke()
                                     Return True
                                 End Function, diagnosticInfo)
        End Sub

        Private Shared Function IsExpectedException(ex As Exception) As Boolean
            ' Subclasses such as ArgumentNullException also count as expected, because TypeOf
            ' matches derived types.
            Return TypeOf ex Is ArgumentException Or TypeOf ex Is DataConnectException
        End Function

        Private Shared Function GetExecuteExceptionMessage(ByVal diagnosticInfo As Object()) _
        As StringBuilder
            Dim sb As New StringBuilder()
            sb.Append("Fehler bei SpreadSheetProvider. DiagnosticInfos: ")
            ' An empty array yields "(Keine)". A Nothing element makes ToString throw, and that
            ' exception's message is appended in its place.
            If diagnosticInfo.Length > 0 Then
                For Each info As Object In diagnosticInfo
                    Try
                        sb.Append(info.ToString())
                    Catch ex As Exception
                        sb.Append("FEHLER BEI AUSWERTUNG: ")
                        sb.Append(ex.Message)
                    End Try
                    sb.Append(", ")
                Next
            Else
                sb.Append("(Keine)")
            End If
            Return sb
        End Function

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' The inner provider is disposed only on the first call and only when disposing is True.
        ''' The flag is set in every case, so Dispose(False) marks the decorator disposed without
        ''' disposing the inner provider.
        ''' </summary>
        Protected Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    inner.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
