' Binds a block of spreadsheet cells to the form and treats it as a table. The row at the start
' cell holds the column names, and each row below it is one record, read from the title column
' downward. A HibernateDecorator around the resolved provider does all reads and writes. The
' manager builds the column-name cache and then the record collection. Records reach their cells
' through the owner, which also keeps a one-row value cache shared by all records. Inserts,
' removals and cell edits are recorded with the UndoRedoManager passed to the constructor, and the
' settings round-trip through SerXMLFileFormat, including the saved column names used to repair
' column bindings after a reload.
Imports System.Collections.ObjectModel
Imports AppWorkspace
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataConnect.Provider
Imports FormPrinter.Gui_FP.Gui.SelControls

Namespace App.Core.DataConnect

    ''' <summary>
    ''' Dieser Typ implementiert die Verwaltung der Schnittstelle zu einem Spreadsheet.
    ''' Hier wird Arbeitsmappe, Arbeitsblatt und Startzelle für die Verbindung festgelegt.
    ''' Via einer Eigenschaftseigeschaft und gekapselten Kassen kann auf einzelen Felder/zeilen zugegriffen werden
    ''' und spezifische Eigenschaften abgerufen werden.
    ''' Diese Klasse regelt auch die Synchronisation zwischen Datenprovider und Backendobjekten
    ''' </summary>
    Public NotInheritable Class DataConnectManager : Implements IDisposable

        ''' <summary>
        ''' Anchor of the whole range: row offset 0 is the header row, and record n lives at
        ''' StartZelle.AddRows(n). Column offsets from this cell are the column indices used
        ''' everywhere in this class.
        ''' </summary>
        Public ReadOnly Property StartZelle As TableCell

        ''' <summary>
        ''' Owned by this manager and disposed in Dispose. Code that must work after disposal or
        ''' skip the guard reads this field directly; all other code goes through the Provider
        ''' property.
        ''' </summary>
        Private ReadOnly _Provider As HibernateDecorator

        ''' <summary>
        ''' Every provider access through this property fails with an exception once Dispose has
        ''' run.
        ''' </summary>
        Private ReadOnly Property Provider As HibernateDecorator
            Get
                If _disposedValue Then Throw New NullReferenceException("Auf das verworfende Objekt kann nicht mehr zugegriffen werden")
                Return _Provider
            End Get
        End Property

        ''' <summary>
        ''' Shared with every Datensatz and with the collection, so their undo entries all land in
        ''' the same history.
        ''' </summary>
        Private ReadOnly URManager As UndoRedo.UndoRedoManager

        ''' <summary>
        ''' Steps are ordered: the provider must be stored before UpdateColumnCache reads headers,
        ''' and the column cache and start cell must exist before DatensatzCollection reads the
        ''' title column and gives out row indices.
        ''' </summary>
        Public Sub New(URManager As UndoRedo.UndoRedoManager, providerId As Integer, orginCell As TableCell, Optional titleColumn As Integer = 0)
            If URManager Is Nothing Then Throw New ArgumentNullException(NameOf(URManager))
            If orginCell Is Nothing Then Throw New ArgumentNullException("Startzelle")
            ' The provider is wrapped before any check, so every failure path below can dispose
            ' this one instance.
            Dim newProvider = New HibernateDecorator(ProviderFactory.Instance.ResolveProvider(providerId))

            Try
                ' Rejects a start cell whose sheet is not in the resolved workbook, before any
                ' state is stored.
                If Not newProvider.GetWorksheets().Contains(orginCell.Table) Then
                    Throw New DataConnectException("Arbeitsblatt nicht in der Arbeitsmappe gefunden", DataConnectErrorCode.WorksheetNotFoundException)
                End If

                _Provider = newProvider

                Me.URManager = URManager
                Me._StartZelle = orginCell
                Me._DatensatzTitleColumn = titleColumn
                UpdateColumnCache()
                _Datensätze = New DatensatzCollection(Me, URManager)

            Catch e As Exception
                ' The half-built manager never reaches the caller, so the provider it created is
                ' disposed here and the original exception is rethrown unchanged.
                newProvider.Dispose()
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Builds a second manager on the same provider id and start cell with a different title
        ''' column. The provider is resolved again from the id and the records are read again, so
        ''' the two managers share no state other than the undo manager.
        ''' </summary>
        Public Sub New(other As DataConnectManager, newTitleColumn As Integer)
            Me.New(other.URManager, other._Provider.Id, other.StartZelle, newTitleColumn)
        End Sub

        ''' <summary>
        ''' Loads as FromXml does, but with the Path entry replaced by newWorkbookPath on a shallow
        ''' clone, so the clone and not data gets the new entry.
        ''' </summary>
        Public Shared Function FromXmlWithOtherWorkbookPath(URManager As UndoRedo.UndoRedoManager, data As SerXMLFileFormat, dataFileDirectoryPath As String, newWorkbookPath As String) As DataConnectManager
            Dim rData = SerXMLFileFormat.CloneShallow(data)
            rData.SetString("Path", newWorkbookPath)
            Return FromXml(URManager, rData, dataFileDirectoryPath)
        End Function

        ''' <summary>
        ''' Rebuilds a manager from SaveToXml output. The stored selection is clamped to the records
        ''' actually found, and the saved header names are kept so CheckAndCorrectColumnOrder can
        ''' compare them later.
        ''' </summary>
        Public Shared Function FromXml(URManager As UndoRedo.UndoRedoManager, data As SerXMLFileFormat, dataFileDirectoryPath As String) As DataConnectManager

            With data

                Dim startzelle = TableCell.Parse(.GetString("Startzelle"))
                ' SaveToXml writes "|ApplicationPath|"; both that token and "|FormularPath|" are
                ' first unified and then replaced by the directory the data file was loaded from.
                Dim path = .GetString("Path").Replace("|ApplicationPath|", "|FormularPath|").Replace("|FormularPath|", dataFileDirectoryPath)

                Dim lastSelIndex = .GetInteger("LastSelectedIndex")
                ' Files without a TitleColumn entry fall back to column 0, the same default as the
                ' constructor.
                Dim titleColumn = If(.ContainsElement("TitleColumn"), .GetInteger("TitleColumn"), 0)

                Dim result As DataConnectManager
                Try

                    ' The connection properties object is only needed for its Id and is disposed
                    ' as soon as the manager has resolved its own provider.
                    Using properties = ProviderFactory.Instance.ResolveConnectionProperties(path)
                        result = New DataConnectManager(URManager, properties.Id, startzelle, titleColumn)
                    End Using
                    ' Example: a stored index of 5 with 3 records gives 0; with 0 records it gives
                    ' -1; with 10 records it stays 5.
                    result.Datensätze.SelectedDatensatzIndex = GetSuitableSelRecordIndex(lastSelIndex, result.Datensätze.Count)

                    If .ContainsElement("SavedColumnNames") Then
                        result._savedColumnCacheForCompare = .GetSingleElement("SavedColumnNames").Elements("Column").Select(Function(x) x.GetString("value")).ToArray()
                    End If
                Catch e As DataConnectException
                    e.Data("DataConnectManager.SpreadsheetPath") = path
                    e.Data("DataConnectManager.startzelle") = startzelle.ToString()
                    Throw
                End Try

                Return result
            End With
        End Function


        ''' <summary>
        ''' Keeps the preferred index only if it points inside the record list; otherwise it picks
        ''' the first record, or -1 when there are none. A preferred value of -1 is also kept
        ''' whenever records exist.
        ''' </summary>
        Private Shared Function GetSuitableSelRecordIndex(preferedSelIndex As Integer, recordCount As Integer) As Integer
            If recordCount > preferedSelIndex Then Return preferedSelIndex
            Return If(recordCount > 0, 0, -1)
        End Function


        ''' <summary>
        ''' Any exception, including access after Dispose, is reported as writable (False) instead
        ''' of being thrown.
        ''' </summary>
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Try
                    Return Provider.IsReadOnly
                Catch e As Exception
                    Return False
                End Try
            End Get
        End Property

        Public ReadOnly Property WorkbookPath As String
            Get
                Return Provider.WorkbookPath
            End Get
        End Property

        Public ReadOnly Property ProviderId As Integer
            Get
                Return Provider.Id
            End Get
        End Property

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return Provider.IsConnected
            End Get
        End Property


        Public Sub SaveConnectionSource()
            Provider.Save()
        End Sub

        ''' <summary>
        ''' Hands the raw provider field, without the disposal check, and the first column right of
        ''' LastColumn to the service.
        ''' </summary>
        Public Function GetConescutiveService() As ConsecutiveRecordService
            Return New ConsecutiveRecordService(_Provider, LastColumn + 1)
        End Function


        ''' <summary>
        ''' Header texts by column offset from StartZelle; empty headers are already replaced by
        ''' placeholder labels. The public getter returns a fresh array copy on each call.
        ''' </summary>
        Private _ColumnCache As IList(Of String)
        Public ReadOnly Property ColumnCache As String()
            Get
                Return _ColumnCache.ToArray()
            End Get
        End Property

        ''' <summary>
        ''' Column offset whose cell text is each record's Title; it is fixed after construction.
        ''' </summary>
        Private _DatensatzTitleColumn As Integer = 0
        Public ReadOnly Property DatensatzTitleColumn As Integer
            Get
                Return _DatensatzTitleColumn
            End Get
        End Property

        ''' <summary>
        ''' Inclusive column range that Datensatz.RecordItem reads in one call and caches; columns
        ''' outside it are read cell by cell.
        ''' </summary>
        Private _FirstColumn, _LastColumn As Integer

        Public Property FirstColumn() As Integer
            Get
                Return _FirstColumn
            End Get
            Set
                If Value <> FirstColumn Then
                    _FirstColumn = Value
                    ' The cached row array is laid out for the old range, so it is dropped to
                    ' force a fresh read with the new bounds.
                    LastRequestedDatensatz = Nothing
                End If
            End Set
        End Property

        Public Property LastColumn() As Integer
            Get
                Return _LastColumn
            End Get
            Set
                If Value <> LastColumn Then
                    _LastColumn = Value
                    LastRequestedDatensatz = Nothing
                    ' Pads the header cache up to the new last column so indices up to LastColumn
                    ' always have a name.
                    EnsureColumnCacheContainsLastColumn(_ColumnCache, Value, StartZelle)
                End If
            End Set
        End Property


        ''' <summary>
        ''' Reads the header row left to right in growing chunks until a chunk returns fewer texts
        ''' than requested, which the loop treats as the end of the filled headers. Chunk sizes run
        ''' 1, 8, 16, 32 … 1024 and then stay at 2000.
        ''' </summary>
        Public Sub UpdateColumnCache()
            Dim rowCount = 1

            Dim result As New List(Of String)
            Dim firstCell = StartZelle
            ' The start cell is read on its own with False, so column 0 always has an entry even
            ' when it is empty.
            result.Add(Provider.GetText(firstCell, False).First())
            Dim currentStartZelle = firstCell.AddColumns(1)

            Do
                Dim oldCount = result.Count
                result.AddRange(Provider.GetText(New TableCellRange(currentStartZelle, currentStartZelle.AddColumns(rowCount - 1)), True))
                Dim newCount = result.Count
                ' Example: a chunk of 8 cells that comes back with 5 texts ends the loop, and
                ' those 5 texts are already in the result.
                If newCount - oldCount < rowCount Then Exit Do

                currentStartZelle = currentStartZelle.AddColumns(rowCount)
                rowCount = Math.Max(8, Math.Min(rowCount * 2, 2000))
            Loop

            '2.Sonderfall
            'Normaler Fall und Alternative[ColumnCache] = {""}
            '------------Sonderfall[ColumnCache] = {}  <=> aEnthält keine Werte in der Zeile (nicht gefüllt)!!!!
            If result(0) = "" Then
                ' With only an empty first header, the list becomes empty; the padding below can
                ' add column 0 back as a placeholder label when LastColumn is at least 0.
                If result.Count = 1 Then
                    result.RemoveAt(0)
                End If
            End If

            ' Padding and labelling happen on the new list before it replaces _ColumnCache, so
            ' readers never see the cache half-built.
            EnsureColumnCacheContainsLastColumn(result, LastColumn, firstCell)
            ReplaceEmptyTitleColumns(result, firstCell)
            _ColumnCache = result
        End Sub

        ''' <summary>
        ''' Returns Nothing for indices past the current header list, so saved names beyond the
        ''' current width count as mismatches instead of throwing.
        ''' </summary>
        Private Function GetColumnCacheValueOrNull(index) As String
            If ColumnCache.Count - 1 < index Then Return Nothing
            Return ColumnCache(index)
        End Function

        ''' <summary>
        ''' Example: with three headers and lastColumn 5, the entries for 3, 4 and 5 are added as
        ''' empty and then turned into "[Spalte … (ohne Titel)]" labels.
        ''' </summary>
        Private Shared Sub EnsureColumnCacheContainsLastColumn(source As IList(Of String), lastColumn As Integer, startZelle As TableCell)
            If lastColumn > source.Count - 1 Then
                For index = source.Count To lastColumn
                    source.Add("")
                Next
                ReplaceEmptyTitleColumns(source, startZelle)
            End If
        End Sub

        ''' <summary>
        ''' Compares saved header names position by position with the current ones. Only mismatches
        ''' at columns bound to a control count, and the user is asked only when at least one of
        ''' those names still exists at some other position. Example: saved {A,B,C}, current
        ''' {A,C,B}, a control on column 1: B is found at 2, so after confirmation the control moves
        ''' to 2.
        ''' </summary>
        Public Sub CheckAndCorrectColumnOrder(selControls As IReadOnlyCollection(Of SelectableControlBase))
            If _savedColumnCacheForCompare Is Nothing Then Return

            Dim noMatchList As New List(Of Integer)

            For index = 0 To _savedColumnCacheForCompare.Count - 1
                If GetColumnCacheValueOrNull(index) <> _savedColumnCacheForCompare(index) Then noMatchList.Add(index)
            Next

            'Filter
            Dim relevanteAbweichendePositionen = noMatchList.Intersect(selControls.Select(Function(x) x.DataConnectColumnIndex)).ToArray()

            ' Mismatched bound columns whose saved name no longer appears anywhere; they cannot be
            ' remapped and are listed in the message as needing manual rework.
            Dim abgängigeFremdeSpalten = relevanteAbweichendePositionen.Where(Function(i) Not ColumnCache.Contains(_savedColumnCacheForCompare(i))).ToArray()

            'Frage: Nur wenn es Möglichkeit gibt etwas zu reparieren
            If relevanteAbweichendePositionen.Any() And abgängigeFremdeSpalten.Count < relevanteAbweichendePositionen.Count Then
                Dim msg As String
                If abgängigeFremdeSpalten.Any Then
                    Dim altePositionen = String.Join(",", abgängigeFremdeSpalten.Select(Function(i) $"* {GetColumnCacheValueOrNull(i)} (alter Name: {_savedColumnCacheForCompare(i)})"))
                    msg = $"Beim Überprüfen der DataConnect-Spaltenzuordnung wurde festgestellt, dass {relevanteAbweichendePositionen.Count} Feld(er) mit Spalten verknüpft sind, dessen Spaltennamen sich nicht mehr an der gespeicherten Position befinden. Folgende Spalten können müssen bei Bedarf manuell neu zugeordnet werden: {vbNewLine}{vbNewLine}{altePositionen}{vbNewLine}{vbNewLine}Die anderen {relevanteAbweichendePositionen.Count - abgängigeFremdeSpalten.Count} Spalte(n) wurden jedoch an einer anderen Position gefunden. Soll die Zuordnung der Eingabefelder zu den Spalten-Positionen anhand der Spaltennamen aktualisiert werden?"
                Else
                    msg = $"Beim Überprüfen der DataConnect-Spaltenzuordnung wurde festgestellt, dass {relevanteAbweichendePositionen.Count} Feld(er) mit Spalten verknüpft sind, dessen Spaltennamen sich nicht mehr an der gespeicherten Position befinden. Alle Spaltennamen wurden jedoch an einer anderen Position gefunden. Soll die Zuordnung der Eingabefelder zu den Spalten-Positionen anhand der Spaltennamen aktualisiert werden?"
                End If

                ' The remapping runs only if the user confirms; otherwise the bindings stay and
                ' the saved names are kept for later comparisons.
                If Context.Interactions.AskUser(msg, Common.Interactions.NotificationLevel.Warning) Then
                    UpdateColumnIndizesByColumnNames(relevanteAbweichendePositionen, selControls)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Each control is remapped at most once: after a move it leaves the set, so a control
        ''' moved from 1 to 2 is not moved again when position 2 is handled.
        ''' </summary>
        Private Sub UpdateColumnIndizesByColumnNames(relevanteAbweichendePositionen As IEnumerable(Of Integer), selControls As IReadOnlyCollection(Of SelectableControlBase))
            Dim neuZuzuordnendeControls As New HashSet(Of SelectableControlBase)(selControls)
            For Each abweichung In relevanteAbweichendePositionen
                ' With duplicate header names, Array.IndexOf takes the leftmost match.
                Dim neueColumnIndex = Array.IndexOf(ColumnCache, _savedColumnCacheForCompare(abweichung))
                If neueColumnIndex >= 0 Then
                    For Each selControl In neuZuzuordnendeControls.Where(Function(x) x.DataConnectColumnIndex = abweichung).ToArray()
                        selControl.DataConnectColumnIndex = neueColumnIndex
                        neuZuzuordnendeControls.Remove(selControl)
                    Next
                End If
            Next
        End Sub


        ''' <summary>
        ''' The label uses the sheet column of the cell at that offset, so it names the real sheet
        ''' column and not the offset.
        ''' </summary>
        Private Shared Sub ReplaceEmptyTitleColumns(source As IList(Of String), firstCell As TableCell)
            For index = 0 To source.Count - 1
                If source(index) = "" Then
                    source(index) = $"[Spalte {firstCell.AddColumns(index).Column} (ohne Titel)]"
                End If
            Next
        End Sub

        ''' <summary>
        ''' Header names read from the saved file; Nothing when the file had none, which turns off
        ''' CheckAndCorrectColumnOrder.
        ''' </summary>
        Private _savedColumnCacheForCompare As IReadOnlyCollection(Of String)

        Private ReadOnly _Datensätze As DatensatzCollection
        Public ReadOnly Property Datensätze As DatensatzCollection
            <DebuggerStepThrough>
            Get
                Return _Datensätze
            End Get
        End Property

        ''' <summary>
        ''' One record's values for FirstColumn..LastColumn. Because Data is an array, writing an
        ''' element through a copy of this structure still changes the shared cached values.
        ''' </summary>
        <DebuggerStepThrough>
        Private Structure CacheDatensatzPair

            Public ReadOnly Property Data As String()

            Public ReadOnly Property Datensatz As Datensatz

            Public Sub New(datensatz As Datensatz, data As String())
                Me.Datensatz = datensatz
                Me.Data = data
            End Sub

        End Structure

        ''' <summary>
        ''' Single-entry cache shared by all records: only the last record read through RecordItem
        ''' is held. Assigning Nothing resets it to an empty pair, which forces the next read to go
        ''' to the provider.
        ''' </summary>
        Private Property LastRequestedDatensatz As CacheDatensatzPair

        Public Sub SaveToXml(target As SerXMLFileFormat, directorySavePath As String)
            ' Turns the workbook path into one relative to the save directory; FromXml maps the
            ' token back to its load directory.
            Dim path = WorkbookPath.Replace(directorySavePath, "|ApplicationPath|")
            With target

                .SetString("Path", path)
                .SetString("Startzelle", StartZelle.ToString)
                .SetString("LastSelectedIndex", CStr(Datensätze.SelectedDatensatzIndex))
                .SetInteger("SpaltenCount", ColumnCache.Length)
                .SetInteger("TitleColumn", DatensatzTitleColumn)
                ' Elements are addressed by index, so existing Column entries are overwritten in
                ' place; together with the Path these names let a later load detect moved columns.
                Dim columns = .GetOrAddSingleElement("SavedColumnNames")
                For index = 0 To ColumnCache.Count - 1
                    columns.GetOrAddElementAt("Column", index).SetString("value", ColumnCache(index))
                Next

            End With
        End Sub


        Public ReadOnly Property IsHibernated As Boolean
            Get
                Return Provider.IsHibernated
            End Get
        End Property

        Public Sub HibernateConnection()
            Provider.HibernateConnection()
        End Sub

        Public Sub AwakeConnection()
            If _disposedValue Then Throw New NullReferenceException("Auf das verworfende Objekt kann nicht mehr zugegriffen werden")
            Provider.AwakeConnection()
        End Sub

#Region "IDisposable Support"

        Private _disposedValue As Boolean ' So ermitteln Sie überflüssige Aufrufe

        ''' <summary>
        ''' The provider is disposed only on the first call with disposing set. The flag is set only
        ''' afterwards, because the Provider getter throws once it is set.
        ''' </summary>
        Protected Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                If disposing Then
                    Provider.Dispose()
                End If
            End If
            _disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        ''' <summary>
        ''' Repräsentiert einen Datensatz (=Zeile) mit einem Titelfeld und mehreren Datenfelder (Spalten)
        ''' </summary>
        Public Class Datensatz : Implements ITableRecord

            ''' <summary>
            ''' Back reference used for provider access, column bounds, the shared value cache and
            ''' the selection check.
            ''' </summary>
            Private ReadOnly _OwnerManager As DataConnectManager

            Private ReadOnly Property OwnerManager As DataConnectManager
                Get
                    Return _OwnerManager
                End Get
            End Property

            Private ReadOnly Property OwnerCollection As DatensatzCollection
                Get
                    Return OwnerManager.Datensätze
                End Get
            End Property

            Private ReadOnly Property ColumnCount As Integer
                Get
                    Return OwnerManager.ColumnCache.Length
                End Get
            End Property

            Private ReadOnly Property FirstColumn As Integer
                Get
                    Return OwnerManager.FirstColumn
                End Get
            End Property

            Private ReadOnly Property LastColumn As Integer
                Get
                    Return OwnerManager.LastColumn
                End Get
            End Property

            Private ReadOnly Property DataSource As IDataProvider
                Get
                    Return OwnerManager.Provider
                End Get
            End Property

            Private ReadOnly Property DatensatzIsSelected As Boolean
                Get
                    Return OwnerCollection.SelectedDatensatz Is Me
                End Get
            End Property

            Private ReadOnly Property DatensatzTitleColumn As Integer
                Get
                    Return OwnerManager.DatensatzTitleColumn
                End Get
            End Property

            ''' <summary>
            ''' -1 means the record is not placed in the sheet; GetCell refuses to work until a row
            ''' is given.
            ''' </summary>
            Private _RowIndex As Integer = -1

            ''' <summary>
            ''' Index der Zeile des Datensatzes in der DataConnect-Bereich. Index-Tiefpunkt ist 0.
            ''' Name wird beim ersten Setzen auf Objektinit-Nothing festgelegt
            ''' </summary>
            Friend Property RowIndex As Integer
                Get
                    Return _RowIndex
                End Get
                Set
                    ' Only the first move away from -1 writes pending data into the sheet: the
                    ' initial item list with the title column replaced by Title, or else just the
                    ' title. Later row changes write nothing, and a record reset to -1 on removal
                    ' has its flags cleared, so reinsertion writes nothing either.
                    If Value <> RowIndex Then
                        Dim rowIndexInitialized = RowIndex = -1
                        _RowIndex = Value
                        If rowIndexInitialized Then
                            If _recordItemsToSet IsNot Nothing Then
                                RecordItems = _recordItemsToSet.Select(Function(item, index) If(index = DatensatzTitleColumn, Title, item))
                                _recordItemsToSet = Nothing
                                _flagUpdateTitleInDataSource = False
                            Else
                                If _flagUpdateTitleInDataSource Then
                                    SetRecordItemInternal(DatensatzTitleColumn, Title)
                                    _flagUpdateTitleInDataSource = False
                                End If
                            End If
                        End If
                    End If
                End Set
            End Property

            Public Property PrintByMergePrint As Boolean = True

            Private Const SourcePathPlaceholder As String = "|DataConnectSourcePath|"

            ''' <summary>
            ''' Replaces the placeholder with the workbook's folder. If building the folder from
            ''' WorkbookPath fails, the path is returned unchanged.
            ''' </summary>
            Public Function ResolveToAbsolutePath(path As String) As String Implements IRecordContent.ResolveToAbsolutePath
                Try
                    Dim result = path.Replace(SourcePathPlaceholder, New IO.FileInfo(OwnerManager.WorkbookPath).Directory.FullName)

                    Return result
                Catch ex As Exception
                    'The filesystem access would deny the call or a other unhandelbale exceptions occured. In this Case only copy Path
                    Return path
                End Try
            End Function

            ''' <summary>
            ''' Inverse of ResolveToAbsolutePath: every occurrence of the workbook folder becomes
            ''' the placeholder, with the same fallback on failure.
            ''' </summary>
            Public Function MakeRelativePath(path As String) As String Implements IRecordContent.MakeRelativePath
                Try
                    Dim result = path.Replace(New IO.FileInfo(OwnerManager.WorkbookPath).Directory.FullName, SourcePathPlaceholder)

                    Return result
                Catch ex As Exception
                    'The filesystem access would deny the call or a other unhandelbale exceptions occured. In this Case only copy Path
                    Return path
                End Try
            End Function


            Private _Title As String

            ''' <summary>
            ''' Records built from existing sheet rows pass False; new records default to True so
            ''' their title is written once a row is assigned.
            ''' </summary>
            Private _flagUpdateTitleInDataSource As Boolean = True
            Private _recordItemsToSet As IEnumerable(Of String) = Nothing

            ''' <summary>
            ''' Nothing is written here because no row exists yet; the title and itemData wait in
            ''' the fields until RowIndex is first set.
            ''' </summary>
            Friend Sub New(ownerManager As DataConnectManager, title As String, Optional writeTitleInDataSource As Boolean = True, Optional itemData As IEnumerable(Of String) = Nothing)
                If ownerManager Is Nothing Then Throw New Exception("Owner")
                _OwnerManager = ownerManager
                _Title = title
                _flagUpdateTitleInDataSource = writeTitleInDataSource
                _recordItemsToSet = itemData
                InitializeUndoRedo(ownerManager.URManager)
            End Sub

            Public Event Flushed As EventHandler(Of EventArgs) Implements IRecordContent.Flushed

            Public Sub Flush() Implements IRecordContent.Flush
                OnFlushed()
            End Sub

            Protected Sub OnFlushed()
                RaiseEvent Flushed(Me, New EventArgs)
            End Sub

            ''' <summary>
            ''' Liefert die Startzelle dieser Zeile
            ''' </summary>
            Public ReadOnly Property SeedRowCell As TableCell Implements ITableRecord.SeedRowCell
                Get
                    ' Row 0 is the header, so RowIndex 1 is the first data row under the start
                    ' cell.
                    Return _OwnerManager.StartZelle.AddRows(RowIndex)
                End Get
            End Property

            ''' <summary>
            ''' Must run once per record: UndoRedoItemNames.Add would throw on the duplicate key if
            ''' called again. LockData follows the manager's undo or redo run, so edits replayed
            ''' through the handler below do not create new undo entries.
            ''' </summary>
            Public Sub InitializeUndoRedo(manager As UndoRedo.UndoRedoManager)
                URHelper = UndoRedo.UndoRedoClientHelper.CreateInstance(manager)

                AddHandler manager.BeginUndoRedo, Sub()
                                                      LockData = True
                                                  End Sub
                AddHandler manager.FinishUndoRedo, Sub()
                                                       LockData = False
                                                   End Sub

                UndoRedoItemNames.Add(UndoRedoItemChangeValue, "Datensatzzelle Inhalt ändern")

                UndoRedoItems = New UndoRedo.UndoRedoWrapper(Of String)(CStr(UndoRedoItemNames(UndoRedoItemChangeValue)),
                                                                        manager,
                                                                        {Context.UndoCategory_BackendChange, Context.UndoCategory_DataConnectContent},
                                                                        True, False)

                ' Undo and redo write the stored value directly through SetRecordItemInternal; the
                ' element key is the column index as text, as set by the RecordItem setter.
                AddHandler UndoRedoItems.ItemChanged, Sub(sender As Object, e As UndoRedo.UndoRedoWrapperItemChangedEventArgs(Of String))
                                                          SetRecordItemInternal(CInt(e.ElementKey), DirectCast(e, UndoRedo.UndoRedoItemChangedEventArgs(Of String)).NewItemVersion)
                                                      End Sub
            End Sub

            Public Event RecordValueChanged As EventHandler(Of RecordValueChangedEventArgs) Implements IRecordContent.RecordValueChanged
            Public Event RecordTitleChanged As EventHandler(Of RecordValueChangedEventArgs)

            Protected Sub OnRecordValueChanged(e As RecordValueChangedEventArgs)
                RaiseEvent RecordValueChanged(Me, e)
            End Sub

            Protected Sub OnRecordTitleChanged(e As RecordValueChangedEventArgs)
                RaiseEvent RecordTitleChanged(Me, e)
            End Sub

            Public Property Title() As String Implements IRecord.Title
                Get
                    Return _Title
                End Get
                Set
                    ' Writes through RecordItem so a title change gets an undo entry; _Title
                    ' itself changes in SetRecordItemInternal, and not at all when the title cell
                    ' holds a formula.
                    If Value <> Title Then
                        Me.RecordItem(OwnerManager.DatensatzTitleColumn) = Value
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Raises RecordTitleChanged only on a real change, so repeated equal writes stay
            ''' silent.
            ''' </summary>
            Private Sub SetTitleInternal(ByVal newTitle As String)
                If _Title <> newTitle Then
                    _Title = newTitle
                    OnRecordTitleChanged(New RecordValueChangedEventArgs(DatensatzTitleColumn, DatensatzIsSelected, newTitle))
                End If
            End Sub

            ''' <summary>
            ''' Reloads the title from the sheet, for when the title cell was changed by other code.
            ''' </summary>
            Public Sub RefreshTitle()
                SetTitleInternal(Me.RecordItems(DatensatzTitleColumn))
            End Sub


            Public Overrides Function ToString() As String
                Dim result = Title
                ' CRLF is replaced first so it becomes one space and not two. Example: "A" CRLF
                ' "B" gives "A B".
                Return result.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " ")
            End Function

#Region "Undo/Redo"
            ''' <summary>
            ''' Placeholder instance until InitializeUndoRedo replaces it with one bound to the
            ''' manager.
            ''' </summary>
            Protected URHelper As UndoRedo.UndoRedoClientHelper = UndoRedo.UndoRedoClientHelper.CreateInstance()
            ''' <summary>
            ''' True while the undo manager replays steps; the public RecordItem setter then does
            ''' nothing.
            ''' </summary>
            Protected LockData As Boolean = False
            Protected UndoRedoItems As UndoRedo.UndoRedoWrapper(Of String)

            Protected UndoRedoItemNames As New Hashtable
            Protected Const UndoRedoItemChangeValue As String = "ChangeValue"

#End Region

#Region "Datenfelder aller Datensätze (Zeile)"
            Public Property RecordItems() As IEnumerable(Of String)
                Get
                    ' Reads every column of the header width in one range call, from offset 0 to
                    ' ColumnCache.Length - 1.
                    Return DataSource.GetText(New TableCellRange(GetCell(0), GetCell(ColumnCount - 1)), False)
                End Get
                Set
                    ' Values are written by position from column 0 through SetRecordItemInternal,
                    ' so no undo entries are made and formula cells are skipped.
                    Dim index = 0
                    For Each v In Value
                        SetRecordItemInternal(index, v)
                        index += 1
                    Next
                End Set
            End Property

            Public Property RecordItem(columnIndex As Integer) As String Implements IRecordContent.RecordItem
                Get
                    ' Outside the cached range each request costs one provider read.
                    If FirstColumn > columnIndex OrElse LastColumn < columnIndex Then
                        'Column wird im Duchslauf maximal einmal angefragt
                        Return DataSource.GetText(GetCell(columnIndex), False).First
                    Else
                        ' A cache miss reads FirstColumn..LastColumn at once and replaces
                        ' whichever record was cached before.
                        If OwnerManager.LastRequestedDatensatz.Datensatz IsNot Me Then
                            Dim vals = DataSource.GetText(New TableCellRange(GetCell(FirstColumn), GetCell(LastColumn)), False)
                            OwnerManager.LastRequestedDatensatz = New CacheDatensatzPair(Me, vals.ToArray())
                        End If

                        ' Example: FirstColumn 2, LastColumn 5, column 4 gives Data(2).
                        Return OwnerManager.LastRequestedDatensatz.Data(columnIndex - FirstColumn)
                    End If
                End Get
                Set(value As String)
                    ' During undo or redo, writes come from the ItemChanged handler, so outside
                    ' writes are ignored.
                    If LockData Then Exit Property

                    ' The current cell value is taken as the undo base before the first write to
                    ' this column, so an undo can return to it.
                    If Not UndoRedoItems.UndoItemInitialized(CStr(columnIndex)) Then
                        UndoRedoItems.InitializeUndoElement(CStr(columnIndex), Me.RecordItem(columnIndex))
                    End If

                    SetRecordItemInternal(columnIndex, value)

                    ' RecordValueChanged is raised only when the undo wrapper reports a change
                    ' against the recorded value.
                    If UndoRedoItems.CheckForChanges(CStr(columnIndex), value, Nothing) Then
                        OnRecordValueChanged(New RecordValueChangedEventArgs(columnIndex, DatensatzIsSelected, value))
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Formula cells are never overwritten. After writing, the cached row is patched if it
            ''' belongs to this record and the column is in range, so later reads stay consistent
            ''' without a reread. The title follows its column.
            ''' </summary>
            Private Sub SetRecordItemInternal(columnIndex As Integer, value As String)
                If Not DataSource.HasFormula(GetCell(columnIndex)) Then
                    DataSource.SetValue(GetCell(columnIndex), value)


                    If Not OwnerManager.LastRequestedDatensatz.Datensatz Is Nothing AndAlso OwnerManager.LastRequestedDatensatz.Datensatz Is Me Then
                        If columnIndex >= FirstColumn AndAlso Not columnIndex > LastColumn Then
                            OwnerManager.LastRequestedDatensatz.Data(columnIndex - FirstColumn) = value
                        End If
                    End If
                    If DatensatzTitleColumn = columnIndex Then SetTitleInternal(value)
                End If
            End Sub

            ''' <summary>
            ''' Cell at row RowIndex and column offset columnIndex from the start cell; throws for
            ''' records that are not placed.
            ''' </summary>
            Private Function GetCell(columnIndex As Integer) As TableCell
                If RowIndex = -1 Then
                    Throw New InvalidOperationException("Der RowIndex des Datensatzes wurde nicht festgelegt")
                End If
                Return OwnerManager.StartZelle.AddRows(RowIndex).AddColumns(columnIndex)
            End Function

            Private Structure DatensatzPair

                Public ReadOnly Property Datensatz As Datensatz

                Public ReadOnly Property Index As Integer

                Public Sub New(datensatz As Datensatz, index As Integer)
                    Me.Datensatz = datensatz
                    Me.Index = index
                End Sub

            End Structure

