''' <summary>
''' EventArgs für Benachrichtigungen über geänderte UndoRedo-Items
''' </summary>
''' <typeparam name="T">Datentyp des Items</typeparam>
<DebuggerStepThrough>
Public Class UndoRedoItemChangedEventArgs(Of T)
    Inherits EventArgs

    Public ReadOnly Property Modus As UndoRedoModus

    Public ReadOnly Property NewItemVersion As T

    Public ReadOnly Property OldItemVersion As T

    ''' <summary>
    ''' UndoRedoWrapper copies this flag unchanged when it re-raises an item's event under its key.
    ''' </summary>
    Public ReadOnly Property ItemsCloned As Boolean


    ''' <summary>
    ''' Stores all four arguments as given, without checks; UndoRedoWrapperItemChangedEventArgs
    ''' reuses this constructor and adds only ElementKey.
    ''' </summary>
    Public Sub New(newItemVersion As T, oldItemVersion As T, modus As UndoRedoModus, itemsCloned As Boolean)

        Me._NewItemVersion = newItemVersion
        Me._OldItemVersion = oldItemVersion
        Me._Modus = modus
        Me._ItemsCloned = itemsCloned

    End Sub

End Class
