' Lets a chain task that takes an IRenderable argument run where a PrintRenderContext is passed,
' by giving it the context's RenderTarget.
Imports FormPrinter.App.Common.ChainTask

Namespace App.Core.Rendering.OutputTasks
    Public Class PrintRenderContextToIRenderableAdapter
        Public Shared Function Create(Of TData, TResult)(inner As IChainTask(Of TData, IRenderable, TResult)) As IChainTask(Of TData, PrintRenderContext, TResult)
            Return ChainTaskFactory.WithTransformatedArgument(inner, Function(arg As PrintRenderContext) arg.RenderTarget)
        End Function
    End Class

End Namespace
