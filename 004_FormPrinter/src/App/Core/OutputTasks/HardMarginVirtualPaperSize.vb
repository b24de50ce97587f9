' Shifts the printer target's origin to the top-left corner of the printable area and clips
' drawing to the page canvas size, then passes the page on to the inner task.
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.DataModel

Namespace App.Core.OutputTasks
Public Class HardMarginVirtualPaperSize
    Inherits PrintRenderDecorator(Of PageWithContent)

    Public Sub New(inner As IChainTask(Of PageWithContent, PrintRenderContext, VoidValue))
        MyBase.New(inner)
    End Sub

    Public Overrides Function Perform(data As PageWithContent, renderContext As PrintRenderContext) As VoidValue

        Dim pageSize = New USize(data.Page.CanvasSize)
        Dim target = renderContext.RenderTarget

        Dim m As Matrix = target.GetTransform()
        m.Translate(renderContext.PrintableArea.Left, renderContext.PrintableArea.Top)
        target.SetTransform(m)
        ' The clip is set after the translation and spans the canvas size from (0, 0). For a
        ' printable area at (12, 18), it starts where the content now starts.
        target.SetClipBounds(New RectangleF(0, 0, pageSize.Width, pageSize.Height))


        inner.Perform(data, renderContext)
        Return Nothing
    End Function


End Class
End Namespace
