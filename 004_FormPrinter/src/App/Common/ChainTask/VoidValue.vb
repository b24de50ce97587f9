Namespace App.Common.ChainTask
''' <summary>
''' Result type of a chain task that has no result. Carries no data; Nothing and a new instance mean
''' the same.
''' </summary>
Public NotInheritable Class VoidValue

    Public Sub New()
    End Sub

End Class
End Namespace
