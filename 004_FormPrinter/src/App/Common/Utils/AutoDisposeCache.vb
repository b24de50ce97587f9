Namespace App.Common.Utils
   ''' <summary>
   ''' Cache of disposable values by key with a capacity: when it is full, the least recently
   ''' used value is removed and disposed. Dispose disposes all values. Thread-safe.
   ''' </summary>
   Public Class AutoDisposeCache(Of TKey, TValue As IDisposable)
      Implements IDisposable

      Private ReadOnly capacity As Integer
      Private ReadOnly items As New Dictionary(Of TKey, LinkedListNode(Of KeyValuePair(Of TKey, TValue)))
      Private ReadOnly usage As New LinkedList(Of KeyValuePair(Of TKey, TValue))

      Public Sub New(capacity As Integer)
         If capacity < 1 Then Throw New ArgumentOutOfRangeException(NameOf(capacity))
         Me.capacity = capacity
      End Sub

      ''' <summary> The cached value of the key, made by factory if there is none. </summary>
      Public Function GetOrAdd(key As TKey, factory As Func(Of TKey, TValue)) As TValue
         SyncLock items
            Dim node As LinkedListNode(Of KeyValuePair(Of TKey, TValue)) = Nothing
            If items.TryGetValue(key, node) Then
               usage.Remove(node)
               usage.AddFirst(node)
               Return node.Value.Value
            End If
            Dim value = factory(key)
            node = usage.AddFirst(New KeyValuePair(Of TKey, TValue)(key, value))
            items(key) = node
            While items.Count > capacity
               Dim oldest = usage.Last
               usage.RemoveLast()
               items.Remove(oldest.Value.Key)
               oldest.Value.Value?.Dispose()
            End While
            Return value
         End SyncLock
      End Function

      Public ReadOnly Property Count As Integer
         Get
            SyncLock items
               Return items.Count
            End SyncLock
         End Get
      End Property

      Public Sub Dispose() Implements IDisposable.Dispose
         SyncLock items
            For Each entry In usage
               entry.Value?.Dispose()
            Next
            usage.Clear()
            items.Clear()
         End SyncLock
      End Sub
   End Class
End Namespace
