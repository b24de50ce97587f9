Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.ChainTask
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Runtime.ExceptionServices

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' A Task for rendering DataS to PrintDocument with a PrintRenderContext
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PrintProducer(Of TOutputData)
        Inherits ChainTaskLink(Of IEnumerable(Of TOutputData), PrintDocument, VoidValue, TOutputData, PrintRenderContext, VoidValue)

        ''' <summary>
        ''' These fields hold the state of the running print job and are shared with the event
        ''' handlers. They are replaced on each Perform, so one instance serves one print run at a
        ''' time.
        ''' </summary>
        Private currentData As Queue(Of TOutputData)
        Private exceptionWhilePrinting As Exception = Nothing
        'PageCount could raise performance issues, therefore we cache it
        Private pageCount As Integer

        Private ReadOnly renderableProvider As Func(Of Graphics, IRenderable)
        Private ReadOnly printContext As PrintRenderContext
        ''' <summary>
        ''' Starts unset. EndPrint sets it and Perform resets it after waiting, so every run blocks
        ''' until its own EndPrint.
        ''' </summary>
        Private ReadOnly finishPrintingSignal As New ManualResetEvent(False)

        Public Sub New(inner As IChainTask(Of TOutputData, PrintRenderContext, VoidValue),
                       printerContextInstnce As PrintRenderContext,
                       renderableProvider As Func(Of Graphics, IRenderable))
            MyBase.New(inner)
            If printerContextInstnce Is Nothing Then Throw New ArgumentNullException(NameOf(printerContextInstnce))
            If renderableProvider Is Nothing Then Throw New ArgumentNullException(NameOf(renderableProvider))
            Me.printContext = printerContextInstnce
            Me.renderableProvider = renderableProvider
        End Sub


        Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of TOutputData)))
            inner.InitializePerform(allData.Flatten)
        End Sub

        ''' <summary>
        ''' Set Output PrintDocument an start the printing process
        ''' </summary>
        ''' <param name="data">DataS to print</param>
        ''' <param name="document">A PrintDocument</param>
        ''' <remarks>Blocks until the End of the printing process (By waiting until </remarks>
        Public Overrides Function Perform(data As IEnumerable(Of TOutputData), document As PrintDocument) As VoidValue
            If document Is Nothing Then Throw New ArgumentNullException("Document", "Der Parameter Document muss zunächst festgelegt sein")
            'Add new content
            currentData = New Queue(Of TOutputData)(data)
            ' Cached before printing, because Dequeue shrinks the queue. Only the error counts in
            ' the exception Data use it.
            pageCount = currentData.Count
            ' Cleared so an error from an earlier run is not rethrown.
            exceptionWhilePrinting = Nothing

            ' With no items, Print is never called and no handler is attached, so Perform returns
            ' at once.
            If currentData.Any Then
                AddPrintHandlers(document)
                Try
                    document.Print()
                    'Wait for finish
                    'Print is an asynchronous Process
                    'All Print Events are called in an own thread by the Printer
                    'While holding the MainForm, the PrintingApp is completually unresponsive
                    'therefore I use a signal to await notification by the Print Event
                    finishPrintingSignal.WaitOne()
                    ' Puts the signal back to unset for the next Perform.
                    finishPrintingSignal.Reset()
                Finally
                    ' Done in Finally so the handlers are removed even when Print throws. A reused
                    ' PrintDocument then never calls back into this run.
                    RemovePrintHandlers(document)
                End Try
            End If

            ' Rethrown on the calling thread. ExceptionDispatchInfo keeps the original stack
            ' trace.
            If exceptionWhilePrinting IsNot Nothing Then ExceptionDispatchInfo.Capture(exceptionWhilePrinting).Throw()

            Return Nothing
        End Function

        Private Sub AddPrintHandlers(document As PrintDocument)
            AddHandler document.PrintPage, AddressOf PrintDokument_Print
            AddHandler document.EndPrint, AddressOf PrintDokument_EndPrint
        End Sub

        Private Sub RemovePrintHandlers(document As PrintDocument)
            RemoveHandler document.PrintPage, AddressOf PrintDokument_Print
            RemoveHandler document.EndPrint, AddressOf PrintDokument_EndPrint
        End Sub

        ''' <summary>
        ''' PrintEventHnadler for converting a PageData to Page for Printing
        ''' </summary>
        ''' <param name="sender">The CallingPrintDocument</param>
        ''' <param name="e">EventInstance with a Graphics Object providing methods for printing</param>
        ''' <remarks>This Event is called by the Operating-System</remarks>
        Private Sub PrintDokument_Print(sender As Object, e As PrintPageEventArgs)
            Try
                ' A new renderable is made per page, because each PrintPage event supplies its own
                ' Graphics. Mono's is the previous page's, still transformed: it starts untransformed.
                e.Graphics.ResetTransform()
                printContext.RenderTarget = renderableProvider.Invoke(e.Graphics)
                printContext.Landscape = e.PageSettings.Landscape
                printContext.PrinterPaperSize = New USize(e.PageBounds.Size)
                printContext.PrinterName = e.PageSettings.PrinterSettings.PrinterName

                'Set the PrintableArea in correct Orientation
                'W:ith is always the horizontal, Height the vertical
                'But we need them dependent of the Paper Orientation (Portrait or Landscape)
                Dim printableArea = New URectangleF(e.PageSettings.PrintableArea)

                'If not Landscape just set Printable Area:
                If Not printContext.Landscape Then
                    printContext.PrintableArea = printableArea
                Else
                    'In Landscape set Printable Area manual:
                    'For parameters See also MSDN:
                    'https://msdn.microsoft.com/en-us/library/system.drawing.printing.printpageeventargs.printablearea(v=vs.110).aspx
                    'In actual mode Top is always to top of the page and Rigth is to the bottom of the page
                    'For Changing the orientation to 'clockwurz by 90 degree', we pick the top margin from y coordinate
                    'and the rigth margin meet 0 coorinate
                    'Type Conversation ist required: Margins are int: PrintableArea (Rectangle F) and DrawingArea (Graphics Object) are double
                    printContext.PrintableArea = New URectangleF(
                        printableArea.Top,
                        printContext.PrinterPaperSize.Height - printableArea.Right,
                        printableArea.Height,
                        printableArea.Width)
                End If

                ' Dequeue removes the page before the check below, so the remaining count decides
                ' whether more pages follow.
                inner.Perform(currentData.Dequeue, printContext)

                ' False after the last item ends the job, and EndPrint follows.
                e.HasMorePages = currentData.Count > 0
            Catch ex As Exception
                ' Stops the job. The exception is kept for Perform to rethrow instead of escaping
                ' the event handler.
                e.HasMorePages = False
                ex.Data.Add("PageCount", pageCount)
                ' For example, with 5 pages and a failure in inner.Perform on the third: 2 items
                ' remain after Dequeue, so 5 - 2 - 1 = 2 pages were printed.
                ex.Data.Add("AlreadyPrintedPages", pageCount - currentData.Count - 1)
                exceptionWhilePrinting = ex
            End Try
        End Sub

        Private Sub PrintDokument_EndPrint(sender As Object, e As PrintEventArgs)
            ' Items still queued without a recorded error mean the job ended early, which is
            ' reported as AbortException.
            If currentData.Any AndAlso exceptionWhilePrinting Is Nothing Then
                exceptionWhilePrinting = New AbortException
            End If

            ' Always set, also after an error, so the waiting Perform is released.
            finishPrintingSignal.Set()
        End Sub

    End Class
End Namespace
