Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataConnect.Configprovider
Imports log4net
Imports System.Reflection

Imports System

Namespace App.Core.DataConnect.Provider
    ''' <summary>
    ''' Fabrikklasse für die Erzeugung von Providern
    ''' </summary>
    Friend Class ProviderFactory
        Implements IDisposable

        ''' <summary>
        ''' Logger named "DataConnect" in the assembly of Context, shared by all factory output.
        ''' </summary>
        Private Shared ReadOnly logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "DataConnect")

        ''' <summary>
        ''' Order matters: when no usable spreadsheet is configured, ChooseProvider takes the first
        ''' accessible entry of this array.
        ''' </summary>
        Public Shared ReadOnly ImplementedProviders As ProviderType() = {ExcelProvider.ProviderInfo, CalcProvider.ProviderInfo}

        ''' <summary>
        ''' Ids are handed out in rising order and never reused. ReleaseProvider treats any id from
        ''' 0 to this value minus one as once issued.
        ''' </summary>
        Private Shared _nextFreeProviderId As Integer = 0
        Private ReadOnly _Cache As New ProviderCache
        ''' <summary>
        ''' Anchor of the sample table, cell B11 on sheet Tabelle1. The sample text written into the
        ''' workbook refers to B11 as the start cell.
        ''' </summary>
        Public ReadOnly _sampletableStartzelle As TableCell = TableCell.Parse("Tabelle1!B11")

        Public Shared ReadOnly Property AccessibleProviders As IEnumerable(Of ProviderType)
            Get
                ' Lazily evaluated, so IsAccessible runs again on each enumeration and reflects
                ' the current installation.
                Return ImplementedProviders.Where(Function(provider) provider.IsAccessible())
            End Get
        End Property

        ''' <summary>
        ''' Ermittelt mit Hilfe einer ID einen Provider-Typ aus der internen Liste aller implelementierten Provider. 
        ''' </summary>
        ''' <param name="providerId">Die zu suchende ID</param>
        ''' <returns> Der passende Provider-Typ, oder NULL</returns>
        Public Shared Function GetProviderById(providerId As Integer) As ProviderType
            Return ImplementedProviders.FirstOrDefault(Function(provider) provider.Id = providerId)
        End Function

        ' Singleton Pattern 
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance As ProviderFactory
            Get
                ' A Static local is initialised once on first access, making this the only factory
                ' instance.
                Static factoryInstance As ProviderFactory = New ProviderFactory()
                Return factoryInstance
            End Get
        End Property

        ''' <summary>
        ''' Erstellt eine neue und leere Verbindung
        ''' </summary>
        ''' <returns>Die Verbindung</returns>
        Public Function CreateNewEmptyTableConnection() As IDataConenctConnectionProperties
            ' An empty path never matches a cached provider, so this always opens a new, unshared
            ' connection.
            Return ResolveConnectionByPath("")
        End Function

        ''' <summary>
        ''' Ermittelt anhand der id einen Provider.
        ''' Bei wiederholtem Aufruf mit der gleichen Provider-Id wird derselbe Provider zurückgegeben.
        ''' </summary>
        ''' <param name="providerId">id zuvor erzeugten Providers</param>
        ''' <returns>Der Provider mit der übergebennen Id</returns>
        ''' <exception cref="ArgumentException">Wenn die Id nicht zu einem Provider gehört, wird eine Exception geworfen</exception>
        Public Function ResolveConnectionProperties(providerId As Integer) As IDataConenctConnectionProperties
            Return ResolveConnectionById(providerId)
        End Function

        ''' <summary>
        ''' Erzeugt anhand des Argumentes <paramref name="path" /> eine neue Verbindung und ermittelt von dieser Verbindung den
        ''' Provider. 
        ''' Bei wiederholtem Aufruf mit dem gleichen Text wird dieselbe Verbindung verwendet. Wird außerhalb der Middleware
        ''' eine Tabelle mit einer WorkbookConnection an den Datenpool übergeben, gibt es bereits einen Provider mit einer
        ''' aktiven Verbindung und Provider-Id. Durch Aufruf dieser Funktion mit dem absoluten Pfad (spaltMe oder Statsheet)
        ''' entsteht
        ''' <b>keine neue Verbindung</b>, die bereits aktive Verbindung wird  zurückgegeben (hochgezählt)!
        ''' Wird dieser Provider anschließend zur Vorschau im Datapool verwendet, benötigt die Preview ein SpaltMe-Version
        ''' des Dokumentenpfades
        ''' </summary>
        ''' <param name="path">Dokumentenpfad der Verbindung (pfad muss bereits als Spalt-Me formatiert sein!) </param>
        ''' <returns>Der Provider mit der ermittelten Id</returns>
        Public Function ResolveConnectionProperties(path As String) As IDataConenctConnectionProperties
            Return ResolveConnectionByPath(path)
        End Function

        Friend Function ResolveProvider(providerId As Integer) As IDataProvider
            Return ResolveConnectionById(providerId)
        End Function

        Friend Function ResolveProvider(workbookPath As String) As IDataProvider
            Return ResolveConnectionByPath(workbookPath)
        End Function

        ''' <summary>
        ''' A new provider enters the cache with use count 0. ResolveConnectionById then raises it
        ''' to 1. A path already open is shared and its count rises instead. Each call returns a
        ''' fresh wrapper that must be disposed.
        ''' </summary>
        Private Function ResolveConnectionByPath(path As String) As ReleaseManagementDecorator
            Dim provider = Cache.FindExistingProvider(path)
            If provider Is Nothing Then
                provider = CreateProvider(path) ' provider-Factory ließe sich austauschen um z.B. Stateless-Connection zu erzeugen
                Cache.Add(provider)
                ' {0} is the line break, so the values start at index 1.
                logger.InfoFormat("Connection mit Id = {1} erzeugt für Pfad = ""{2}""{0}Connections im Provider-Cache: {3}",
                                  vbNewLine, provider.Id, path, Cache.Count)
            End If
            Return ResolveConnectionById(provider.Id)
        End Function

        ''' <summary>
        ''' Every successful call adds one use. An unknown id throws ArgumentException with the
        ''' parameter name "id".
        ''' </summary>
        Private Function ResolveConnectionById(providerId As Integer) As ReleaseManagementDecorator
            Dim provider = Cache.FindById(providerId)
            If provider Is Nothing Then
                Throw New ArgumentException("Die Provider-Id ist ungültig", "id")
            Else
                Cache(provider) += 1

                logger.InfoFormat("UseCount der Connection mit Id = {0} auf {1} erhöht.",
                                  providerId, Cache(provider))

                Return New ReleaseManagementDecorator(provider)
            End If
        End Function

        ''' <summary>
        ''' Calls pass through the buffer first, then error handling, then the core provider.
        ''' </summary>
        Private Shared Function CreateProvider(workbookPath As String) As IDataProvider
            Dim provider As IDataProvider = CreateCoreProvide(workbookPath)
            Dim withErrorHandling As IDataProvider = New ErrorHandlerDecorator(provider)
            Return New BufferDecorator(withErrorHandling)
        End Function

        ''' <summary>
        ''' The id is taken before construction, so a failing constructor still uses up an id
        ''' without adding a cache entry.
        ''' </summary>
        Private Shared Function CreateCoreProvide(workbookPath As String) As IDataProvider
            Dim providerClassType As Type = ChooseProvider.ProviderClass
            Dim provider As IDataProvider
            Dim providerId As Integer = _nextFreeProviderId
            _nextFreeProviderId += 1
            Try
                If workbookPath = "" Then
                    ' The provider class needs one constructor taking (Integer) and one taking
                    ' (Integer, String).
                    provider = CType(Activator.CreateInstance(providerClassType, providerId), IDataProvider)
                Else
                    provider = CType(Activator.CreateInstance(providerClassType, providerId, workbookPath), IDataProvider)
                End If
            Catch e As TargetInvocationException
                ' Activator wraps constructor failures. Rethrowing the inner exception lets
                ' callers see, for example, a DataConnectException from the provider.
                If e.InnerException IsNot Nothing Then
                    Throw e.InnerException
                End If
                Throw
            End Try
            Return provider
        End Function

        ''' <summary>
        ''' A configured spreadsheet wins only while it is still accessible. Otherwise the first
        ''' accessible implemented type is used. If none is found, this throws DataConnectException
        ''' with NoProviderAvailable.
        ''' </summary>
        Private Shared Function ChooseProvider() As ProviderType
            Dim chosenProvider As ProviderType
            If Context.Config.UsedDataConnectSpreadsheet IsNot Nothing AndAlso
               Context.Config.UsedDataConnectSpreadsheet.IsAccessible Then
                chosenProvider = Context.Config.UsedDataConnectSpreadsheet
            Else
                chosenProvider = AccessibleProviders.FirstOrDefault()
            End If

            If chosenProvider Is Nothing Then
                Throw New DataConnectException("Es konnte kein geeigneter Provider für die Tabellenkalkulation ermittelt werden",
                                               DataConnectErrorCode.NoProviderAvailable)
            End If

            Return chosenProvider
        End Function

        ''' <summary>
        ''' Gibt einen Provider frei. (Sofern der der Factory befindet)
        ''' </summary>
        ''' <param name="provider">Der freizugebende Provider.</param>
        ''' <exception cref="ArgumentException">Wird geworfen, wenn es sich bei dem Provider nicht um das Ergebnis der Factory handelt</exception>
        ''' <remarks>
        ''' Um mit der Factory erzeugte Provider freizugeben muss diese Methode an der Factory aufgerufen werden. Die Factory
        ''' wirft eine Fausnahme wenn es sich nicht um einen bei ihr registrierten Provider handelt. Auf diese Weise wird 
        ''' verhindert, dass Dekorierer des True-Providers verloren gehen
        ''' </remarks>
        Public Sub ReleaseProvider(provider As IDataProvider)
            ' Anything other than a registered wrapper lands here. An id inside the issued range
            ' means the connection was already closed, so only a warning is logged. Any other id
            ' is rejected.
            If TypeOf provider IsNot ReleaseManagementDecorator OrElse Cache.Contains(provider) = False Then
                If Not Common.Utils.Extensions.IsBetween(provider.Id, 0, _nextFreeProviderId - 1) Then
                    Throw New ArgumentException(
                        "Dieser Provider wurde nicht über die Fatory erzeugt - wurde evtl. ein weiterer Wrapper übergeben?")
                Else
                    logger.WarnFormat(
                        "Inkonsistenter ProviderCache: Die Verbindung mit der ID {0} wurde released, obwohl die Fatory die Verbindung bereits geschlossen hatte, da keine Benutzungen mehr dokumentiert waren",
                        provider.Id)
                End If
            Else
                Dim connection = CType(provider, ReleaseManagementDecorator)
                Dim providerId = connection.Id
                ' Only the last use closes the connection. With several users, the count is only
                ' lowered.
                If (Cache(connection)) > 1 Then
                    Cache(connection) -= 1
                    logger.InfoFormat("UseCount der Connection mit Id = {0} auf {1} herabgesetzt.",
                                      providerId, Cache(connection))
                Else
                    DisposeCachedProvider(providerId)
                    logger.InfoFormat("Connection mit Id = {1} freigegeben.{0}Connections im Provider-Cache: {2}", vbNewLine,
                                      providerId, Cache.Count)
                End If
            End If
        End Sub

        Private Sub DisposeCachedProvider(providerId As Integer)
            Dim coreConnection = Cache.FindById(providerId)
            ' Dispose runs before Remove. If Dispose throws, the entry stays in the cache.
            coreConnection.Dispose()
            Cache.Remove(coreConnection)
        End Sub

        ''' <summary>
        ''' Maps a provider Id to its decorated core provider and use count. All lookups go by Id,
        ''' so a wrapper and its core find the same entry.
        ''' </summary>
        Private Class ProviderCache
            Implements IEnumerable(Of IDataProvider)

            Private Class CacheItem
                Public Sub New(provider As IDataProvider)
                    UseCount = 0
                    CoreProvider = provider
                End Sub

                Public UseCount As Integer
                Public CoreProvider As IDataProvider
            End Class

            ReadOnly inner As Dictionary(Of Integer, CacheItem) = New Dictionary(Of Integer, CacheItem)

            Public Sub Add(coreProvider As IDataProvider)
                ' A duplicate Id makes Dictionary.Add throw, so a provider can be registered only
                ' once.
                inner.Add(coreProvider.Id, New CacheItem(coreProvider))
            End Sub

            Public Function Contains(item As IDataProvider) As Boolean
                Return inner.Keys.Contains(item.Id)
            End Function

            Public Sub Remove(item As IDataProvider)
                If Not inner.Remove(item.Id) Then
                    Throw New ArgumentException("Der IDataProvider war nicht im Cache enthalten")
                End If
            End Sub

            Public Function FindExistingProvider(workbookPath As String) As IDataProvider
                ' Null and empty paths return Nothing, so empty workbooks are never shared.
                If workbookPath Is Nothing Then
                    workbookPath = ""
                End If
                If workbookPath = "" Then
                    Return Nothing
                Else
                    workbookPath = NormalizePath(workbookPath)

                    Return inner.Values.Select(Function(v) v.CoreProvider).FirstOrDefault(
                        Function(v)
                            Try
                                Return NormalizePath(v.WorkbookPath) = workbookPath
                            Catch
                                Return False
                            End Try
                        End Function)
                End If
            End Function

            Public Function FindById(id As Integer) As IDataProvider
                Dim item As CacheItem = Nothing
                If Not inner.TryGetValue(id, item) Then
                    Return Nothing
                End If
                Return item.CoreProvider
            End Function

            Private Shared Function NormalizePath(path As String) As String
                ' Makes matching ignore case and slash direction: "C:\Data\Book.xlsx" becomes
                ' "c:/data/book.xlsx".
                Return path.ToLower().Replace("\", "/")
            End Function

            Default Public Property UseCount(key As IDataProvider) As Integer
                Get
                    ' An Id missing from the cache throws KeyNotFoundException.
                    Return inner.Item(key.Id).UseCount
                End Get
                Set(value As Integer)
                    inner.Item(key.Id).UseCount = value
                End Set
            End Property

            Public Function GetEnumerator() As IEnumerator(Of IDataProvider) Implements IEnumerable(Of IDataProvider).GetEnumerator
                Return inner.Values.Select(Function(v) v.CoreProvider).GetEnumerator
            End Function

            Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
                Return inner.Values.Select(Function(v) v.CoreProvider).GetEnumerator
            End Function
        End Class


#Region "Demo Spreadsheet Template for Headless DataConnect Touch Workbook"

        ''' <summary>
        ''' Schreibt eine Mustertabelle ins Tabellenblatt zur Veranschaulichung der tabllenstrukturellen Vorgaben 
        ''' </summary>
        Public Sub WriteSampleTableToProvider(providerId As Integer)
            ' Using takes one use and returns it at the end, so a workbook held by others stays
            ' open.
            Using connection = ResolveConnectionById(providerId)
                Try
                    Dim tableStart As TableCell = _sampletableStartzelle
                    connection.SetValue(tableStart.WithSmallValue("C", 1), "Mustertablelle für FormPrinter DataConnect")
                    connection.SetBold(tableStart.WithSmallValue("C", 1), True)
                    connection.SetUnderlineStyle(tableStart.WithSmallValue("C", 1), UnderlineStyles.Double)

                    connection.SetValue(tableStart.WithSmallValue("B", 4),
                                        "Diese Tabelle dient nur als Muster und kann uneingeschränkt frei verändert werden.")
                    connection.SetValue(tableStart.WithSmallValue("B", 5),
                                        "Wichtig jedoch ist die Angabe der Startzelle (hier B11)")
                    connection.SetValue(tableStart.WithSmallValue("B", 7),
                                        "Die letzte Spalte wird erkannt indem ein leeres Feld folgt (letzte Spalte hier Spalte E)")
                    connection.SetValue(tableStart.WithSmallValue("B", 8),
                                        "Die letzte Zeile wird erkannt indem ein leeres Feld folgt (letzte Zeile hier Zeile 15).")

                    ' Header row: B to D are bold, and the bottom border runs from B to G. The
                    ' sample text says the last column and row are found by the empty cell after
                    ' them.
                    connection.SetValue(tableStart.WithSmallValue("B", 11), "Spalte1")
                    connection.SetValue(tableStart.WithSmallValue("C", 11), "Spalte2")
                    connection.SetValue(tableStart.WithSmallValue("D", 11), "Spalte3")
                    connection.SetValue(tableStart.WithSmallValue("E", 11), "[weitere…]")
                    connection.SetBold(New TableCellRange(tableStart.WithSmallValue("B", 11), tableStart.WithSmallValue("D", 11)), True)
                    connection.SetBorder(New TableCellRange(tableStart.WithSmallValue("B", 11), tableStart.WithSmallValue("G", 11)),
                                         Borders.Bottom, BorderWeights.Thin, LineStyles.Continuous)

                    connection.SetValue(tableStart.WithSmallValue("B", 12), "Datensatz 1")
                    connection.SetValue(tableStart.WithSmallValue("B", 13), "Datensatz 2")
                    connection.SetValue(tableStart.WithSmallValue("B", 14), "Datensatz 3")
                    connection.SetValue(tableStart.WithSmallValue("B", 15), "[weitere….]")

                    connection.SetValue(tableStart.WithSmallValue("D", 13), "TRAGEN SIE HIER DEN INHALT EIN")
                    connection.SetTextAlign(tableStart.WithSmallValue("D", 13), HorizontalAlignment.Center)
                    tableStart = Nothing
                Catch e As Exception
                    logger.Error("Fehler beim Schreiben der Mustertabelle", e)
                    Throw
                End Try
            End Using
        End Sub

#End Region

#Region "Disposable Support"

        Private disposedValue As Boolean

        ' Dieser Code wird von Visual Basic hinzugefügt, um das Muster zum Verwerfen richtig zu implementieren.
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Closes every remaining provider whatever its count. Errors are swallowed so one
            ' failing close does not stop the rest.
            If Not Me.disposedValue Then
                If disposing Then
                    Dim nonEmptyCache = Cache.Count > 0
                    If nonEmptyCache Then
                        logger.WarnFormat(
                            "{0} Provider sind noch nicht freigegeben - sie werden nun mit Dispose freigegeben.",
                            Cache.Count)
                    End If

                    ' ToArray takes a snapshot because DisposeCachedProvider removes entries from
                    ' the dictionary being enumerated.
                    For Each coreConnection In Cache.ToArray()
                        Try
                            DisposeCachedProvider(coreConnection.Id)
                        Catch
                        End Try
                    Next
                End If
            End If
            ' Set only after the loop, because the Cache getter throws once the flag is set.
            Me.disposedValue = True
        End Sub

        ''' <summary>
        ''' After disposal, every operation that reaches the cache throws ObjectDisposedException.
        ''' Since the factory is a singleton, no new instance replaces it.
        ''' </summary>
        Private ReadOnly Property Cache As ProviderCache
            Get
                If disposedValue Then
                    Throw New ObjectDisposedException("Auf das verworfende Objekt kann nicht mehr zugegriffen werden")
                End If
                Return _Cache
            End Get
        End Property

        ' Dieser Code wird von Visual Basic hinzugefügt, um das Muster zum Verwerfen richtig zu implementieren.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
    End Class
End Namespace
