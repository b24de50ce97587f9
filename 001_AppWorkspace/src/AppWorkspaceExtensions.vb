Public Module AppWorkspaceExtensions

    ''' <summary>Bekommt alle selektierbaren Objekte der übergebenen Seiten</summary>
    Public Function SelObjects(source As IEnumerable(Of AppWorkspace.AppWorkspacePage)) As IEnumerable(Of AppWorkspace.ISelectableObject)
        ' Flattened in page order and evaluated lazily, so each enumeration reads the pages'
        ' current object lists.
        Return source.SelectMany(Function(v) v.Objects)
    End Function

    ''' <summary>Bekommt alle selektierbaren Objekte der übergebenen Seiten vom Typ TResult</summary>
    Public Function SelObjects(Of TResult)(source As IEnumerable(Of AppWorkspace.AppWorkspacePage)) As IEnumerable(Of TResult)
        ' Objects that are not of type TResult are skipped.
        Return SelObjects(source).OfType(Of TResult)()
    End Function

End Module
