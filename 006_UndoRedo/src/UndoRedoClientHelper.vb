''' <summary>
''' Basisklasse der Helper, über welche ein Objekt seine Undo-Eigenschaften beim
''' <see cref="UndoRedoManager"/> anlegt, Änderungen meldet und UndoContainer öffnet.
''' Ohne Manager liefert <see cref="CreateInstance()"/> einen leeren Helper.
''' </summary>
Public MustInherit Class UndoRedoClientHelper
   Implements IDisposable

   ''' <summary>
   ''' Wird ausgelöst, wenn sich der Wert einer registrierten URProperty geändert hat
   ''' </summary>
   Public Event URPropertyValChanged As EventHandler(Of URPropertyValChangedEventArgs)

   ''' <summary>
   ''' The parameterless factory only hands the call on to UndoRedoHelperEmpty.CreateInstance.
   ''' Callers therefore work against this base type whether or not a manager exists.
   ''' </summary>
   Public Shared Function CreateInstance() As UndoRedoClientHelper
      Return UndoRedoHelperEmpty.CreateInstance()
   End Function

   ''' <summary>
   ''' This overload passes the manager on to UndoRedoClientHelperImpl.CreateInstance and returns
   ''' that result as the base type.
   ''' </summary>
   Public Shared Function CreateInstance(ByVal URManager As UndoRedoManager) As UndoRedoClientHelper
      Return UndoRedoClientHelperImpl.CreateInstance(URManager)
   End Function

   ''' <summary>
   ''' Registers an existing IUndoItem together with the handler that receives its value changes. It
   ''' returns an IUndoItem(Of T), so the caller keeps a reference to the registered item.
   ''' </summary>
   Public MustOverride Function AddURProperty(Of T)(ByVal URProperty As IUndoItem(Of T),
                                                  ByVal updateValueAction As EventHandler(Of UndoRedoItemChangedEventArgs(Of T))
                                                  ) As IUndoItem(Of T)

   ''' <summary>
   ''' This is the full form that derived helpers implement. The overload below reaches it by
   ''' wrapping its Action(Of T). When the optional arguments are left out, categories is Nothing,
   ''' autoSyncVal and synchronousSequence are False, and cloneValues is True.
   ''' </summary>
   Public MustOverride Function CreateURProperty(Of T)(ByVal initialVal As T,
                                                     ByVal title As String,
                                                     ByVal updateValueAction As EventHandler(Of UndoRedoItemChangedEventArgs(Of T)),
                                                     Optional ByVal categories As IEnumerable(Of String) = Nothing,
                                                     Optional ByVal autoSyncVal As Boolean = False,
                                                     Optional ByVal synchronousSequence As Boolean = False,
                                                     Optional ByVal cloneValues As Boolean = True
                                                     ) As IUndoItem(Of T)

   ''' <summary>
   ''' Wie <see cref="CreateURProperty(Of T)(T, String, EventHandler(Of UndoRedoItemChangedEventArgs(Of T)), IEnumerable(Of String), Boolean, Boolean, Boolean)"/>,
   ''' die Aktion bekommt nur den neuen Wert.
   ''' </summary>
   Public Function CreateURProperty(Of T)(ByVal initialVal As T,
                                         ByVal title As String,
                                         ByVal updateValueAction As Action(Of T),
                                         Optional ByVal categories As IEnumerable(Of String) = Nothing,
                                         Optional ByVal autoSyncVal As Boolean = False,
                                         Optional ByVal synchronousSequence As Boolean = False,
                                         Optional ByVal cloneValues As Boolean = True
                                         ) As IUndoItem(Of T)
      ' The check runs before wrapping. Without it, a null action would be captured in the lambda
      ' and fail only on the first value change, far from the call that caused it.
      If updateValueAction Is Nothing Then Throw New ArgumentNullException("updateValueAction")
      ' The lambda declares two typed parameters, so it cannot convert to Action(Of T). Overload
      ' resolution therefore picks the MustOverride version instead of calling this method again.
      ' The lambda drops sender and passes on only e.NewItemVersion, and the remaining arguments
      ' go through unchanged.
      Return Me.CreateURProperty(Of T)(initialVal, title,
                                       Sub(sender As Object, e As UndoRedoItemChangedEventArgs(Of T)) updateValueAction(e.NewItemVersion),
                                       categories, autoSyncVal, synchronousSequence, cloneValues)
   End Function

   Public MustOverride Property Mode As URHelperMode
   Public MustOverride ReadOnly Property UndoRedoManager As UndoRedoManager
   Public MustOverride ReadOnly Property URItemChanging As Boolean
   Public MustOverride Sub AddUndoItem(Of T)(ByVal URItem As IUndoItem(Of T), ByVal value As T, Optional ByVal alternateTitle As String = Nothing)
   Public MustOverride Function CheckForChanges(Of T)(ByVal URItem As IUndoItem(Of T), ByVal value As T, Optional ByVal alternateTitle As String = Nothing) As Boolean
   Public MustOverride Sub WrapUndoFunc(ByVal action As Action)
   Public MustOverride ReadOnly Property UndoContainerIsOpen As Boolean
   ''' <summary>
   ''' OpenUndoContainer and CloseUndoContainer are a pair, and UndoContainerIsOpen reports which
   ''' state the helper is in.
   ''' </summary>
   Public MustOverride Sub OpenUndoContainer(Optional ByVal containerTitle As String = Nothing)
   Public MustOverride Sub CloseUndoContainer()

   ''' <summary>
   ''' In VB a derived class cannot RaiseEvent an event declared in its base. Subclasses therefore
   ''' raise URPropertyValChanged through this method, with the helper itself as sender.
   ''' </summary>
   Protected Overridable Sub OnURPropertyValChanged(ByVal e As URPropertyValChangedEventArgs)
      RaiseEvent URPropertyValChanged(Me, e)
   End Sub

   ''' <summary>
   ''' The empty base body lets subclasses release their own resources by overriding. Dispose()
   ''' always calls it with True.
   ''' </summary>
   Protected Overridable Sub Dispose(disposing As Boolean)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      ' Tells the GC to skip finalization. This class declares no finalizer itself.
      GC.SuppressFinalize(Me)
   End Sub
End Class

''' <summary>
''' Konstanten der Undo-Bibliothek
''' </summary>
Public Module Constants
   ''' <summary>
   ''' Kategorie, der ein Undo-Element ohne eigene Kategorien angehört
   ''' </summary>
   Public Const UndoCategory_Default As String = "Default"
End Module
