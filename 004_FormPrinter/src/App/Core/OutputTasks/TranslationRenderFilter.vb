' Offsets the render target by the context's translation vector and then calls the inner task.
' Matrix.Translate prepends by default, so a vector of (5, -3) shifts content by 5 and -3 in the
' current local axes.
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.ChainTask

Namespace App.Core.OutputTasks
Public Class TranslationRenderFilter(Of TOutputData)
    Inherits PrintRenderDecorator(Of TOutputData)

    Public Sub New(inner As IChainTask(Of TOutputData, PrintRenderContext, VoidValue))
        MyBase.New(inner)
    End Sub

    Public Overrides Function Perform(data As TOutputData, renderContext As PrintRenderContext) As VoidValue
        Dim m As Matrix = renderContext.RenderTarget.GetTransform()
        m.Translate(renderContext.TranslationVector.X, renderContext.TranslationVector.Y)
        renderContext.RenderTarget.SetTransform(m)


        inner.Perform(data, renderContext)
        Return Nothing
    End Function
End Class
End Namespace
