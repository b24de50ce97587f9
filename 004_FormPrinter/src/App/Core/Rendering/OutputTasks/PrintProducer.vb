' Drives a PrintDocument job page by page. Perform queues the items, attaches PrintPage and
' EndPrint handlers, starts printing and blocks until EndPrint signals. Each PrintPage event fills
' the shared print context with the page's Graphics, orientation, paper size and printable area,
' dequeues one item and passes it to the inner task. Errors raised during a page are stored with
' page counts and rethrown by Perform once printing ends, and a job that ends with items left over
' becomes an AbortException.
Imports System.Threading
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.ChainTask.SimpleTasks
Imports FormPrinter.App.Common.Utils


Namespace App.Core.Rendering.OutputTasks

#Region "PrintProducer"

    Public Class PrintProducer(Of TOutputData)
        Inherits Common.ChainTask.ChainTaskLink(Of IEnumerable(Of TOutputData), Printing.PrintDocument, Common.ChainTask.VoidValue, TOutputData, PrintRenderContext, Common.ChainTask.VoidValue)


        ''' <summary>
        ''' Queue, count and stored exception are shared between Perform and the print event
        ''' handlers for one job.
        ''' </summary>
        Private currentData As Queue(Of TOutputData)
        Private exceptionWhilePrinting As Exception = Nothing
        Private pageCount As Integer
        ReadOnly renderableProvider As Func(Of Graphics, IRenderable)
        ''' <summary>
        ''' A single context object is reused and overwritten on every page.
        ''' </summary>
        Private ReadOnly printContext As PrintRenderContext

        Private ReadOnly finishPrintingSignal As New ManualResetEvent(False)


        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of TOutputData, PrintRenderContext, Common.ChainTask.VoidValue), ByVal printerContext As PrintRenderContext, ByVal renderableProvider As System.Func(Of Graphics, IRenderable))
            MyBase.New(inner)

            If printerContext Is Nothing Then Throw New ArgumentNullException("printerContext")
            If renderableProvider Is Nothing Then Throw New ArgumentNullException("renderableProvider")

            Me.printContext = printerContext
            Me.renderableProvider = renderableProvider
        End Sub


        Public Overrides Sub InitializePerform(ByVal allData As IEnumerable(Of IEnumerable(Of TOutputData)))
            MyBase.Inner.InitializePerform(allData.Flatten())
        End Sub


        Public Overrides Function Perform(ByVal data As IEnumerable(Of TOutputData), ByVal document As Printing.PrintDocument) As Common.ChainTask.VoidValue
            If document Is Nothing Then Throw New ArgumentNullException("Document", "Der Parameter Document muss zunächst festgelegt sein")

            ' Resetting the queue, count and stored error first keeps one job's state out of the
            ' next.
            currentData = New Queue(Of TOutputData)(data)
            pageCount = currentData.Count
            exceptionWhilePrinting = Nothing

            AddPrintHandlers(document)

            Try
                document.Print()
                ' The signal stays set after EndPrint, so Reset is needed or the next job's
                ' WaitOne would return at once.
                finishPrintingSignal.WaitOne()
                finishPrintingSignal.Reset()

            Finally
                ' Handlers are removed even on failure; left attached, a later call on the same
                ' document would fire them twice.
                RemovePrintHandlers(document)
            End Try

            If exceptionWhilePrinting IsNot Nothing Then Throw exceptionWhilePrinting
        End Function


        Private Sub AddPrintHandlers(ByVal document As Printing.PrintDocument)
            AddHandler document.PrintPage, AddressOf PrintDokument_Print
            AddHandler document.EndPrint, AddressOf PrintDokument_EndPrint
        End Sub

        Private Sub RemovePrintHandlers(ByVal document As Printing.PrintDocument)
            RemoveHandler document.PrintPage, AddressOf PrintDokument_Print
            RemoveHandler document.EndPrint, AddressOf PrintDokument_EndPrint
        End Sub


        Private Sub PrintDokument_Print(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
            Try
                ' Mit dem übergebenen Grafikkontextz ein Renderable-Objekt erzeugen
                printContext.RenderTarget = renderableProvider.Invoke(e.Graphics)

                printContext.Landscape = e.PageSettings.Landscape
                ' Die Größe des gesamten Papiers
                printContext.PrinterPaperSize = New USizeF(e.PageBounds.Size)

                ' Die Größe des bedruckbaren Bereiches der Seite
                Dim printableArea = New URectangleF(e.PageSettings.PrintableArea)
                If printContext.Landscape = False Then
                    printContext.PrintableArea = printableArea
                Else
                    ' In landscape the printable area is turned: Top becomes X, paper height minus
                    ' Right becomes Y, and width and height swap. For example Top 15, Right 812
                    ' and paper height 850 give X 15 and Y 38.
                    printContext.PrintableArea = New URectangleF(printableArea.Top, printContext.PrinterPaperSize.Height - printableArea.Right, printableArea.Height, printableArea.Width)
                End If

                ' Generierungsauftrag druchreichen und Druck des Ergebnisses anstoßen
                ' Für den Drucker gehen wir davon aus, dass nur eine Seite zurückgegeben wird
                MyBase.Inner.Perform(currentData.Dequeue(), printContext)

                ' Vom dequeuen weiß der Druckerdokument natürlich nichts...
                e.HasMorePages = currentData.Count > 0
            Catch ex As Exception
                ' Stopping further pages ends the job, which raises EndPrint and releases Perform.
                e.HasMorePages = False

                ' Exception speichern und später auffangen
                ex.Data.Add("PageCount", pageCount)

                ' -1 wegen der nextLayer.Perform (vor dem Exceptionfall), nochmal -1 wegen aktuellem Exceptionfall
                ex.Data.Add("AlreadyPrintedPages", pageCount - currentData.Count - 1)

                ' When the inner task fails, the count excludes the failing page: with 5 pages and
                ' a failure on the third, 2 remain queued and AlreadyPrintedPages is 5 - 2 - 1 =
                ' 2.
                exceptionWhilePrinting = ex
            End Try
        End Sub


        Private Sub PrintDokument_EndPrint(ByVal sender As Object, ByVal e As Printing.PrintEventArgs)
            ' Items still queued at EndPrint mean the job stopped early. Perform then throws an
            ' AbortException, unless a page failure is already stored.
            If currentData.Any() AndAlso exceptionWhilePrinting Is Nothing Then
                exceptionWhilePrinting = New AbortException()
            End If
            finishPrintingSignal.Set()
        End Sub

    End Class

#End Region

End Namespace
