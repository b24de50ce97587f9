#Region "Helper Classes for Interface"
''' <summary>
''' Stellt die Rückgängig-Methoden für ein Element im UndoRedoManager zur Verfügung
''' </summary>
Public Interface IUndoRedoable
    Inherits IDisposable

    ''' <summary>
    ''' Die Kategorien, welchen das Element zugewiesen ist
    ''' </summary>
    ReadOnly Property Categories As IEnumerable(Of String)

    ''' <summary>
    ''' The interface fixes no range for count; each implementer decides how zero or negative
    ''' counts are handled.
    ''' </summary>
    Sub Redo(count As Integer)

    Sub Undo(count As Integer)

    Sub ClearRedoVersions()
    Sub ClearVersions()
    Sub SetMarkedVersion()

    ''' <summary>
    ''' Stellt sicher, dass die eigene Instanz vom IUndoRedoable existiert, auch wenn's im
    ''' aktuell offenen UndoContainer nicht mehr vorkommt. (Verhindert, das aufeinanderfolgende
    ''' Undos, welche durch gleiche RedoModi zusammengefasst wurden, irrtümlich aufgelöst werden!)
    ''' </summary>
    Sub EnsureExistingInOpenUndoContainer()

    ''' <summary>
    ''' Stellt ein, dass die entsprechenden Versionen als nicht benutzt markiert werden-.
    ''' So werden sie z.B. beim DoMarkVersion-Aufruf nicht als nBenutzt markiert. 
    ''' </summary>
    Sub MarkVersionsAsUnused(indexesFromTopOfStack As IReadOnlyCollection(Of Integer))

    ''' <summary>
    ''' Liefert, ob der aktuelle Wert der gespeicherten (markierten) Version entspricht
    ''' </summary>
    ReadOnly Property IsMarkedVersion As Boolean
End Interface

''' <summary>
''' Kapselt ein Element aus dem UndoRedoManager-Datentyp
''' </summary>
Public Interface IUndoItem(Of T)
    Inherits IDisposable

    ''' <summary>
    ''' Prüft, ob value vom letzten Eintrag im Undo-Container abweicht.
    ''' </summary>
    Function CheckForChanges(value As T, Optional alternateTitle As String = Nothing) As Boolean


    ''' <summary>
    ''' Gibt bei Bedarf value in den Undo-Stack, feuert ItemChanged-Event
    ''' </summary>
    Sub AddUndoItem(value As T, Optional alternateTitle As String = Nothing)


    ''' <summary>
    ''' Sorgt auch für geänderte Daten, gibt aber nichts neues in den Undo-Stack.
    ''' Wics gleich 1:1 value in den Undo-Stack (Marginal Speed-Optimierter Teil von
    ''' CheckForChanges), feuert ItemChanged-Event
    ''' </summary>
    Function ChangeLastUndoItem(value As T) As Boolean

    ''' <summary>
    ''' Wickelt DoMarkVersion für genau dieses Item ab (Letztes Item auf dem Undo-Stack wird
    ''' als "ored" markiert
    ''' </summary>
    Sub SetMarkedVersion()


    ''' <summary>
    ''' Trennt die AutoSyncValue-Property vom Objekt ab, so dass später auf Änderungen und 
    ''' Wiederherstellungen am Eigenschaftsobgekt nicht mehr eingegangen wird
    ''' </summary>
    Sub CutAutoSyncValue()

    Event ItemChanged As EventHandler(Of UndoRedoItemChangedEventArgs(Of T))
    ReadOnly Property IsMarkedVersion As Boolean
    ReadOnly Property Title As String
    Property AutoSyncValue As Boolean

End Interface

''' <summary>
''' The members carry explicit values 0, 1 and 2, so their numbers stay fixed even if the
''' members are reordered.
''' </summary>
Public Enum UndoItemProperties
    ''' <summary>
    ''' Normaler Aufruf
    ''' </summary>
    None = 0

    ''' <summary>
    ''' Nur mit dieser Property werden alle logischen Undo-Vorgänge als zusammengehörend klassifiziert. Sonst beginnt quasi durch AddItem am Anfang eine neue Ebene für die ContainsItem-Funktion, die so Änderungen dann wieder auflöst..
    ''' </summary>
    SynchronousSequence = 1

    CanIntegrateInPreviousUndoContainer = 2


End Enum


''' <summary>
''' Richtungsmodus. Undo bedeutet: Bewegt sich in der Zeit in den vergangenen Bereich vor Zuweisung des neuen Wertes. Redo bedeutet: Blickt in die Zukunft nach Regression
''' </summary>
Public Enum UndoRedoModus
    ''' <summary>
    ''' Undo is the first member and therefore 0, so an unassigned UndoRedoModus reads as Undo.
    ''' </summary>
    Undo
    Redo
End Enum


''' <summary>
''' Aufzählungstyp, auch für Sonderfälle (Wo kein normaler Redo-Modus, wie z.B. OnLosingFocus)
''' </summary>
Public Enum URHelperMode
    ''' <summary>
    ''' Normal is 0 and is the value of an unassigned URHelperMode.
    ''' </summary>
    Normal
    ChangeLastItem
    ChangeLastItemMarkVersion

    ' Namen, unter denen die Aufrufer dieselben Modi verwenden
    SubmitChanges = Normal
    UsingUndo = Normal
    Inactive = Normal
    DontSubmitChanges = ChangeLastItem
    DisableChanges = ChangeLastItem
    LoadMode = ChangeLastItemMarkVersion
    Reset = ChangeLastItemMarkVersion
End Enum


''' <summary>
''' EventArgs für das ValueChanged-Event einer IUndoLoggable-Property
''' </summary>
Public Class URPropertyValChangedEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' UndoProperty, welche das Eventauslösende Value enthält
    ''' </summary>
    Public ReadOnly Property UndoProperty As IUndoRedoable

    ''' <summary>
    ''' Erstellt eine neue Instanz der UndoRedoPropertyChangedEventArgs Klasse für die gelieferte ValueField-Property
    ''' </summary>
    <DebuggerStepThrough>
    Public Sub New(undoProperty As IUndoRedoable)
        ' The backing field of a ReadOnly auto-property can only be set here, so UndoProperty
        ' is fixed for the lifetime of the event args.
        _UndoProperty = undoProperty
    End Sub
End Class

#End Region
