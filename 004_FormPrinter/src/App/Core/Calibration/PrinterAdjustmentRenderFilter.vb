Imports FormPrinter.App.Common.ChainTask

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Applies the printer calibration to the current transform, then adds the context's
    ''' translation vector. (Moved here from the older App/Core/Rendering copy, whose only user is
    ''' the calibration print.)
    ''' </summary>
    Public Class PrinterAdjustmentRenderFilter(Of TOutputData)
        Inherits PrintRenderDecorator(Of TOutputData)

        Public Sub New(ByVal inner As IChainTask(Of TOutputData, PrintRenderContext, VoidValue))
            MyBase.New(inner)
        End Sub

        Public Overrides Function Perform(ByVal data As TOutputData, ByVal renderContext As PrintRenderContext) As VoidValue
            ' Wegen der oberen Abhängigkeiten müssen die Kalibrierungseinstellungen vor dem eigentlichen Druck verarbeitet werden
            Dim matrix = renderContext.LegacyCalibration.WriteToMatrix(renderContext.RenderTarget.GetTransform(), renderContext.Landscape, renderContext.PrinterPaperSize.VerticalLandscape)
            matrix.Translate(renderContext.TranslationVector.X, renderContext.TranslationVector.Y)
            ' Set before the inner links run, since the following filters build on this transform.
            renderContext.RenderTarget.SetTransform(matrix)

            inner.Perform(data, renderContext)
            Return Nothing
        End Function

    End Class
End Namespace
