Option Compare Text

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization

''' <summary>
''' Kapselt den Zugriff auf einen Einharigen Wert mittels UndoRedoManager.
''' In seiner Verantwortung liegt es, die Änderungen an diesem Value ans den UndoRedoManager zu melden
''' </summary>
<DebuggerDisplay("{UndoRedoItem<T> ""{Title}"", CurrentVersion = {CurrentVersion}, AutoSync = {AutoSyncValue}")>
Public NotInheritable Class UndoRedoItem(Of T)
   Implements IUndoRedoable, IUndoItem(Of T), IDisposable

   Private disposedValue As Boolean

   ''' <summary>
   ''' Dieses Objekt wird in <see cref="RefUndoRedoManager.UndoCategory"/> einsortiert.
   ''' </summary>
   Private ReadOnly _Categories As IEnumerable(Of String) = {Constants.UndoCategory_Default}

   ''' <summary>
   ''' Referiert auf <see cref="UndoRedoManager"/>, in den dieses Item sich einklinkt.
   ''' </summary>
   Private ReadOnly _RefUndoRedoManager As UndoRedoManager

   ''' <summary>
   ''' Klont Values vor Einfügung in <see cref="UndoStack"/>-Values
   ''' </summary>
   Private ReadOnly _CloneValues As Boolean

   ''' <summary>
   ''' Titel
   ''' </summary>
   Private ReadOnly _Title As String = Nothing

   ''' <summary>
   ''' Siehe <see cref="SynchronousSequence"/>
   ''' </summary>
   Private _SynchronousSequence As Boolean = False

   ''' <summary>
   ''' Enthält alle Undo-Versionen inkl. dem aktuellen. Dort also mindestens 1 Element, wenn intialisiert
   ''' </summary>
   Private ReadOnly UndoStack As New Stack(Of T)

   ''' <summary>
   ''' Enthält alle Redo-Versionen
   ''' </summary>
   Private ReadOnly RedoStack As New Stack(Of T)


   ''' <summary>
   ''' Wird bei Synchroner Verarbeitung zwischendurch aktiviert. In diesem Fall ist
   ''' CheckForChanges wirkungslos
   ''' </summary>
   Private suspendUpdates As Boolean = False

   ''' <summary>
   ''' Wird bei Undo und Redo ausgelöst, wenn sich <see cref="CurrentVersion"/> ändert.
   ''' <remarks>Die Parameter sind möglicherweise *nicht* geklont</remarks>
   ''' </summary>
   Public Event ItemChanged As EventHandler(Of UndoRedoItemChangedEventArgs(Of T)) Implements IUndoItem(Of T).ItemChanged

   ''' <summary>
   ''' Empfangen des letzten gespeicherten Wertes.
   ''' </summary>
   Private MarkedVersion As T

   ''' <summary>
   ''' Gibt an, ob die nächste Version in den vorherigen UndoContainer integriert werden darf
   ''' (siehe <see cref="AutoSyncValue"/>).
   ''' </summary>
   Private CanSyncNextVal As Boolean = False

   ''' <param name="initialVersion">Dieser Wert wird nach Initialisierung sofort als Undo-Item verwendet.
   ''' Wird <paramref name="cloneValues"/> auf <c>False</c> gesetzt, wird <paramref name="initialVersion"/>
   ''' unveränderbar referenziert</param>
   Public Sub New(ByVal initialVersion As T, ByVal title As String,
                  ByVal refUndoRedoManager As UndoRedoManager,
                  Optional ByVal categories As IEnumerable(Of String) = Nothing,
                  Optional ByVal autoSyncValue As Boolean = False,
                  Optional ByVal synchronousSequence As Boolean = False,
                  Optional ByVal cloneValues As Boolean = True)
      If refUndoRedoManager Is Nothing Then Throw New ArgumentNullException("refUndoRedoManager")
      If title Is Nothing OrElse title.Trim = String.Empty Then Throw New ArgumentException("Der Titel darf nicht leer sein!")
      Me._Title = title
      Me._RefUndoRedoManager = refUndoRedoManager
      Me._CloneValues = cloneValues
      Me.AutoSyncValue = autoSyncValue
      Me.SynchronousSequence = synchronousSequence
      ' The stack is never empty from here on, because CurrentVersion peeks its top. The
      ' initial value is cloned when CloneValues is set, so later edits by the caller do not
      ' reach the stored history.
      Me.UndoStack.Push(If(Me.CloneValues, Clone(initialVersion), initialVersion))
      If categories IsNot Nothing Then
         Me._Categories = categories
      End If
      ' This is called after the push, so a new item reports IsMarkedVersion as True until its
      ' value changes.
      Me.SetMarkedVersion()
   End Sub

#Region "IDisposable Support"

   Private Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
         If disposing Then
         End If
         ' With False the current version is dropped as well. After disposal the undo stack is
         ' empty and CurrentVersion (Stack.Peek) throws.
         ClearVersions(False)
      End If
      ' This is set outside the check, so repeated Dispose calls do nothing further.
      Me.disposedValue = True
   End Sub


   Public Sub Dispose() Implements IDisposable.Dispose
      ' Dispose useful managed objects
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub
#End Region

   ''' <summary>
   ''' Siehe <see cref="IUndoRedoable.Categories"/>
   ''' </summary>
   Public ReadOnly Property Categories As IEnumerable(Of String) Implements IUndoRedoable.Categories
      Get
         Return Me._Categories
      End Get
   End Property


   Public ReadOnly Property CloneValues As Boolean
      <DebuggerStepThrough()>
      Get
         Return Me._CloneValues
      End Get
   End Property

   Public ReadOnly Property RefUndoRedoManager As UndoRedoManager
      <DebuggerStepThrough()>
      Get
         Return Me._RefUndoRedoManager
      End Get
   End Property

   ''' <summary>
   ''' Wenn diese Property <c>True</c> ist, wird die Synchronisierung des entsprechenden Undo-Wertes
   ''' auf die Eigenschaft innerhalb des selben UndoContainers ausgeführt, werden auch die Properties
   ''' entsprechender Items synchronisiert
   ''' </summary>
   ''' <value>Bei <c>True</c> wird ein Löschen und neu Schreiben bei Undo und Redo vermieden.</value>
   Public Property SynchronousSequence As Boolean
      Get
         Return Me._SynchronousSequence
      End Get
      Set(ByVal value As Boolean)
         Me._SynchronousSequence = value
      End Set
   End Property

   Public ReadOnly Property Title As String Implements IUndoItem(Of T).Title
      <DebuggerStepThrough()>
      Get
         Return Me._Title
      End Get
   End Property

   ''' <summary>
   ''' Liefert die Anzahl an Elementen, die mittels <see cref="IUndoRedoable.Undo(Int32)"/> rückgängig gemacht werden können
   ''' </summary>
   Public ReadOnly Property UndoCount As Integer
      Get
         ' The top element is the current version, not an undo step. For example, 3 stored
         ' versions give 2 possible undos.
         Return Me.UndoStack.Count - 1
      End Get
   End Property

   Public Overrides Function ToString() As String
      Return String.Format("UndoRedoItem(Of{0}), UndoCount={1}, LastRecord={2}", GetType(T).ToString, Me.UndoCount, Me.CurrentVersion)
   End Function

   ''' <param name="Modus">Dieser Parameter gibt an, wohin die verschobenen Elemente geschrieben werden sollen</param>
   ''' <param name="Count">Dieser Parameter gibt die Anzahl an Elementen an, die verschoben werden sollen.
   ''' Der 1. Parameter gibt zusätzlich an, in welche Richtung das Verschieben gehen soll</param>
   ''' <remarks>Es wird niemals das letzte Element aus dem Undo verschoben (es muss immer mindestens 1 Element im 
   ''' Stack verbleiben -> Die aktuelle Version).</remarks>
   Private Sub DoUndoRedo(ByVal Modus As UndoRedoModus, ByVal Count As Integer)
      ' A count of zero or less returns without moving anything and without raising
      ' ItemChanged.
      If Count <= 0 Then Return
      ' Undo must leave at least one element, because the top is CurrentVersion. For example,
      ' with 3 undo entries a count of 2 is allowed and 3 throws. Redo may empty the redo stack
      ' completely.
      If (Modus = UndoRedoModus.Undo AndAlso Me.UndoStack.Count - Count < 1) OrElse
         (Modus = UndoRedoModus.Redo AndAlso Me.RedoStack.Count - Count < 0) Then _
         Throw New ArgumentException("Die angefordterte Anzahl an Umschichtungen übersteigt die Anzahl der umschichtbaren Elemente")
      ' Each element popped from one stack is pushed onto the other, so the version undone last
      ' is the first one redone.
      Dim RecordStackFrom = If(Modus = UndoRedoModus.Undo, UndoStack, RedoStack)
      Dim RecordStackTo = If(Modus = UndoRedoModus.Redo, UndoStack, RedoStack)
      ' Captured before moving, because CurrentVersion reads the top of UndoStack, which
      ' changes in the loop.
      Dim OldVal = CurrentVersion
      For i As Integer = 1 To Count
         RecordStackTo.Push(RecordStackFrom.Pop)
      Next
      ' After undo or redo, the next added version always starts its own entry and is not
      ' merged into the previous container.
      Me.CanSyncNextVal = False
      Me.OnItemChanged(Me.CurrentVersion, OldVal, Modus)
   End Sub

   ''' <param name="count">Die Anzahl an Vorgängen, die mittels Undo rückgängig gemacht werden sollen</param>
   ''' <remarks>Methode ist Freigabe der Funktionalität des Interfaces gedacht (um nicht öffentlich genutzt zu werden)</remarks>
   Private Sub Undo(ByVal count As Integer) Implements IUndoRedoable.Undo
      Me.DoUndoRedo(UndoRedoModus.Undo, count)
   End Sub

   ''' <param name="count">Die Anzahl an Vorgängen, die mittels Redo rückgängig gemacht werden sollen</param>
   ''' <remarks>Methode ist Freigabe der Funktionalität des Interfaces gedacht (um nicht öffentlich genutzt zu werden)</remarks>
   Private Sub Redo(ByVal count As Integer) Implements IUndoRedoable.Redo
      Me.DoUndoRedo(UndoRedoModus.Redo, count)
   End Sub

   ''' <summary>
   ''' Liefert den aktuellen Arbeitswert
   ''' </summary>
   Public ReadOnly Property CurrentVersion As T
      Get
         Return Me.UndoStack.Peek
      End Get
   End Property

   ''' <summary>
   ''' Ändert das letzte Element <see cref="CurrentVersion"/>, ohne ein Undo-Element hinzuzufügen.
   ''' </summary>
   ''' <returns>Liefert, ob eine Änderung vorgenommen wurde</returns>
   Public Function ChangeLastUndoItem(ByVal value As T) As Boolean Implements IUndoItem(Of T).ChangeLastUndoItem
      ' The current version is taken off first and put back if adding the new value fails, for
      ' example when cloning throws. The stack therefore never loses its top. No event is
      ' raised and the manager is not notified.
      Dim OldVal As T = Me.UndoStack.Pop()
      Try
         Me.AddUndItemInternal(value)
         ' This compares the old top with the passed value, not with its clone. A change from a
         ' value to Nothing returns False.
         Return (OldVal Is Nothing AndAlso value IsNot Nothing) OrElse (OldVal IsNot Nothing AndAlso Not OldVal.Equals(value))
      Catch ex As Exception
         Me.UndoStack.Push(OldVal)
         Throw
      End Try
   End Function

   ''' <summary>
   ''' Diese Methode führt <see cref="AddUndoItem"/> aus, wenn ein neuer Value vorliegt
   ''' </summary>
   ''' <param name="value">Neuer Value</param>
   ''' <remarks>Der neue Value wird mit <see cref="CurrentVersion"/> verglichen. Falls neuer Value = akt. Value, wird nichts gemacht.
   ''' Ist die Undo-Aufzeichnung abgeschaltet, wird nur die letzte Version ersetzt.
   ''' </remarks>
   Public Function CheckForChanges(ByVal value As T, Optional ByVal alternateTitle As String = Nothing) As Boolean _
      Implements IUndoItem(Of T).CheckForChanges
      ' suspendUpdates is True while ItemChanged handlers run, so values written back by those
      ' handlers are not recorded again. Object.Equals also treats two Nothing values as equal.
      If Not Me.suspendUpdates AndAlso Not Object.Equals(Me.CurrentVersion, value) Then
         ' When the manager is not recording, the top version is replaced in place instead of
         ' pushed. The method still returns True.
         If Not Me.RefUndoRedoManager.EnableUndoRedo Then
            Me.ChangeLastUndoItem(value)
         Else
            Me.AddUndoItem(value, alternateTitle)
         End If
         Return True
      Else
         Return False
      End If
   End Function

   ''' <summary>
   ''' Wenn der UndoRedoManager auf Aufzeichnung geschaltet und eine UndoContainer offen ist,
   ''' wird die aktuelle Version als Undo-Eintrag hinzugefügt.
   ''' </summary>
   Public Sub EnsureExistingInOpenUndoContainer() Implements IUndoRedoable.EnsureExistingInOpenUndoContainer
      If Me.RefUndoRedoManager.EnableUndoRedo AndAlso Me.RefUndoRedoManager.UndoContainerIsOpen Then
         ' This pushes the unchanged current value, so the item gets an entry in the open
         ' container even without a change.
         Me.AddUndoItem(Me.CurrentVersion)
      End If
   End Sub

   ''' <param name="value">Der neue Wert, der in den Undo-Stack geschoben wird.</param>
   Public Sub AddUndoItem(ByVal value As T, Optional ByVal alternateTitle As String = Nothing) _
      Implements IUndoItem(Of T).AddUndoItem
      ' The version is pushed before the manager is told about it. The flags use CanSyncNextVal
      ' as it was before this call.
      Me.AddUndItemInternal(value)
      Dim flags As UndoItemProperties = UndoItemProperties.None
      If Me.SynchronousSequence Then
         flags = flags Or UndoItemProperties.SynchronousSequence
      End If
      If Me.CanSyncNextVal Then
         flags = flags Or UndoItemProperties.CanIntegrateInPreviousUndoContainer
      End If
      ' Only Nothing falls back to Title; an empty alternate title is passed on as it is.
      Me.RefUndoRedoManager.AddNewUndoAction(Me, If(alternateTitle Is Nothing, Me.Title, alternateTitle), flags)
      ' The first add after construction, undo, redo or CutAutoSyncValue is never marked as
      ' mergeable. Later adds are mergeable only while AutoSyncValue is True.
      Me.CanSyncNextVal = Me.AutoSyncValue
   End Sub

   Private Sub AddUndItemInternal(ByVal value As T)
      If Me.CloneValues Then
         ' The value is cloned at insertion, so the caller can keep changing its object without
         ' altering stored versions.
         value = Clone(value)
      End If
      Me.UndoStack.Push(value)
   End Sub

   ''' <summary>
   ''' Setzt innerhalb des Stack-Ausschnitts <paramref name="indexesFromTopOfStack"/> alle Elemente 
   ''' an den übergebenen Indexpositionen auf den Standardwert zurück und gibt die alten Versionen frei
   ''' </summary>
   Private Sub MarkVersionsAsUnused(ByVal indexesFromTopOfStack As IReadOnlyCollection(Of Integer)) _
      Implements IUndoRedoable.MarkVersionsAsUnused
      ' An empty collection changes nothing.
      If indexesFromTopOfStack.Any() Then
         ' This is the number of top elements lifted off. For example, indexes {1, 3} give
         ' count 4: slots 0 and 2 are kept, slots 1 and 3 become Nothing.
         Dim count = indexesFromTopOfStack.Max() + 1
         ' Index 0 is CurrentVersion and must stay.
         If indexesFromTopOfStack.Min() <= 0 Then _
            Throw New ArgumentException($"Der erste zu entfernende Index ist kleiner gleich 0. " &
                                        $"Das oberste Undo-Item mit dem Index 0 kann nicht nicht zurückrollbar " &
                                        $"sein (es wird u.a. für CurrentElement benötigt).")
         ' The bottom element is never reached. For example, 5 stored versions give UndoCount
         ' 4, so the largest allowed index is 3.
         If count > Me.UndoCount Then _
            Throw New ArgumentException($"Es können nicht mehr Elemente aus dem Stack entfernt werden, als " &
                                        $"umschichtbar sind.", "indexesFromTopOfStack")

         ' Hilfs-Stack, um Undo-Elemente nach unten zu verschieben
         Dim auxStack As New Stack(Of T)
         ' Popping into auxStack reverses the order, and popping back restores it, so only the
         ' marked slots change.
         For i = 0 To count - 1
            If indexesFromTopOfStack.Contains(i) Then
               ' The version is popped before DestroyVersion, so the reference check sees the
               ' remaining slots; slots already lifted into auxStack are checked here.
               Dim version = Me.UndoStack.Pop()
               If Not auxStack.Any(Function(x) Object.ReferenceEquals(x, version)) Then Me.DestroyVersion(version)
               ' Nothing keeps the slot so positions below stay the same. For value types this
               ' stores the default value.
               auxStack.Push(Nothing)
            Else
               auxStack.Push(Me.UndoStack.Pop())
            End If
         Next
         While auxStack.Any
            Me.UndoStack.Push(auxStack.Pop())
         End While
      End If
   End Sub

   ''' <summary>
   ''' Löscht alle Redo-Versionen ersatzlos aus dem internen Stack (sofern vorhanden).
   ''' </summary>
   Private Sub ClearRedoVersions() Implements IUndoRedoable.ClearRedoVersions
      While Me.RedoStack.Count > 0
         Me.DestroyVersion(Me.RedoStack.Pop)
      End While
   End Sub

   ''' <summary>
   ''' Eine Version wird nicht weiter im Undo oder Redo-Stack verwaltet und wird daher evtl. Freigegeben
   ''' </summary>
   Private Sub DestroyVersion(ByVal version As T)
      Dim disposable = TryCast(version, IDisposable)
      If disposable IsNot Nothing Then
         ' The same instance may sit in more than one slot. It is disposed only when no
         ' remaining undo or redo slot holds it.
         If Not Me.UndoStack.Concat(Me.RedoStack).OfType(Of IDisposable).Any(Function(x) x Is disposable) Then
            disposable.Dispose()
         End If
      End If
   End Sub

   ''' <summary>
   ''' Löscht sämtliche Versions-Elemente unwiederruflich (also alle gespeicherten Undo/Redo-Werte).
   ''' </summary>
   ''' <remarks>
   ''' Der Wert <see cref="CurrentVersion"/> bleibt jedoch weiterhin gesetzt!
   ''' #-#
   ''' Wird eine Unterklasse verwendet, die das Interface IDisposable (.dispose()-Methode) 
   ''' implementiert, wird der dispose()-Aufruf ausgelöst
   ''' </remarks>
   Private Sub ClearVersions() Implements IUndoRedoable.ClearVersions
      ClearVersions(True)
   End Sub

   ''' <summary>
   ''' Löscht sämtliche Versions-Elemente unwiederruflich (also alle gespeicherten Undo/Redo-Werte).
   ''' </summary>
   ''' <param name="keepFirstElement">Wenn True, bleibt der Wert <see cref="CurrentVersion"/> erhalten.</param>
   ''' <remarks>
   ''' Wird eine Unterklasse verwendet, die das Interface IDisposable (.dispose()-Methode) 
   ''' implementiert, wird der dispose()-Aufruf ausgelöst
   ''' </remarks>
   Private Sub ClearVersions(ByVal keepFirstElement As Boolean)
      Dim keptVersion As T = Nothing
      ' On an empty stack nothing is kept.
      Dim keepVersion As Boolean = keepFirstElement AndAlso Me.UndoStack.Count > 0
      If keepVersion Then keptVersion = Me.UndoStack.Pop()
      While Me.UndoStack.Count > 0
         Dim disposeableItem = TryCast(Me.UndoStack.Pop, IDisposable)
         If disposeableItem IsNot Nothing AndAlso Not (keepVersion AndAlso Object.ReferenceEquals(disposeableItem, keptVersion)) Then
            disposeableItem.Dispose()
         End If
      End While
      ' The kept version is pushed back before the redo versions are destroyed, so
      ' DestroyVersion still finds it as a remaining reference.
      If keepVersion Then Me.UndoStack.Push(keptVersion)
      Me.ClearRedoVersions()
   End Sub

   ''' <summary>
   ''' Löst <see cref="ItemChanged"/> aus. Bei <see cref="CloneValues"/> werden Klone der Werte übergeben.
   ''' </summary>
   Private Sub OnItemChanged(ByVal NewItemVersion As T, ByVal OldItemVersion As T, ByVal Modus As UndoRedoModus)
      ' While handlers run, CheckForChanges returns False without recording anything.
      Me.suspendUpdates = True
      Try
      If Not Me.CloneValues Then
         RaiseEvent ItemChanged(Me, New UndoRedoItemChangedEventArgs(Of T)(NewItemVersion,
                                                                          OldItemVersion,
                                                                          Modus, False))
      Else
         ' Handlers get clones here, so changing the passed values does not alter the stored
         ' versions. The last argument tells receivers that they got clones.
         RaiseEvent ItemChanged(Me, New UndoRedoItemChangedEventArgs(Of T)(Clone(NewItemVersion),
                                                                          Clone(OldItemVersion),
                                                                          Modus, True))
      End If
      Finally
      Me.suspendUpdates = False
      End Try
   End Sub


   ''' <summary>
   ''' Vergleicht <see cref="CurrentVersion"/> mit <see cref="MarkedVersion"/>
   ''' </summary>
   Public ReadOnly Property IsMarkedVersion As Boolean Implements IUndoRedoable.IsMarkedVersion, IUndoItem(Of T).IsMarkedVersion
      Get
         ' Both Nothing counts as marked, and exactly one Nothing counts as not marked.
         ' Otherwise this uses the Equals of CurrentVersion.
         Return If(Me.CurrentVersion IsNot Nothing AndAlso Me.MarkedVersion IsNot Nothing AndAlso
                   Me.CurrentVersion.Equals(Me.MarkedVersion), True,
                   (Me.CurrentVersion Is Nothing) AndAlso (Me.MarkedVersion Is Nothing))
      End Get
   End Property

   ''' <summary>
   ''' Merkt <see cref="CurrentVersion"/> als gespeicherte Version (siehe <see cref="IsMarkedVersion"/>)
   ''' </summary>
   Public Sub SetMarkedVersion() Implements IUndoRedoable.SetMarkedVersion, IUndoItem(Of T).SetMarkedVersion
      ' This stores the instance that is on the stack, without cloning it.
      Me.MarkedVersion = Me.CurrentVersion
   End Sub

   ''' <summary>
   ''' Wenn <c>True</c>, darf die nächste hinzugefügte Version in den vorherigen UndoContainer
   ''' integriert werden.
   ''' </summary>
   Public Property AutoSyncValue As Boolean = False Implements IUndoItem(Of T).AutoSyncValue

   ''' <summary>
   ''' Markiert, dass beim nächsten Hinzufügen einer neuen Version ein neues Undo-Element erstellt wird
   ''' </summary>
   Public Sub CutAutoSyncValue() Implements IUndoItem(Of T).CutAutoSyncValue
      Me.CanSyncNextVal = False
   End Sub

   ''' <summary>
   ''' Erstellt einen Klon <paramref name="value"/> 
   ''' </summary>
   ''' <remarks>Hiermit wird value stets mit der gleichen Methode kopiert, um Folgefehler zu vermeiden.</remarks>
   Private Shared Function Clone(ByVal value As Object) As Object
      Dim objCopy As Object = value
      If ReferenceEquals(objCopy, value) Then
         Dim castToICloneable As ICloneable = TryCast(value, ICloneable)
         If castToICloneable IsNot Nothing Then
            ' ICloneable takes precedence over serialization. How deep the copy goes depends on
            ' that type's Clone.
            objCopy = castToICloneable.Clone
         ElseIf value IsNot Nothing Then
            Try
               Dim Buffer As Byte()
               Using stream As New MemoryStream()
                  ' A BinaryFormatter round trip gives an independent object graph. It requires
                  ' serializable types. The StreamingContext states are passed to the types'
                  ' serialization callbacks.
                  Dim formatter1 As New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.Clone))
                  formatter1.Serialize(stream, value)
                  stream.Flush()
                  Buffer = stream.ToArray
               End Using
               Using stream As New MemoryStream(Buffer)
                  Dim formatter As New BinaryFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
                  objCopy = formatter.Deserialize(stream)
               End Using
            Catch ex As Exception
               ' Every serialization failure is reported as ArgumentException, with the cause
               ' as the inner exception.
               Throw New ArgumentException("Dieses Objekt kann nicht geklont werden " &
                                           "(explizit oder implizit), was für UndoRedo aber erforderlich ist",
                                           "value", ex)
            End Try
         End If
      End If
      Return objCopy
   End Function

End Class
