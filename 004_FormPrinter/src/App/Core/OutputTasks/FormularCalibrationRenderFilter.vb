' Applies the formular-specific calibration, which depends on the landscape flag, to the render
' target's current transform and then calls the inner chain task. Everything the inner task draws
' is therefore calibrated on top of any transform set earlier in the chain.
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Core.Calibration

Namespace App.Core.OutputTasks
Public Class FormularCalibrationRenderFilter(Of TOutputData)
    Inherits PrintRenderDecorator(Of TOutputData)

    Public Sub New(inner As IChainTask(Of TOutputData, PrintRenderContext, VoidValue))
        MyBase.New(inner)
    End Sub

    Public Overrides Function Perform(data As TOutputData, renderContext As PrintRenderContext) As VoidValue
        'Calibration
        Dim cm As CalibrationMatrix = renderContext.FormularSpecificCalibrationMatrix
        Dim m As Matrix = renderContext.RenderTarget.GetTransform()
        cm.WriteCalibrationToMatrix(m, renderContext.Landscape)
        renderContext.RenderTarget.SetTransform(m)


        inner.Perform(data, renderContext)
        Return Nothing
    End Function
End Class
End Namespace
