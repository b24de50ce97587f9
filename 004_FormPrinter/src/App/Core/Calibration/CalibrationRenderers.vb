' Two decorators for a calibration page render chain. Each one draws its part onto the
' IRenderable, wraps any drawing failure in a RenderException and then passes the same data and
' target to its inner link, so what inner links draw is painted over it. The marker renderer draws
' a ring and a dot centred on each marker, and the title renderer lays out heading and
' instructions in a box in the middle of the page.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.OutputTasks

Namespace App.Core.Calibration
  ''' <summary>
  ''' Zeichnet die Eckmarker der Kalibrierungsseite: je einen Kreis (große Ellipse) mit einem
  ''' gefüllten Punkt (kleine Ellipse) in der Mitte.
  ''' </summary>
  Public Class CalibrationMarkerRenderer(Of TOutputData As ICalibrationPageData)
    Inherits RenderOutputDecorator(Of TOutputData)

    Public Sub New(inner As IChainTask(Of TOutputData, IRenderable, VoidValue))
      MyBase.New(inner)
    End Sub

    Public Overrides Function Perform(data As TOutputData, renderTarget As IRenderable) As VoidValue
      Try
        ' One pen and one brush serve every marker and are disposed after the loop. Ring and dot
        ' share the same centre but take their sizes from BigElipseSize and SmallElipseSize.
        Using circlePen As New Pen(Color.Black, 2.0F), dotBrush As New SolidBrush(Color.Black)
          For Each marker In data.Markers
            renderTarget.DrawElipse(circlePen, CenteredRect(marker, data.BigElipseSize))
            renderTarget.FillElipse(dotBrush, CenteredRect(marker, data.SmallElipseSize))
          Next
        End Using
      Catch ex As Exception
        Throw New RenderException("Die Markierungen der Kalibrierungsseite konnten nicht gezeichnet werden", ex)
      End Try

      ' Inner runs outside the Try, so a failure further down the chain is not reported as a
      ' marker drawing error.
      inner.Perform(data, renderTarget)
      Return Nothing
    End Function

    Private Shared Function CenteredRect(center As UPointF, size As USizeF) As RectangleF
      ' The corner is the centre minus half the size. Centre (200, 200) with size (31.5, 31.5)
      ' gives a rectangle at (184.25, 184.25).
      Return New RectangleF(center.X - size.Width / 2, center.Y - size.Height / 2, size.Width, size.Height)
    End Function
  End Class

  ''' <summary>
  ''' Zeichnet Titel und Anleitung in die Mitte der Kalibrierungsseite.
  ''' </summary>
  Public Class CalibrationTitleRenderer(Of TOutputData As ICalibrationPageData)
    Inherits RenderOutputDecorator(Of TOutputData)

    Public Sub New(inner As IChainTask(Of TOutputData, IRenderable, VoidValue))
      MyBase.New(inner)
    End Sub

    Public Overrides Function Perform(data As TOutputData, renderTarget As IRenderable) As VoidValue
      Try
        ' The box spans 15% to 85% of the width and 30% to 70% of the height. For a page of 850 by
        ' 1100 it starts at (127.5, 330) and is 595 by 440.
        Dim bounds = New RectangleF(data.Dimensions.Width * 0.15F, data.Dimensions.Height * 0.3F, data.Dimensions.Width * 0.7F, data.Dimensions.Height * 0.4F)
        ' GraphicsUnit.World gives the font sizes in the target's world units, so they scale with
        ' its current transform.
        Using titleFont As New Font("Arial", 30, FontStyle.Bold, GraphicsUnit.World)
          renderTarget.DrawString("FormPrinter Kalibrierungsseite", titleFont, Color.Black, bounds, HorizontalAlignment.Center)
          ' Only Y moves, by the measured title height plus 20, so the instructions start below
          ' the heading. The height stays 40% of the page, so the lower edge of the box moves down
          ' as well.
          bounds.Y += renderTarget.MeasureString("FormPrinter Kalibrierungsseite", titleFont).Height + 20
        End Using
        Using textFont As New Font("Arial", 14, FontStyle.Regular, GraphicsUnit.World)
          renderTarget.DrawString("Messen Sie den Abstand der Mittelpunkte der drei Markierungen oben links, oben rechts und unten links zum jeweils nächsten Papierrand (in mm) und tragen Sie die Werte im Kalibrierungs-Assistenten ein." & vbNewLine &
                                  "Legen Sie das Blatt anschließend wie im Assistenten gezeigt in den Scanner.",
                                  textFont, Color.Black, bounds, HorizontalAlignment.Center)
        End Using
      Catch ex As Exception
        Throw New RenderException("Der Titel der Kalibrierungsseite konnte nicht gezeichnet werden", ex)
      End Try

      inner.Perform(data, renderTarget)
      Return Nothing
    End Function
  End Class
End Namespace
