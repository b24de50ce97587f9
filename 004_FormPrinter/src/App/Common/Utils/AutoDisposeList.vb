Imports System.Collections.ObjectModel


Namespace App.Common.Utils
''' <summary>
''' A list that automatically disposes all list elements when removed or at destruction
''' </summary>
Public Class AutoDisposeList(Of T As IDisposable)
    Inherits Collection(Of T)
    Implements IDisposable

    ''' <summary>
    ''' Reads the item before removing it, because afterwards the index no longer points to it.
    ''' Nothing entries are removed without a dispose call.
    ''' </summary>
    Protected Overrides Sub RemoveItem(index As Integer)
        Dim item = Me(index)
        MyBase.RemoveItem(index)
        DisposeItem(item)
    End Sub

    ''' <summary>
    ''' Removes the item without disposing it, so the caller keeps ownership of it.
    ''' </summary>
    Public Sub UnloadItem(Index As Integer)
        MyBase.RemoveItem(Index)
    End Sub

    ''' <summary>
    ''' Calls the base directly to bypass the disposing ClearItems override. The items stay alive
    ''' and belong to whoever still holds them.
    ''' </summary>
    Public Sub UnloadAll()
        MyBase.ClearItems()
    End Sub

    ''' <summary>
    ''' Removes all items from the list
    ''' </summary>
    Protected Overrides Sub ClearItems()
        ' Disposes every item before the base clears the list, skipping Nothing entries.
        For Each item As T In Me.Items
            DisposeItem(item)
        Next
        MyBase.ClearItems()
    End Sub

    ''' <summary>
    ''' Replaces an item with another and disposes the one that was replaced
    ''' </summary>
    ''' <param name="index">The index to replace the item at</param>
    ''' <param name="item">The item that should replace the one beeing replaced</param>
    Protected Overrides Sub SetItem(index As Integer, item As T)
        Dim itemToDispose = Me(index)
        MyBase.SetItem(index, item)
        DisposeItem(itemToDispose)
    End Sub

    Private Sub DisposeItem(ByVal item As T)
        If item IsNot Nothing Then
            item.Dispose()
        End If
    End Sub

    ' IDisposable
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Clear goes through the ClearItems override, so every item is disposed here.
                Me.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
