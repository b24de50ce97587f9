''' <summary>
''' Tracks the undo-capable properties of one client for a fixed UndoRedoManager and routes the
''' client's value changes into them according to Mode. Properties are registered through
''' AddURProperty; CreateURProperty first builds an UndoRedoItem bound to the same manager.
''' Registration hooks ItemChanged, so undo and redo replays call the client's update callback while
''' _URItemChanging is set. AddUndoItem and CheckForChanges accept only registered items and return
''' early during such replays or inside WrapUndoFunc, so writes caused by undo itself are not
''' recorded again. Outside Normal mode they overwrite the last entry instead of pushing a new one,
''' and container opens are counted so this helper closes only what it opened.
''' </summary>
Friend Class UndoRedoClientHelperImpl
   Inherits UndoRedoClientHelper

   ''' <summary>
   ''' Listet alle registrierten URPropertys
   ''' </summary>
   Private ReadOnly undoProperties As New HashSet(Of IUndoRedoable)

   ''' <summary>
   ''' Unveränderbarer eigentümer <see cref="UndoRedoManager"/>-Objekt dieses Helpers
   ''' </summary>
   Private ReadOnly _URManager As UndoRedoManager

   ''' <summary>
   ''' True only while an ItemChanged replay or a WrapUndoFunc action runs; AddUndoItem and
   ''' CheckForChanges read it through URItemChanging to skip recording.
   ''' </summary>
   Private _URItemChanging As Boolean = False
   Private _Mode As URHelperMode = URHelperMode.Normal
   ''' <summary>
   ''' Containers opened through this helper and not yet closed; CloseUndoContainer uses it to
   ''' reject a close with no matching open.
   ''' </summary>
   Private URContainerOpenCount As Integer = 0
   Private disposedValue As Boolean

   ''' <summary>
   ''' Private so that instances come only from CreateInstance; the manager is fixed here and cannot
   ''' be replaced later.
   ''' </summary>
   Private Sub New(ByVal URManager As UndoRedoManager)
      If URManager Is Nothing Then Throw New ArgumentNullException("URManager")
      Me._URManager = URManager
   End Sub

   Overloads Shared Function CreateInstance(ByVal URManager As UndoRedoManager) As UndoRedoClientHelperImpl
      Return New UndoRedoClientHelperImpl(URManager)
   End Function

   Public Overrides Function AddURProperty(Of T)(ByVal UndoProperty As IUndoItem(Of T),
                                                 ByVal updateValueAction As EventHandler(Of UndoRedoItemChangedEventArgs(Of T))
                                                 ) As IUndoItem(Of T)
      If Me.disposedValue Then Throw New ObjectDisposedException("UndoRedoClientHelper")
      If UndoProperty Is Nothing Then Throw New ArgumentNullException("UndoProperty")
      If updateValueAction Is Nothing Then Throw New ArgumentNullException("updateValueAction")
      ' Membership in this set is what AddUndoItem and CheckForChanges require, and Dispose
      ' disposes every member.
      Me.undoProperties.Add(UndoProperty)
      ' During an undo or redo the flag is raised before the client callback runs, so if the
      ' callback writes the restored value back through AddUndoItem or CheckForChanges, nothing
      ' new is recorded; Finally clears it even when the callback throws.
      AddHandler UndoProperty.ItemChanged,
         Sub(sender As Object, e As UndoRedoItemChangedEventArgs(Of T))
            Me._URItemChanging = True
            Try
               ' Aktualisieren, falls Parent auf UndoRedoItem-instanz referiert
               updateValueAction.Invoke(sender, e)
               ' Selbst auslösen
               Me.OnURPropertyValChanged(UndoProperty)
            Finally
               Me._URItemChanging = False
            End Try
         End Sub
      Return UndoProperty
   End Function


   Public Overrides Function CreateURProperty(Of T)(ByVal initialVal As T,
                                                   ByVal title As String,
                                                   ByVal updateValueAction As EventHandler(Of UndoRedoItemChangedEventArgs(Of T)),
                                                   Optional ByVal categories As IEnumerable(Of String) = Nothing,
                                                   Optional ByVal autoSyncVal As Boolean = False,
                                                   Optional ByVal synchronousSequence As Boolean = False,
                                                   Optional ByVal cloneValues As Boolean = True
                                                   ) As IUndoItem(Of T)
      If disposedValue Then Throw New ObjectDisposedException("UndoRedoClientHelper")
      If updateValueAction Is Nothing Then Throw New ArgumentNullException("updateValueAction")
      ' The item is bound to this helper's manager, so its entries land in the same manager this
      ' helper opens containers on.
      Dim ret = New UndoRedoItem(Of T)(initialVal, title, Me.UndoRedoManager,
                                      categories, autoSyncVal, synchronousSequence, cloneValues)
      Me.AddURProperty(Of T)(ret, updateValueAction)
      Return ret
   End Function

   ''' <summary>
   ''' Falls <c>True</c>, werden neue Undo-Einträge angelegt (Modus <see cref="URHelperMode.Normal"/>)
   ''' </summary>
   Private ReadOnly Property NewUndoEntriesAllowed As Boolean
      Get
         ' Any mode other than Normal makes changes overwrite the top entry of the item instead of
         ' adding one.
         Return Me.Mode = URHelperMode.Normal
      End Get
   End Property

   Public Overrides Property Mode As URHelperMode
      Get
         Return _Mode
      End Get
      Set(ByVal value As URHelperMode)
         Me._Mode = value
      End Set
   End Property

   Public Overrides ReadOnly Property UndoRedoManager As UndoRedoManager
      Get
         Return Me._URManager
      End Get
   End Property

   Public Overrides ReadOnly Property URItemChanging As Boolean
      Get
         Return _URItemChanging
      End Get
   End Property

   Public Overrides Sub AddUndoItem(Of T)(ByVal URItem As IUndoItem(Of T),
                                          ByVal value As T,
                                          Optional ByVal alternateTitle As String = Nothing)
      If URItem Is Nothing Then Throw New ArgumentNullException("URItem")
      If Not undoProperties.Contains(URItem) Then Throw New ArgumentException("URItem muss im Helper registriert sein", "URItem")
      If Me.disposedValue Then Throw New ObjectDisposedException("UndoRedoClientHelper")

      ' A change made while replaying is dropped entirely, and no URPropertyValChanged is raised
      ' for it.
      If Me.URItemChanging Then Exit Sub

      ' In Normal mode a new entry is pushed and reported to the manager; otherwise the current
      ' version is replaced via UpdateLastUndoItem.
      If Me.NewUndoEntriesAllowed Then
         URItem.AddUndoItem(value, alternateTitle)
      Else
         Me.UpdateLastUndoItem(URItem, value)
      End If
      Me.OnURPropertyValChanged(URItem)
   End Sub

   Public Overrides Function CheckForChanges(Of T)(ByVal URItem As IUndoItem(Of T),
                                             ByVal value As T,
                                             Optional ByVal alternateTitle As String = Nothing
                                                   ) As Boolean
      If URItem Is Nothing Then Throw New ArgumentNullException("URItem")
      If Not undoProperties.Contains(URItem) Then Throw New ArgumentException("URItem muss im Helper registriert sein", "URItem")
      If disposedValue Then Throw New ObjectDisposedException("UndoRedoClientHelper")

      ' Reports True without comparing or recording, so the caller treats the value as changed
      ' during a replay.
      If Me.URItemChanging Then
         Return True
      End If

      ' In Normal mode the item compares against its current version and may add an entry;
      ' otherwise the result is whether overwriting the top entry changed it. The event fires only
      ' on a real change.
      Dim hasChanged = If(Me.NewUndoEntriesAllowed,
                          URItem.CheckForChanges(value, alternateTitle),
                          Me.UpdateLastUndoItem(URItem, value))
      If hasChanged Then
         Me.OnURPropertyValChanged(URItem)
      End If
      Return hasChanged
   End Function

   ''' <summary>
   ''' Updates Values eines Items, ohne neuen UndoContainer zu erzeugen.
   ''' </summary>
   ''' <typeparam name="T">Wertetyp</typeparam>
   ''' <param name="URItem">Item, das geändert wird</param>
   ''' <param name="value">Neuer Wert für das Item</param>
   ''' <returns>Liefert, ob eine Änderung feststand</returns>
   ''' <remarks>
   ''' Im Helper <see cref="Mode"/> <see cref="URHelperMode.ChangeLastItemMarkVersion"/>
   ''' wird der Wert, der mittels <paramref name="value"/> weitergegeben wird,
   ''' automatisch als gespeicherter Version <see cref="IUndoRedoable.IsMarkedVersion"/> 
   ''' übernommen.
   ''' </remarks>
   Private Function UpdateLastUndoItem(Of T)(ByVal URItem As IUndoItem(Of T),
                                               ByVal value As T) As Boolean
      Dim ret = URItem.ChangeLastUndoItem(value)
      ' In this mode the overwritten value also becomes the marked version, so IsMarkedVersion is
      ' True right after.
      If Me.Mode = URHelperMode.ChangeLastItemMarkVersion Then
         URItem.SetMarkedVersion()
      End If
      Return ret
   End Function

   Public Overrides Sub WrapUndoFunc(ByVal action As Action)
      If action Is Nothing Then Throw New ArgumentNullException("action")
      ' The same flag as during replays, so AddUndoItem and CheckForChanges calls made by the
      ' action are ignored.
      Me._URItemChanging = True
      Try
         ' Auszuführende Aktion
         action.Invoke()
      Finally
         Me._URItemChanging = False
      End Try
   End Sub

   Protected Overloads Sub OnURPropertyValChanged(ByVal prop As Object)
      ' The argument is cast to IUndoRedoable, so it must implement that interface as well;
      ' UndoRedoItem does.
      MyBase.OnURPropertyValChanged(New URPropertyValChangedEventArgs(CType(prop, IUndoRedoable)))
   End Sub

   Public Overrides ReadOnly Property UndoContainerIsOpen As Boolean
      Get
         Return Me.URContainerOpenCount > 0
      End Get
   End Property

   Public Overrides Sub OpenUndoContainer(Optional ByVal containerTitle As String = Nothing)
      ' The counter is raised only after the manager call returns, so a throwing open leaves the
      ' count unchanged.
      Me.UndoRedoManager.OpenUndoContainer(containerTitle)
      Me.URContainerOpenCount += 1
   End Sub

   Public Overrides Sub CloseUndoContainer()
      ' Example: after two opens, two closes forward to the manager and bring the count to 0; a
      ' third close throws instead of closing a container opened elsewhere.
      If Me.URContainerOpenCount > 0 Then
         Me.UndoRedoManager.CloseUndoContainer()
         Me.URContainerOpenCount -= 1
      ElseIf Me.URContainerOpenCount = 0 Then
         Throw New InvalidOperationException(
            "Es wurde ein UndoContainer geschlossen, der über diesen UndoRedoClientHelper nicht geöffnet wurde.")
      End If
   End Sub

   Protected Overrides Sub Dispose(disposing As Boolean)
      ' Registered items are disposed only on the first call with disposing True; the flag and the
      ' base call happen on every call.
      If Not Me.disposedValue Then
         If disposing Then
            For Each item As IUndoRedoable In Me.undoProperties
               item.Dispose()
            Next
         End If
      End If
      Me.disposedValue = True
      MyBase.Dispose(disposing)
   End Sub
End Class
