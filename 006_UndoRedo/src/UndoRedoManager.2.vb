Option Strict On

Partial Public NotInheritable Class UndoRedoManager

    ''' <summary>
    ''' Enumerates the atoms of the given actions, optionally walking each action's atoms backwards.
    ''' </summary>
    Private Shared Iterator Function EnumerateAtoms(ByVal actions As IEnumerable(Of URAction), ByVal reversed As Boolean) As IEnumerable(Of URAtom)
        For Each action As URAction In actions
            ' Reversal applies only within each action; the actions themselves keep the order the
            ' caller supplied.
            For Each atom As URAtom In If(reversed, action.Atoms.Reverse(), action.Atoms)
                Yield atom
            Next
        Next
    End Function

    ''' <summary>
    ''' Enumerates each element referenced by the atomic changes for the given mode, once.
    ''' </summary>
    Private Iterator Function ChangedElements(ByVal mode As ActionMode) As IEnumerable(Of IUndoRedoable)
        ' Repeats are detected through the elements' own equality and hash code.
        Dim seen As New HashSet(Of IUndoRedoable)
        For Each atom In AtomicElems(mode, False)
            Dim element As IUndoRedoable = atom.RefElement
            ' An element touched by several atoms is yielded once, at its first occurrence.
            If seen.Contains(element) Then Continue For
            Yield element
            seen.Add(element)
        Next
    End Function

End Class
