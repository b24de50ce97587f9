''' <summary>
''' Copies an item by saving it into a new SerXMLFileFormat and loading that into a fresh instance
''' of its runtime type, made through a parameterless constructor.
''' </summary>
Public Module Extensions
    Public Function Clone(Of T As AppWorkspace.ILoadSaveableItem)(source As T) As T
        Dim sff As New SerXMLFileFormat("clone", "1.5", "FormPrinter Clone Service")
        source.SaveToXml(sff)
        Dim result As T = CType(Activator.CreateInstance(source.GetType), T)
        result.LoadFromXml(sff)
        Return result
    End Function


End Module
