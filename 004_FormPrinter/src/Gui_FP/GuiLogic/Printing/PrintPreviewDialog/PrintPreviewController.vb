' A chain link that can put a print preview in front of the inner print task. Without a preview
' request it passes straight through. Otherwise it builds a preview model with one workspace page
' per data entry, a renderer that draws each entry through a chain of wrapped renderers, and a
' print action that runs the inner task at most once and captures its result or exception. After
' the modal preview closes, an abort without printing throws AbortException, a captured exception
' is rethrown, and otherwise the captured result is returned.
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Core

Namespace Gui_FP.GuiLogic.Printing.PrintPreviewDialog
    Public Class PrintPreviewController(Of TResult)
        Inherits App.Common.ChainTask.ChainTaskLink(Of IEnumerable(Of DataModel.PageWithContent), Drawing.Printing.PrintDocument, TResult)

        Private ReadOnly _printDataBag As PrintDataBag

        Public Sub New(inner As App.Common.ChainTask.IChainTask(Of IEnumerable(Of DataModel.PageWithContent), Drawing.Printing.PrintDocument, TResult), printDataBag As PrintDataBag)
            MyBase.New(inner)
            _printDataBag = printDataBag
        End Sub

        Public Overrides Function Perform(data As IEnumerable(Of DataModel.PageWithContent), arg As Drawing.Printing.PrintDocument) As TResult
            If _printDataBag.ShouldShowPrintPreview Then
                Return ShowPrintPreview(data, arg)
            Else
                Return inner.Perform(data, arg)
            End If
        End Function

        Private Function ShowPrintPreview(data As IEnumerable(Of DataModel.PageWithContent), arg As Drawing.Printing.PrintDocument) As TResult

            ' These locals are captured by the print action and read again after ShowDialog
            ' returns; they are the only channel between the two.
            Dim isPrinting = False
            Dim result As TResult
            Dim exception As Exception = Nothing
            Dim model = New PrintPreviewModel

            Using view = New Gui.FPWindows.PrintPreviewView(model)
                model.CanPrint = True
                ' Each data entry gets its own new preview page as the key, with the entry as the
                ' value, so the renderer can find the source entry from the page it is asked to
                ' draw.
                Dim pagesByRawPage = data.ToDictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage)(AddressOf CreatePreviewPage)
                model.Pages = pagesByRawPage.Keys
                ' The background toggle is disabled when the form's flags include
                ' PrintWithSchablone.
                model.CanToggleRenderBackground = Not _printDataBag.Formular.Flags(DataModel.FormularProject.FormularProjectFlags.PrintWithSchablone)
                model.RenderBackground = True
                ' RenderBackground is read at draw time, so toggling it takes effect on the next
                ' repaint.
                model.Renderer = Sub(graphics, page)
                                     RenderPage(graphics, pagesByRawPage(page), model.RenderBackground)
                                 End Sub
                model.ExecutePrintAction = Sub()
                                               Try
                                                   ' The guard makes repeated print requests do
                                                   ' nothing, so the inner task runs once per preview.
                                                   If isPrinting Then Return
                                                   'Set isPrinting here to avoid interference with exceptions from the initial print action execution.
                                                   isPrinting = True
                                                   model.CanPrint = False
                                                   ' The preview is hidden while printing and closed
                                                   ' afterwards, unless the bag asks to keep it open.
                                                   If Not _printDataBag.KeepPrintPreviewOpenAfterPrint Then
                                                       view.Visible = False
                                                   End If
                                                   result = inner.Perform(data, arg)
                                                   If Not _printDataBag.KeepPrintPreviewOpenAfterPrint Then
                                                       view.Close()
                                                   End If
                                               Catch e As Exception
                                                   ' Exceptions are stored and the view is closed, so
                                                   ' the error is rethrown to the caller after the
                                                   ' modal loop ends rather than inside it.
                                                   exception = e
                                                   view.Close()
                                               End Try
                                           End Sub

                ' An Abort result counts as cancellation only if printing never started; after a
                ' print it falls through to the exception check and the result.
                If view.ShowDialog() = Windows.Forms.DialogResult.Abort AndAlso Not isPrinting Then
                    Throw New App.Common.Utils.AbortException
                End If
                If exception IsNot Nothing Then
                    Throw exception
                End If
                ' If the preview closed without printing and without Abort, result still holds the
                ' default value of TResult.
                Return result
            End Using
        End Function

        ''' <summary>
        ''' Only the margin and canvas size are copied onto a white page; the content is drawn later
        ''' by RenderPage.
        ''' </summary>
        Private Shared Function CreatePreviewPage(source As DataModel.PageWithContent) As AppWorkspace.AppWorkspace.AppWorkspacePage
            Dim sourcePage = source.Page
            Dim result = New AppWorkspace.AppWorkspace.AppWorkspacePage()
            result.CanvasMargin = sourcePage.CanvasMargin
            result.CanvasSize = sourcePage.CanvasSize
            result.BackColor = Color.White
            Return result
        End Function

        ''' <summary>
        ''' A new renderer chain is built for each draw call. From the outside in, it runs
        ''' RenderExceptionRenderer, then PageBackgroundRenderer if the background is on, then
        ''' NativePageContentRenderer with the default print/export filter, then
        ''' DemoNotificationRenderer for the current license, and finally the tail.
        ''' </summary>
        Private Shared Sub RenderPage(g As Graphics, source As DataModel.PageWithContent, renderBackground As Boolean)
            Dim primitiveRenderer = New App.Common.ChainTask.ChainTaskVoidResultTail(Of DataModel.PageWithContent, IRenderable)()
            Dim loggingContentRenderer = New DemoNotificationRenderer(Of DataModel.PageWithContent)(primitiveRenderer, Context.LicenseManager.License)
            Dim filteredContentRenderer = New NativePageContentRenderer(loggingContentRenderer, NativePageContentFilter.GetDefaultFilterForPrintOrExport())
            Dim backgroundRenderer As RenderExceptionRenderer(Of DataModel.PageWithContent)
            ' Turning the background off just leaves the PageBackgroundRenderer layer out of the
            ' chain.
            If renderBackground Then
                Dim pageBackgroundRenderer = New PageBackgroundRenderer(filteredContentRenderer)
                backgroundRenderer = New RenderExceptionRenderer(Of DataModel.PageWithContent)(pageBackgroundRenderer)
            Else
                backgroundRenderer = New RenderExceptionRenderer(Of DataModel.PageWithContent)(filteredContentRenderer)
            End If
            Dim renderGraphicsRenderer = New RenderGraphics(g)
            backgroundRenderer.Perform(source, renderGraphicsRenderer)
        End Sub
    End Class
End Namespace
