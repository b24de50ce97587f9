Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration

Namespace App.Core.OutputTasks
''' <summary>
''' Places a page that is smaller than the paper according to the printer page alignment, then clips
''' to the page size.
''' </summary>
Public Class PrinterSpecificVirtualPaperSizeFilter(Of TOutputData As IDimensions)
    Inherits PrintRenderDecorator(Of TOutputData)

    Public Sub New(inner As IChainTask(Of TOutputData, PrintRenderContext, VoidValue))
        MyBase.New(inner)
    End Sub

    Public Overrides Function Perform(data As TOutputData, renderContext As PrintRenderContext) As VoidValue
        Dim landscape = renderContext.Landscape

        Dim target = renderContext.RenderTarget
        Dim paperSize = CType(renderContext.PrinterPaperSize, USizeF)
        Dim pageSize = CType(data.Dimensions, SizeF)


        Dim targetPoint = PointF.Empty
        '##############################################
        'Achtung 2015-11-27
        'Hier wurde ein Bug gefunden bzw leicht verändert.
        'Wenn wir im Portrait Drucken hat die X-Achse diese Auswirkung
        'und umgekehrt bei Landpape. Um Falschdeutungen aus dem Weg
        'zu gehen wurde der Code auf Warnung gestellt. 
        'Der Code benötig weitere Tests, laut Recherche sind noch keine
        'Bugs entdeckt worden.
        '##############################################
        If Not landscape Then
            ' The offset is the spare paper times a factor of 1, 0.5 or 0. With paper 850 wide, a
            ' page 800 wide and Center, X is 50 * 0.5 = 25. A page wider than the paper gives a
            ' negative offset.
            targetPoint.X = (paperSize.Width - pageSize.Width) * If(renderContext.PrinterPageAlign = Settings.PaperAligns.Left, 1, If(renderContext.PrinterPageAlign = Settings.PaperAligns.Center, 0.5, 0))
        Else
            targetPoint.Y = (paperSize.Height - pageSize.Height) * If(renderContext.PrinterPageAlign = Settings.PaperAligns.Right, 1, If(renderContext.PrinterPageAlign = Settings.PaperAligns.Center, 0.5, 0))
        End If


        'Translation (targetpoint bzw. Einfügepunkt)
        Dim mTrans As Matrix = target.GetTransform()
        mTrans.Translate(targetPoint.X, targetPoint.Y)
        target.SetTransform(mTrans)

        ' The clip is set after the translation, so it starts at the shifted page origin.
        target.SetClipBounds(New RectangleF(PointF.Empty, pageSize))


        '' Inner aufrufen

        inner.Perform(data, renderContext)
        Return Nothing
    End Function
End Class
End Namespace
