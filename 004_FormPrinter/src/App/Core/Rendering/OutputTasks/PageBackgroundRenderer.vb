' Draws a page's background image stretched over the whole canvas, when the page has one, and then
' calls the next task, so the background lies beneath anything drawn later in the chain.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.DataModel


Namespace App.Core.Rendering.OutputTasks

    Public Class PageBackgroundRenderer
        Inherits RenderOutputDecorator(Of PageWithContent)

        Public Sub New(ByVal inner As IChainTask(Of PageWithContent, IRenderable, VoidValue))
            MyBase.New(inner)
        End Sub


        Public Overrides Function Perform(ByVal data As PageWithContent, ByVal renderTarget As IRenderable) As VoidValue
            Dim page = data.Page

            ' Pages without a background image skip drawing but are still passed on to the inner
            ' task.
            If page.BackgroundImage IsNot Nothing Then
                Try
                    renderTarget.DrawImage(page.BackgroundImage, New RectangleF(0, 0, page.CanvasSize.Width, page.CanvasSize.Height))
                Catch ex As Exception
                    Throw New RenderException("Unerwarteter Fehler beim Erzeugen der Ausgabe", ex)
                End Try
            End If

            MyBase.Inner.Perform(data, renderTarget)
        End Function

    End Class

End Namespace
