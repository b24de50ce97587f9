' Holds the settings for one print rendering pass: drawing surface, paper size, printable area,
' orientation, page alignment, calibration correction, translation offset and compatibility mode.
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Rendering.OutputTasks
    Public Class PrintRenderContext

        ''' <summary>
        ''' The adapter in this namespace passes this value on as the argument to tasks that expect
        ''' an IRenderable.
        ''' </summary>
        Public Overridable Property RenderTarget As IRenderable
        Public Overridable Property PrinterPaperSize As USizeF
        Public Overridable Property PrintableArea As URectangleF
        Public Overridable Property Landscape As Boolean
        Public Overridable Property PrinterPageAlign As Settings.PaperAligns
        Public Overridable Property Calibration As CalibrationCorrection = CalibrationCorrection.IdentityDummy(CalibrationDevice.Printer)
        Public Overridable Property TranslationVector As UPointF
        Public Overridable Property CompatibilityMode As CompatibilityMode = CompatibilityMode.None
    End Class

End Namespace
