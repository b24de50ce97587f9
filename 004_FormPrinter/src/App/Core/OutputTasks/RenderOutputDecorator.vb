' Base class for chain links that draw their data onto an IRenderable and return no value.
Imports FormPrinter.App.Common.ChainTask

Namespace App.Core.OutputTasks
Public MustInherit Class RenderOutputDecorator(Of TOutputData)
    Inherits ChainTaskLink(Of TOutputData, IRenderable, VoidValue)

    Public Sub New(inner As IChainTask(Of TOutputData, IRenderable, VoidValue))
        MyBase.New(inner)
    End Sub

End Class
End Namespace
