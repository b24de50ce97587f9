' Moves a print page's origin to the top-left corner of the printer's printable area and clips
' drawing to the page's canvas size before passing the page on.
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel


Namespace App.Core.Rendering.OutputTasks

    Public Class HardMarginVirtualPaperSize
        Inherits PrintRenderDecorator(Of PageWithContent)

        Sub New(ByVal inner As IChainTask(Of PageWithContent, PrintRenderContext, VoidValue))
            MyBase.New(inner)
        End Sub

        Public Overrides Function Perform(ByVal data As PageWithContent, ByVal renderContext As PrintRenderContext) As VoidValue
            Dim s As New USize(data.Page.CanvasSize)
            Dim r As IRenderable = renderContext.RenderTarget

            Dim m = r.GetTransform()
            m.Translate(renderContext.PrintableArea.Left, renderContext.PrintableArea.Top)
            r.SetTransform(m)
            ' The clip starts at 0,0 after the translation, so it begins at the printable area's
            ' corner.
            r.SetClipBounds(New RectangleF(0, 0, s.Width, s.Height))

            MyBase.Inner.Perform(data, renderContext)
        End Function

    End Class

End Namespace
