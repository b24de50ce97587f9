Option Compare Text

''' <summary>
''' Vereinfacht den Umgang mit Undo-Redo-Aktionen bei einem einfachen Element mit vielen verschiedenen Eigenschaften (z.B. Safe/Load-Tasks)
''' </summary>
Public Class UndoRedoWrapper(Of T)

    Implements IDisposable

    Private ReadOnly URManager As UndoRedoManager

    ''' <summary>
    ''' Standard-Titel, welcher im Undo/Redo-Menü erscheint
    ''' </summary>
    Public ReadOnly Property DefaultTitle As String

    ''' <summary>
    ''' Automatische Synchronisation einzelner Werte-Änderungen
    ''' </summary>
    Public ReadOnly Property AutoSyncValue As Boolean = False

    ''' <summary>
    ''' Die Kategorie-Arrays, welchen die Elemente zugewiesen sind
    ''' </summary>
    Public ReadOnly Property Categories As IEnumerable(Of String) = {Constants.UndoCategory_Default}

    ''' <summary>
    ''' Synchronisierte Sequenz
    ''' </summary>
    Public ReadOnly Property SynchronousSequence As Boolean = False

    ''' <summary>
    ''' Verweis auf die Keys zu den einzelnen UndoItems
    ''' </summary>
    Private ReadOnly Property UndoRedoKeys As New Dictionary(Of String, IUndoItem(Of T))

    ''' <summary>
    ''' Ermittelt, ob schon was mit dem Key definiert wurde
    ''' </summary>
    Default Public ReadOnly Property UndoItemInitialized(elementKey As String) As Boolean
        Get
            ' The dictionary uses the default case-sensitive comparer, and Option Compare Text
            ' does not affect it. "Key" and "key" are separate elements, and a Nothing key
            ' throws ArgumentNullException.
            Return UndoRedoKeys.ContainsKey(elementKey)

        End Get
    End Property

    <DebuggerStepThrough>
    Public Sub New(defaultTitle As String, refUndoRedoManager As UndoRedoManager,
        Optional categories As IEnumerable(Of String) = Nothing, Optional autoSyncValue As Boolean = False, Optional synchronousSequence As Boolean = False)
        _DefaultTitle = defaultTitle
        URManager = refUndoRedoManager
        _AutoSyncValue = autoSyncValue
        ' Nothing keeps the single default category. Any other sequence, including an empty
        ' one, is stored as given.
        If categories IsNot Nothing Then _Categories = categories
        _SynchronousSequence = synchronousSequence
    End Sub

    ''' <summary>
    ''' Definiert ein neues UndoRedoItem einer bestimmten UndoRedoKey-Kategorie
    ''' </summary>
    Public Sub InitializeUndoElement(elementKey As String, initialContent As T)

        ' Each key gets its own history item. All items of this wrapper share the same
        ' manager, title, categories and sync flags.
        Dim newInstance As New UndoRedoItem(Of T)(initialContent, DefaultTitle, URManager, Categories, AutoSyncValue, SynchronousSequence, True)
        ' Add throws ArgumentException for a key that is already initialized, so each key can
        ' be initialized only once.
        UndoRedoKeys.Add(elementKey, newInstance)

        ' The handler is attached only after the item is in UndoRedoKeys, because
        ' HandleUndoElement_ItemChanged finds the key by looking up the sender there.
        AddHandler newInstance.ItemChanged, AddressOf HandleUndoElement_ItemChanged


    End Sub

    ''' <summary>
    ''' Überträgt ItemChanged-Events von einzerlnen Undo-Elementen als Key-Based UndoWrapper-Events weiter
    ''' </summary>
    Private Sub HandleUndoElement_ItemChanged(sender As Object, e As UndoRedoItemChangedEventArgs(Of T))

        'Aufwendig, key rauszubekommen, da UndoRedoItems kein Register von Keys 
        'in Wrappern kennt (sollen/wollen sie auch nicht), also mal durch alle schauen
        Dim returnIdentifer As String = ""

        ' Linear search over all keys on every event. Is compares references, so only the
        ' exact registered instance matches.
        For Each identifier In UndoRedoKeys.Keys
            If UndoRedoKeys(identifier) Is sender Then
                returnIdentifer = identifier
                Exit For
            End If
        Next

        ' An empty result means the sender is not registered in this wrapper. Such events are
        ' rejected instead of being forwarded without a key.
        If returnIdentifer = "" Then Throw New InvalidOperationException("Der ElementKey konnte nicht in der UndoRedoKeys-Liste gefunden werden")

        ' All values are passed on unchanged; only the element key is added.
        OnItemChanged(returnIdentifer, e.NewItemVersion, e.OldItemVersion, e.Modus, e.ItemsCloned)
    End Sub


    ''' <summary>
    ''' Stellt Methoden zum Verändern der aktuellen Elemente im UndoContainer ein
    ''' </summary>
    Public Function ChangeLastUndoItem(elementKey As String, value As T) As Boolean
        ' Checking first gives an ArgumentException naming the parameter, instead of the
        ' KeyNotFoundException the dictionary indexer would throw.
        If Not UndoItemInitialized(elementKey) Then Throw New ArgumentException("Der ElementKey wurde noch nicht initialisiert - bitte zuerst InitializeUndoRedoElement aufrufen!", "elementKey")
        Return UndoRedoKeys(elementKey).ChangeLastUndoItem(value)

    End Function

    ''' <summary>
    ''' Sorgt dafür, dass Werte abgeglichen und Undo-Änderungen an einer der Undo-Eigenschaften erfasst und berücksichtigt werden. Feuert natürlich auch Events
    ''' </summary>
    Public Function CheckForChanges(elementKey As String, value As T, Optional alternateTitle As String = Nothing) As Boolean
        If Not UndoItemInitialized(elementKey) Then Throw New ArgumentException("Der ElementKey wurde noch nicht initialisiert - bitte zuerst InitializeUndoRedoElement aufrufen!", "elementKey")
        Return UndoRedoKeys(elementKey).CheckForChanges(value, alternateTitle)
    End Function


    ''' <summary>
    ''' Kümmert sich darum, einen neuen UndoItem-Eintrag zu erzeugen, falls aktueller UndoRedoManager nicht gerade die Arbeit verrichtet
    ''' </summary>
    Public Sub AddUndoItem(elementKey As String, value As T, Optional alternateTitle As String = Nothing)
        If Not UndoItemInitialized(elementKey) Then Throw New ArgumentException("Der ElementKey wurde noch nicht initialisiert - bitte zuerst InitializeUndoRedoElement aufrufen!", "elementKey")
        UndoRedoKeys(elementKey).AddUndoItem(value, alternateTitle)
    End Sub


    ''' <summary>
    ''' Löst das ItemChanged-Event für das Element mit dem angegebenen Key aus
    ''' </summary>
    Private Sub OnItemChanged(ElementKey As String, NewVersion As T, OldVersion As T, Modus As UndoRedoModus, itemsCloned As Boolean)
        ' The sender is the wrapper, not the single item, so listeners identify the element by
        ' ElementKey.
        RaiseEvent ItemChanged(Me, New UndoRedoWrapperItemChangedEventArgs(Of T)(ElementKey, NewVersion, OldVersion, Modus, itemsCloned))
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, um ausserhalb zu erfahren, wann sich der Zustand geändert hat
    ''' </summary>
    Public Event ItemChanged As EventHandler(Of UndoRedoWrapperItemChangedEventArgs(Of T))

    ' Dieser Code wird von Visual Basic hinzugefügt, um das verworfene Muster korrekt zu implementieren.
    Private disposedValue As Boolean ' Ermittlung redundanter Anrufe

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeated Dispose calls do nothing, so no item is disposed twice.
        If Not disposedValue Then
            If disposing Then
            End If

            ' Items are disposed outside the disposing check, so this runs on both paths.
            For Each undoItem In UndoRedoKeys.Values
                undoItem.Dispose()
            Next
            ' After clearing, every key reports as not initialized, so later CheckForChanges,
            ' AddUndoItem or ChangeLastUndoItem calls throw ArgumentException.
            UndoRedoKeys.Clear()
        End If
        disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um die Dispose-Methode korrekt zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class

''' <summary>
''' Same data as the item event, plus the key under which the item was initialized in the
''' wrapper.
''' </summary>
<DebuggerStepThrough>
Public Class UndoRedoWrapperItemChangedEventArgs(Of T)
    Inherits UndoRedoItemChangedEventArgs(Of T)

    Public ReadOnly Property ElementKey As String

    Public Sub New(elementKey As String, newVersion As T, oldVersion As T, modus As UndoRedoModus, itemsCloned As Boolean)
        MyBase.New(newVersion, oldVersion, modus, itemsCloned)
        Me._ElementKey = elementKey
    End Sub

End Class