#End Region

        End Class


        ''' <summary>
        ''' Repräsentiert die Sammlung aller Sätze in einer DataConnect-Schnittstelle
        ''' </summary>
        Public Class DatensatzCollection : Inherits Collection(Of Datensatz)

            Private ReadOnly _Owner As DataConnectManager

            ''' <summary>
            ''' Two build paths: read titles from the sheet, or copy titles from given records into
            ''' new Datensatz objects bound to this owner. The copies are created with
            ''' writeTitleInDataSource False, so building writes nothing to the sheet.
            ''' </summary>
            Friend Sub New(owner As DataConnectManager, URManager As UndoRedo.UndoRedoManager, Optional selectedIndex As Integer = -1, Optional records As IEnumerable(Of Datensatz) = Nothing)
                If owner Is Nothing Then Throw New ArgumentException("Owner")
                If URManager Is Nothing Then Throw New ArgumentException("URManager")
                _Owner = owner

                ' The owner must already hold its provider and start cell, which the manager
                ' constructor ensures before creating the collection.
                If DataSource Is Nothing Then Throw New ArgumentException("DataSource")
                If Startzelle Is Nothing Then Throw New ArgumentException("Startzelle")

                If records Is Nothing Then
                    InitializeCollection(selectedIndex)
                Else
                    For Each record In records
                        ' MyBase.InsertItem bypasses the overrides, so building neither inserts
                        ' sheet rows nor records undo steps.
                        MyBase.InsertItem(Me.Count, New Datensatz(Owner, record.Title, False))
                    Next

                    UpdateRowIndex(0)
                    SetInitializionSelIndex()
                End If

                ' Runs last, so the building steps above use the placeholder helper and record no
                ' undo entries.
                InitializeUndoRedo(URManager)
            End Sub

            ''' <summary>
            ''' Reads the title column downward from the row below the header in growing chunks
            ''' until a chunk comes back short. Chunk sizes run 16, 32 … 1024 and then stay at 2000.
            ''' The selectedIndex argument is not used; the first record is selected when any exist.
            ''' </summary>
            Private Sub InitializeCollection(Optional selectedIndex As Integer = -1)
                'Ansatz schön langsam
                Dim rowCount = 16

                ' Example: a start cell at row 3, column 2 and title column 1 begin the read at
                ' row 4, column 3.
                Dim currentStartZelle = Startzelle.AddColumns(Owner.DatensatzTitleColumn).AddRows(1)
                Do
                    Dim oldCount = Me.Count

                    For Each i In DataSource.GetText(New TableCellRange(currentStartZelle, currentStartZelle.AddRows(rowCount - 1)), True)
                        MyBase.InsertItem(Me.Count, New Datensatz(Owner, i, False))
                    Next

                    Dim newCount = Me.Count
                    If newCount - oldCount < rowCount Then Exit Do

                    currentStartZelle = currentStartZelle.AddRows(rowCount)
                    rowCount = Math.Max(8, Math.Min(rowCount * 2, 2000))
                Loop

                UpdateRowIndex(0)
                SetInitializionSelIndex()
            End Sub

            ''' <summary>
            ''' Selects the first record, or -1 for an empty list.
            ''' </summary>
            Private Sub SetInitializionSelIndex()
                SelectedDatensatzIndex = If(Me.Count = 0, -1, 0)
            End Sub

            Friend ReadOnly Property Owner As DataConnectManager
                Get
                    Return _Owner
                End Get
            End Property

            Friend ReadOnly Property DataSource As IDataProvider
                Get
                    Return Owner.Provider
                End Get
            End Property


            Private ReadOnly Property ColumnCount As Integer
                Get
                    Return Owner.ColumnCache.Length
                End Get
            End Property

            Private ReadOnly Property Startzelle As TableCell
                Get
                    Return Owner.StartZelle
                End Get
            End Property


            Private _SelectedDatensatzIndex As Integer = -1

            Public Property SelectedDatensatzIndex As Integer
                <DebuggerStepThrough>
                Get
                    Return _SelectedDatensatzIndex
                End Get
                Set
                    ' Valid values are -1 through Count - 1.
                    If Value < -1 OrElse Value > Me.Count - 1 Then Throw New ArgumentOutOfRangeException($"Der Index des DataConnect-Datenstatz muss innerhalb der Grenzen der verfügbaren Datensätze liegen oder aber -1 sein. DatensatzCount: {Count}, SelDatensatzIndex: {SelectedDatensatzIndex}, NewValue: {Value}")
                    ' Selection is applied again when the index is unchanged but now points at a
                    ' different object, as happens after rows shift on insert or remove.
                    If SelectedDatensatzIndex <> Value OrElse (Value > -1 AndAlso Not Me.SelectedDatensatz Is Me(Value)) Then
                        SetSelDatensatzIndexInternal(Value)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Clears the shared value cache and selects the same index again, so listeners of
            ''' SelectedDatensatzChanged reload the values from the sheet.
            ''' </summary>
            Public Sub RefreshCurrentRecord()
                Owner.LastRequestedDatensatz = Nothing
                SetSelDatensatzIndexInternal(SelectedDatensatzIndex)
            End Sub

            Private _SeletedDatensatz As Datensatz = Nothing
            ''' <summary>
            ''' The previous record's handlers are removed before its Flush, so that flush never
            ''' triggers RefreshRecordAfterFlushed.
            ''' </summary>
            Private Sub SetSelDatensatzIndexInternal(newIndex As Integer)
                If _SeletedDatensatz IsNot Nothing Then
                    RemoveHandler _SeletedDatensatz.RecordValueChanged, AddressOf MarkRecordModified
                    RemoveHandler _SeletedDatensatz.Flushed, AddressOf RefreshRecordAfterFlushed
                    _SeletedDatensatz.Flush()
                End If

                _SelectedDatensatzIndex = newIndex
                ' SelectedDatensatzChanged is raised on every call, even when the same record is
                ' selected again.
                _SeletedDatensatz = If(newIndex = -1, Nothing, Me(newIndex))

                If _SeletedDatensatz IsNot Nothing Then
                    AddHandler _SeletedDatensatz.RecordValueChanged, AddressOf MarkRecordModified
                    AddHandler _SeletedDatensatz.Flushed, AddressOf RefreshRecordAfterFlushed
                End If

                OnSelectedDatensatzChanged()
            End Sub

            ''' <summary>
            ''' Set by a value change on the selected record and cleared after the reload that
            ''' follows its next Flush.
            ''' </summary>
            Private _recordModified As Boolean

            Private Sub MarkRecordModified(sender As Object, e As EventArgs)
                _recordModified = True
            End Sub

            Private Sub RefreshRecordAfterFlushed(sender As Object, e As EventArgs)
                'Die Änderungen wurden jetzt im nächsten Schritt diesem im vorherigen Schritt beendeten Satz zugewiesen, da sich diese durch die fehlende Abmeldung (im Sinne einer Schnittstelle) als Überschreibend auswirken
                'Dadurch werden die alten Werte wieder geladen
                If _recordModified Then
                    RefreshCurrentRecord()
                    _recordModified = False
                End If
            End Sub


            Public ReadOnly Property SelectedDatensatz As Datensatz
                Get
                    Return _SeletedDatensatz
                End Get
            End Property

            Public Event SelectedDatensatzChanged As EventHandler(Of EventArgs)

            Protected Sub OnSelectedDatensatzChanged()
                RaiseEvent SelectedDatensatzChanged(Me, New EventArgs)
            End Sub


            Private URHelper As UndoRedo.UndoRedoClientHelper = UndoRedo.UndoRedoClientHelper.CreateInstance()

            ''' <summary>
            ''' Insert and the selection of the new record share one undo container.
            ''' </summary>
            Protected Overrides Sub InsertItem(index As Integer, item As Datensatz)
                URHelper.OpenUndoContainer(Nothing)
                InsertItemInternal(index, item)
                SelectedDatensatzIndex = index
                URHelper.CloseUndoContainer()
            End Sub

            ''' <summary>
            ''' Snapshot for undo: the record object, its index and its values, taken when the
            ''' structure is built, so the values must be read while the record still has a row.
            ''' </summary>
            Private Structure UndoDatensatzItem
                Public ReadOnly Property Datensatz As Datensatz

                Public ReadOnly Property DatensatzContent As IEnumerable(Of String)

                Public ReadOnly Property Index As Integer

                <DebuggerStepThrough>
                Public Sub New(datensatz As Datensatz, index As Integer)
                    Me.Datensatz = datensatz
                    Me.DatensatzContent = datensatz.RecordItems
                    Me.Index = index
                End Sub
            End Structure

            ''' <summary>
            ''' Undo properties for insert and remove; their change handlers replay the steps.
            ''' </summary>
            Private _undoRedoItemInsertObject, _undoRedoItemRemoveObject As UndoRedo.IUndoItem(Of UndoDatensatzItem)

            ''' <summary>
            ''' The sheet row goes right below the header plus index, mirroring RowIndex = index +
            ''' 1. Example: start row 5 and index 0 give sheet row 6 and RowIndex 1. UpdateRowIndex
            ''' then gives the new record its first row, which writes any pending title or items.
            ''' </summary>
            Private Sub InsertItemInternal(index As Integer, item As Datensatz, Optional values As IEnumerable(Of String) = Nothing)
                MyBase.InsertItem(index, item)

                DataSource.InsertRow(Startzelle.Table, Startzelle.Row + 1 + index)
                UpdateRowIndex(index)

                ' Optional values are written after the row exists, as used for moves and for undo
                ' or redo.
                If values IsNot Nothing Then item.RecordItems = values

                ' No new undo entry while the helper is replaying an undo or redo step.
                If Not URHelper.URItemChanging Then
                    URHelper.AddUndoItem(_undoRedoItemInsertObject, New UndoDatensatzItem(item, index), Nothing)
                End If

                OnInsertElement(New AddRemoveEventArgs(item, index))
            End Sub


            ''' <summary>
            ''' Removal and the change of selection share one undo container.
            ''' </summary>
            Protected Overrides Sub RemoveItem(index As Integer)
                URHelper.OpenUndoContainer(Nothing)
                RemoveItemInternal(index)
                ' If the removed record was the last one selected, the selection moves to the new
                ' last record, or -1 when the list is empty.
                If SelectedDatensatzIndex = Count Then
                    SelectedDatensatzIndex = Me.Count - 1
                Else
                    ' Self-assignment lets the setter select again when the same index now points
                    ' at a different record.
                    SelectedDatensatzIndex = SelectedDatensatzIndex
                End If
                URHelper.CloseUndoContainer()
            End Sub

            ''' <summary>
            ''' The undo snapshot is taken first because it reads the record's values, which needs a
            ''' valid RowIndex. RowIndex is reset before the sheet row is deleted, and the records
            ''' after it are moved up by one.
            ''' </summary>
            Private Sub RemoveItemInternal(index As Integer)
                Dim item = Me(index)
                If Not URHelper.URItemChanging Then
                    URHelper.AddUndoItem(_undoRedoItemRemoveObject, New UndoDatensatzItem(item, index), Nothing)
                End If

                Me(index).RowIndex = -1
                DataSource.DeleteRow(Startzelle.Table, Startzelle.Row + 1 + index)
                MyBase.RemoveItem(index)
                UpdateRowIndex(index)

                OnRemoveElement(New AddRemoveEventArgs(item, index))
            End Sub

            ''' <summary>
            ''' Removes records one at a time through RemoveItem, so each removal deletes its sheet
            ''' row, adjusts the selection and records its own undo step.
            ''' </summary>
            Protected Overrides Sub ClearItems()
                Do Until Me.Count = 0
                    RemoveAt(0)
                Loop
            End Sub


            ''' <summary>
            ''' newIndex counts positions after the removal. Example: moving 0 to 2 among four
            ''' records puts the record third. The selection follows RemoveItem only, since the
            ''' reinsert does not change it.
            ''' </summary>
            Public Sub MoveDatensatz(ByVal oldIndex As Integer, newIndex As Integer)
                Dim item = Me(oldIndex)
                URHelper.OpenUndoContainer("Datensatz verschieben")
                ' Values are taken before RemoveAt deletes the sheet row and are written back at
                ' the new position.
                Dim vals = Me(oldIndex).RecordItems
                Me.RemoveAt(oldIndex)
                ' The same Datensatz object is inserted again, so references held elsewhere stay
                ' valid.
                Me.InsertItemInternal(newIndex, item, vals)
                URHelper.CloseUndoContainer()
            End Sub


            ''' <summary>
            ''' Keeps RowIndex = position + 1 from startIndex on; records whose index is unchanged
            ''' are skipped by the setter.
            ''' </summary>
            Private Sub UpdateRowIndex(startIndex As Integer)
                For index = startIndex To Count - 1
                    Me(index).RowIndex = index + 1
                Next
            End Sub

            ''' <summary>
            ''' Called by the constructor after building, so steps during building are not recorded.
            ''' </summary>
            Public Sub InitializeUndoRedo(manager As UndoRedo.UndoRedoManager)
                URHelper = UndoRedo.UndoRedoClientHelper.CreateInstance(manager)

                With URHelper
                    _undoRedoItemInsertObject = .CreateURProperty(Of UndoDatensatzItem)(New UndoDatensatzItem(), "Datensatz einfügen", AddressOf AddObject_ItemChanged,
                                                                                       {Context.UndoCategory_BackendChange, Context.UndoCategory_DataConnectContent},
                                                                                       False, True, True)
                    _undoRedoItemRemoveObject = .CreateURProperty(Of UndoDatensatzItem)(New UndoDatensatzItem(), "Datensatz löschen", AddressOf RemoveObject_ItemChanged,
                                                                                       {Context.UndoCategory_BackendChange, Context.UndoCategory_DataConnectContent},
                                                                                       False, True, True)
                End With
            End Sub

            ''' <summary>
            ''' Undoing an insert removes the record at its index; redo inserts the same object
            ''' again with the values captured at insert time.
            ''' </summary>
            Private Sub AddObject_ItemChanged(sender As Object, e As UndoRedo.UndoRedoItemChangedEventArgs(Of UndoDatensatzItem))
                If e.Modus = UndoRedo.UndoRedoModus.Undo Then
                    RemoveItemInternal(e.OldItemVersion.Index)
                Else
                    InsertItemInternal(e.NewItemVersion.Index, e.NewItemVersion.Datensatz, e.NewItemVersion.DatensatzContent)
                End If
            End Sub

            ''' <summary>
            ''' Undoing a removal inserts the same object again with its captured values; redo
            ''' removes it again.
            ''' </summary>
            Private Sub RemoveObject_ItemChanged(sender As Object, e As UndoRedo.UndoRedoItemChangedEventArgs(Of UndoDatensatzItem))
                If e.Modus = UndoRedo.UndoRedoModus.Undo Then
                    InsertItemInternal(e.OldItemVersion.Index, e.OldItemVersion.Datensatz, e.OldItemVersion.DatensatzContent)
                Else
                    RemoveItemInternal(e.NewItemVersion.Index)
                End If
            End Sub

            ''' <summary>
            ''' Carries the affected record and its index; raised after both the list and the sheet
            ''' have been changed.
            ''' </summary>
            Public Class AddRemoveEventArgs : Inherits EventArgs

                Public ReadOnly Property Datensatz As Datensatz

                Public ReadOnly Property Index As Integer

                Public Sub New(datensatz As Datensatz, index As Integer)
                    Me.Datensatz = datensatz
                    Me.Index = index
                End Sub

            End Class

            ''' <summary>
            ''' Raised for user changes, moves and undo or redo replays alike, but not while the
            ''' collection is first built.
            ''' </summary>
            Public Event InsertElement As EventHandler(Of AddRemoveEventArgs)
            Public Event RemoveElement As EventHandler(Of AddRemoveEventArgs)

            Protected Sub OnInsertElement(e As AddRemoveEventArgs)
                RaiseEvent InsertElement(Me, e)
            End Sub

            Protected Sub OnRemoveElement(e As AddRemoveEventArgs)
                RaiseEvent RemoveElement(Me, e)
            End Sub

        End Class


    End Class

End Namespace
