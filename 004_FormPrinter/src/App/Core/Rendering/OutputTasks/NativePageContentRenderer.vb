' Draws a page's content: each object on the page renders itself with the page's record data, and
' any failure is wrapped in a RenderException before the rest of the chain runs.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel


Namespace App.Core.Rendering.OutputTasks

    Public Class NativePageContentRenderer
        Inherits RenderOutputDecorator(Of PageWithContent)

        Public Sub New(ByVal inner As IChainTask(Of PageWithContent, IRenderable, VoidValue))
            MyBase.New(inner)
        End Sub


        Public Overrides Function Perform(ByVal data As DataModel.PageWithContent, ByVal renderTarget As IRenderable) As VoidValue

            Try
                For Each naviObj As FormPrinter.Gui_FP.Gui.SelControls.SelectableControlBase In data.Page.Objects
                    naviObj.RenderContent(renderTarget, data.Content)
                Next
            Catch ex As Exception
                Throw New RenderException("Unerwarteter Fehler beim Erzeugen der Ausgabe", ex)
            End Try

            ' The inner task runs after the objects are drawn, so whatever it draws lies over
            ' them.
            MyBase.Inner.Perform(data, renderTarget)
        End Function

    End Class

End Namespace
