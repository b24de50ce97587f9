' Wraps a chain task that expects an IRenderable so that it can be fed a PrintRenderContext
' instead, passing on only the context's RenderTarget.
Imports FormPrinter.App.Common.ChainTask

Namespace App.Core.OutputTasks
    Public Class PrintRenderContextToIRenderableAdapter

        Public Shared Function Create(Of TData, TResult)(inner As IChainTask(Of TData, IRenderable, TResult)) As IChainTask(Of TData, PrintRenderContext, TResult)
            Return ChainTaskFactory.WithTransformatedArgument(Of TData, IRenderable, TResult, PrintRenderContext)(inner, Function(arg As PrintRenderContext) arg.RenderTarget)
        End Function

    End Class
End Namespace
