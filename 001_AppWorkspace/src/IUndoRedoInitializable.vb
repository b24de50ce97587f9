' Declares one method through which an implementing object is handed an UndoRedoManager.
Imports UndoRedo

Public Interface IUndoRedoInitializable
    Sub InitializeUndoRedo(ByVal manager As UndoRedoManager)
End Interface
