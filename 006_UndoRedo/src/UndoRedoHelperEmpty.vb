''' <summary>
''' Empty-Implementierung des <see cref="UndoRedoClientHelper"/> -Interfaces, 
''' die nichts macht, wenn nicht Objekte an diese übergeben werden, die 
''' auch über den 2. Grad an unterliegenden Verschachtelungsstufen nichts
''' machen.
''' </summary>
Friend Class UndoRedoHelperEmpty
   Inherits UndoRedoClientHelper
   ''' <summary>
   ''' Private so that instances come only from CreateInstance.
   ''' </summary>
   Private Sub New()
   End Sub

   Overloads Shared Function CreateInstance() As UndoRedoHelperEmpty
      Return New UndoRedoHelperEmpty()
   End Function

   ''' <summary>
   ''' No manager exists here, so registering and creating properties always throw instead of
   ''' returning an item.
   ''' </summary>
   Public Overrides Function AddURProperty(Of T)(ByVal URProperty As IUndoItem(Of T), ByVal updateValueAction As EventHandler(Of UndoRedoItemChangedEventArgs(Of T))) As IUndoItem(Of T)
      Throw New InvalidOperationException(
         "Das URProperty konnte nicht hinzugefügt werden, da der UndoRedoManager im Helper nicht festgelegt wurde")
   End Function

   Public Overrides Function CreateURProperty(Of T)(initialVal As T, title As String, updateValueAction As EventHandler(Of UndoRedoItemChangedEventArgs(Of T)), Optional categories As IEnumerable(Of String) = Nothing, Optional autoSyncVal As Boolean = False, Optional synchronousSequence As Boolean = False, Optional cloneValues As Boolean = True) As IUndoItem(Of T)
      Throw New InvalidOperationException(
         "Das URProperty konnte nicht erzeugt werden, da der UndoRedoManager im Helper nicht festgelegt wurde")
   End Function

   ''' <summary>
   ''' Stored but never read in this class, so setting a mode changes no behavior.
   ''' </summary>
   Public Overrides Property Mode As URHelperMode
   Public Overrides ReadOnly Property UndoRedoManager As UndoRedoManager
      Get
         ' Nothing marks this helper as having no manager.
         Return Nothing
      End Get
   End Property

   Private _URItemChanging As Boolean = False
   Public Overrides ReadOnly Property URItemChanging As Boolean
      Get
         Return _URItemChanging
      End Get
   End Property

   Public Overrides Sub AddUndoItem(Of T)(URItem As IUndoItem(Of T), value As T, Optional alternateTitle As String = Nothing)
      ' Only Nothing is accepted, because no item can be registered with this helper; any real
      ' item throws.
      If URItem IsNot Nothing Then Throw New ArgumentException("Das URItem wurde nicht mit diesem Helper erzeugt", "URItem")
      If disposedValue Then Throw New ObjectDisposedException("EmptyUndoRedoHelper")
   End Sub

   Public Overrides Function CheckForChanges(Of T)(URItem As IUndoItem(Of T), value As T, Optional alternateTitle As String = Nothing) As Boolean
      If URItem IsNot Nothing Then Throw New ArgumentException("Das URItem wurde nicht mit diesem Helper erzeugt", "URItem")
      If disposedValue Then Throw New ObjectDisposedException("EmptyUndoRedoHelper")
      ' Always reports a change even though nothing is recorded.
      Return True
   End Function

   Public Overrides Sub WrapUndoFunc(ByVal action As Action)
      If action Is Nothing Then Throw New ArgumentNullException("action")
      ' Toggles the flag as the full helper does, so URItemChanging reads True while the action
      ' runs.
      Me._URItemChanging = True
      Try
         ' Auszuführende Aktion
         action.Invoke()
      Finally
         Me._URItemChanging = False
      End Try
   End Sub

   Public Overrides ReadOnly Property UndoContainerIsOpen As Boolean
      Get
         Return URContainerOpenCount > 0
      End Get
   End Property

   Private URContainerOpenCount As Integer = 0

   Public Overrides Sub OpenUndoContainer(Optional ByVal containerTitle As String = Nothing)
      ' Only counted, with no manager call, so opens and closes must still balance as in the full
      ' helper.
      URContainerOpenCount += 1
   End Sub

   Public Overrides Sub CloseUndoContainer()
      If URContainerOpenCount > 0 Then
         URContainerOpenCount -= 1
      ElseIf URContainerOpenCount = 0 Then
         Throw New InvalidOperationException(
            "Es wurde ein UndoContainer geschlossen, der über diesen UndoRedoClientHelper nicht geöffnet wurde.")
      End If
   End Sub

   Private disposedValue As Boolean

   ''' <summary>
   ''' Owns nothing to release, so it only sets the flag and calls the base class.
   ''' </summary>
   Protected Overrides Sub Dispose(disposing As Boolean)
      If Not Me.disposedValue Then
         If disposing Then
         End If
      End If
      Me.disposedValue = True
      MyBase.Dispose(disposing)
   End Sub

End Class
