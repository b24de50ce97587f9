' Common base for chain links that pass the same data and IRenderable drawing target to an inner
' task and return no value.
Namespace App.Core.Rendering.OutputTasks

    Public MustInherit Class RenderOutputDecorator(Of TOutputData)
        Inherits Common.ChainTask.ChainTaskLink(Of TOutputData, IRenderable, Common.ChainTask.VoidValue)

        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of TOutputData, IRenderable, Common.ChainTask.VoidValue))
            MyBase.New(inner)
        End Sub

    End Class

End Namespace
