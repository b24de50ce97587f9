Namespace Controls
    ''' <summary>
    ''' Legt fest, ob die Schaltfläche Rückgängig oder Wiederherstellen anzeigen soll.
    ''' </summary>
    Public Enum UndoRedoButtonStyle
        ''' <summary>
        ''' Schaltfläche zum Rückgängigmachen.
        ''' </summary>
        Undo

        ''' <summary>
        ''' Schaltfläche zum Wiederherstellen.
        ''' </summary>
        Redo
    End Enum

End Namespace
