Imports FormPrinter.App.Common.Utils


Namespace App.Core.Rendering.OutputTasks


#Region "PrinterAdjustmentRenderFilter"

    ''' <summary>
    ''' Applies the printer calibration to the current transform, then adds the context's
    ''' translation vector.
    ''' </summary>
    Public Class PrinterAdjustmentRenderFilter(Of TOutputData)
        Inherits PrintRenderDecorator(Of TOutputData)

        Public Sub New(ByVal inner As Common.chainTask.IChainTask(Of TOutputData, PrintRenderContext, Common.chainTask.VoidValue))
            MyBase.New(inner)
        End Sub

        Public Overrides Function Perform(ByVal data As TOutputData, ByVal renderContext As PrintRenderContext) As Common.chainTask.VoidValue
            ' Wegen der oberen Abhängigkeiten müssen die Kalibrierungseinstellungen vor dem eigentlichen Druck verarbeitet werden

            Dim matrix = renderContext.Calibration.GetMatrix(renderContext.RenderTarget.GetTransform(), renderContext.Landscape, renderContext.PrinterPaperSize.VerticalLandscape)
            matrix.Translate(renderContext.TranslationVector.X, renderContext.TranslationVector.Y)
            ' Set before the inner links run, since the following filters build on this transform.
            renderContext.RenderTarget.SetTransform(matrix)

            MyBase.Inner.Perform(data, renderContext)
        End Function

    End Class

#End Region


#Region "Virtuelle Papier"

    ''' <summary>
    ''' Places the page on the paper by the alignment setting: horizontally in portrait, vertically
    ''' in landscape.
    ''' </summary>
    Public Class PrinterSpecificVirtualPaperSizeFilter(Of TOutputData As IDimensions)
        Inherits PrintRenderDecorator(Of TOutputData)

        Public Sub New(ByVal inner As Common.chainTask.IChainTask(Of TOutputData, PrintRenderContext, Common.chainTask.VoidValue))
            MyBase.New(inner)
        End Sub

        Public Overrides Function Perform(ByVal data As TOutputData, ByVal renderContext As PrintRenderContext) As Common.chainTask.VoidValue
            ' Mit dem virtuellen Papier muss so oder so passend zur Seite transformiert werden
            Dim curPaperSize = renderContext.PrinterPaperSize
            Dim curOrientation = renderContext.Landscape
            Dim curPageSize As SizeF = data.Dimensions ' Implizite Umwandlung in Double/Single irrelevant da es um Pixel geht

            ' Alignment-Flag für die Ausrichtung der Seite innerhalb des bedruckbaren Bereiches des Druckers (NICHT wegen landscape beachten!!!!)
            Dim align = renderContext.PrinterPageAlign
            Dim renderOffset As PointF
            If curOrientation = False Then ' Hochformat - Alignment horizontal zulassen
                ' Offset = free space × factor (Left 1, Center 0.5, otherwise 0). Paper width 850
                ' and page 800 give 50 for Left and 25 for Center.
                renderOffset.X = CSng((curPaperSize.Width - curPageSize.Width) * If(align = Settings.PaperAligns.Left, 1, If(align = Settings.PaperAligns.Center, 0.5, 0)))
            Else ' Querformat - Alignment vertikal zulassen
                ' In landscape, Right takes the full free height as the offset.
                renderOffset.Y = CSng((curPaperSize.Height - curPageSize.Height) * If(align = Settings.PaperAligns.Right, 1, If(align = Settings.PaperAligns.Center, 0.5, 0)))
            End If

            ' Koordinatentranslation für das virtuelle Papier anwenden
            Dim matrix = renderContext.RenderTarget.GetTransform()
            matrix.Translate(renderOffset.X, renderOffset.Y)

            renderContext.RenderTarget.SetTransform(matrix)
            ' Clips to the page size at the shifted origin, so nothing is drawn outside the page.
            renderContext.RenderTarget.SetClipBounds(New RectangleF(PointF.Empty, curPageSize))

            MyBase.Inner.Perform(data, renderContext)
        End Function

    End Class

#End Region

End Namespace
