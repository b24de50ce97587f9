Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.Calibration
Imports FormPrinter.App.Core.OutputTasks

Namespace App.Core.OutputTasks

    ''' <summary>
    ''' Rendering-Zielinformation: Welchem Papier-Typ druckbare Bereiches entsprechen
    ''' </summary>
	Public Class PrintRenderContext

        ''' <summary>
        ''' RenderTarget
        ''' </summary>
		Public Overridable Property RenderTarget As IRenderable

        ''' <summary>
        ''' Physikalische Maße 
        ''' </summary>
		Public Overridable Property PrinterPaperSize As USize
		
        ''' <summary>
        ''' Physikalisch bedruckbarere Bereich. Abhängig von Papier, Druckereinstellungen und Druckermodell
        ''' </summary>
        ''' <remarks>Bezieht sich auf die TARGET-ausrichtung: Landscape und Porträt sind die logischen Formate und nicht physikalische!</remarks>
		Public Overridable Property PrintableArea As URectangleF

        ''' <summary>
        ''' Legt fest, dass im logischen Landscape-Format ausgegeben wird. Ergibt sich aus PrintableArea.
        ''' </summary>
		Public Overridable Property Landscape As Boolean
		Public Overridable Property PrinterName As String
        Public Overridable Property PrinterPageAlign As Settings.PaperAligns

        ''' <summary>
        ''' Defaults to IdentityDummy for the printer device, so it is Nothing only if it is set to
        ''' Nothing.
        ''' </summary>
        Public Overridable Property LegacyCalibration As LegacyCalibrationCorrection = LegacyCalibrationCorrection.IdentityDummy(CalibrationDevice.Printer)

        Public Overridable Property TranslationVector As UPointF
        ''' <summary>
        ''' Defaults to None unless it is set.
        ''' </summary>
        Public Overridable Property CompatibilityMode As CompatibilityMode = OutputTasks.CompatibilityMode.None

        ''' <summary>
        ''' Has no default and stays Nothing until it is assigned.
        ''' </summary>
        Public Overridable Property FormularSpecificCalibrationMatrix As CalibrationMatrix

    End Class
End Namespace
