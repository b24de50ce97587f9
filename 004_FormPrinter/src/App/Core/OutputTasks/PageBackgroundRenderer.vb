' Draws the page's background image, if it has one, stretched over the full canvas from the
' origin. It then always calls the inner task, so the page content is drawn over the background.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel

Namespace App.Core.OutputTasks

Public Class PageBackgroundRenderer
    Inherits RenderOutputDecorator(Of PageWithContent)

    Public Sub New(inner As IChainTask(Of PageWithContent, IRenderable, VoidValue))
        MyBase.New(inner)
    End Sub

    Public Overrides Function Perform(data As PageWithContent, renderTarget As IRenderable) As VoidValue
        Dim page = data.Page

        If page.BackgroundImage IsNot Nothing Then
            Try
                renderTarget.DrawImage(page.BackgroundImage, New RectangleF(0, 0, page.CanvasSize.Width, page.CanvasSize.Height))
            Catch ex As Exception
                ' Only failures while drawing the background are turned into a RenderException.
                Throw New RenderException("Unerwarteter Fehler beim Erzeugen der Ausgabe", ex)
            End Try
        End If

        inner.Perform(data, renderTarget)
        Return Nothing
    End Function


End Class

End Namespace
