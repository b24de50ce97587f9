' Abstract base for chain links that take a PrintRenderContext argument and return no value,
' passing the wrapped inner task to ChainTaskLink.
Imports FormPrinter.App.Common.ChainTask

Namespace App.Core.Rendering.OutputTasks
    Public MustInherit Class PrintRenderDecorator(Of TOutputData)
        Inherits ChainTaskLink(Of TOutputData, PrintRenderContext, VoidValue)

        Protected Sub New(inner As IChainTask(Of TOutputData, PrintRenderContext, VoidValue))
            MyBase.New(inner)
        End Sub
    End Class
End Namespace
