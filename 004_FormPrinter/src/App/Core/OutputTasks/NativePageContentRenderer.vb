' Renders each selectable control on the page that the supplied filter accepts, passing the page
' content to every control, and then calls the inner chain task with the same target. Controls are
' drawn in the order the page lists them.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.Gui_FP.Gui.SelControls

Namespace App.Core.OutputTasks
Public Class NativePageContentRenderer

    Inherits RenderOutputDecorator(Of DataModel.PageWithContent)

    Private ReadOnly _filterOutputElemFunc As Func(Of SelectableControlBase, Boolean)

    Public Sub New(inner As IChainTask(Of DataModel.PageWithContent, IRenderable, VoidValue), filterOutputElemFunc As Func(Of SelectableControlBase, Boolean))
        MyBase.New(inner)
        _filterOutputElemFunc = filterOutputElemFunc
    End Sub


    Public Overrides Function Perform(data As DataModel.PageWithContent, renderTarget As IRenderable) As VoidValue

        Try
            For Each page In GetElementsForRendering(data)
                page.RenderContent(renderTarget, data.Content)
            Next
        Catch ex As Exception
            ' The query is deferred, so exceptions from the filter and from drawing are both
            ' wrapped here. The inner task runs outside this block and its exceptions are not
            ' wrapped.
            Throw New RenderException("Unerwarteter Fehler beim Erzeugen der Ausgabe", ex)
        End Try

        inner.Perform(data, renderTarget)
        Return Nothing
    End Function

    Private Function GetElementsForRendering(data As DataModel.PageWithContent) As IEnumerable(Of SelectableControlBase)
        Return From pc In data.Page.Objects.OfType(Of SelectableControlBase)() Where _filterOutputElemFunc(pc)
    End Function
End Class

End Namespace
