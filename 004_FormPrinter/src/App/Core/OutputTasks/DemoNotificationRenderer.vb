' Draws a grey diagonal cross over the whole output area, plus a centred demo heading and an
' explanatory note, when the license reports demo status. It then passes the same data and target
' to the inner chain task. The marking is drawn before the inner task runs, so the inner content
' is painted over it. Drawing failures here are wrapped in a RenderException, while failures from
' the inner task are not wrapped.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
''' <summary>
''' Zeichnet, falls der Lizenzstatus Demo ist, ein Kreuz, das deutlich gezeichnet wird.
''' </summary>
Public Class DemoNotificationRenderer(Of TOutputData As IDimensions)
    Inherits RenderOutputDecorator(Of TOutputData)

#Region "Konstruktor"

    Private ReadOnly license As ILicense

    Public Sub New(inner As IChainTask(Of TOutputData, IRenderable, VoidValue), license As ILicense)
        MyBase.New(inner)
        Me.license = license
    End Sub

#End Region

    Public Overrides Function Perform(data As TOutputData, renderTarget As IRenderable) As VoidValue
        ' Demo-Text
        Try
            ' The license is asked on every call, so a status change affects the next rendered
            ' output.
            If license.IsDemo Then
                DrawDemoNotification(data.Dimensions, renderTarget)
            End If
        Catch ex As Exception
            Throw New RenderException("Unerwarteter Fehler beim Erzeugen der Ausgabe", ex)
        End Try

        ' Inner aufrufen
        inner.Perform(data, renderTarget)
        Return Nothing
    End Function


    Private Shared Sub DrawDemoNotification(dimensions As USizeF, renderTarget As IRenderable)
        ' The area starts at the origin and spans the output dimensions, so both diagonals run
        ' from corner to corner.
        Dim totalBounds = New URectangleF(UPointF.Empty, dimensions)
        DrawCross(totalBounds, renderTarget)
        DrawDemoLettering(totalBounds, renderTarget)
    End Sub

    Private Shared Sub DrawCross(bounds As URectangleF, renderTarget As Object)
        Using tb As New Pen(Color.FromArgb(CByte(100), CByte(100), CByte(100)), 5F)
            renderTarget.DrawLine(tb, bounds.Left, bounds.Top, bounds.Right, bounds.Bottom)
            renderTarget.DrawLine(tb, bounds.Left, bounds.Bottom, bounds.Right, bounds.Top)
        End Using
    End Sub


    Private Shared Sub DrawDemoLettering(bounds As URectangleF, renderTarget As IRenderable)
        Dim textBounds = CType(bounds, RectangleF)
        Using tf As New Font("Arial", 25, FontStyle.Bold, GraphicsUnit.World)
            ' The heading band is placed so that the font's line height is centred vertically. Its
            ' height is then set to the measured string height, and its bottom anchors the note
            ' below it.
            textBounds.Y = CSng(bounds.VerticalCenter - (tf.Height / 2#))
            textBounds.Height = renderTarget.MeasureString("FormPrinter Demo", tf).Height
            renderTarget.DrawString("FormPrinter Demo", tf, System.Drawing.Color.FromArgb(CByte(255), CByte(70), CByte(0)), textBounds, System.Windows.Forms.HorizontalAlignment.Center)
        End Using
        Using tf As New Font("Arial", 13, FontStyle.Regular, GraphicsUnit.World)
            Dim textBounds2 = textBounds
            textBounds2.Y = textBounds.Bottom + 10
            textBounds2.Width = Math.Min(textBounds2.Width, 300)
            textBounds2.Height = 500
            ' The note is at most 300 wide and centred under the heading: for a heading 800 wide
            ' starting at 0, the note is 300 wide at X = 0 + 400 - 150 = 250, starting 10 below
            ' the heading.
            textBounds2.X = textBounds.Left + (textBounds.Width / 2) - (textBounds2.Width / 2)
            renderTarget.DrawString("Sie testen aktuell eine kostenpflichtige FormPrinter-Edition. Dieser Hinweis und das Kreuz verschwinden, sobald Sie den FormPrinter lizenziert oder den Test beendet haben.", tf, System.Drawing.Color.FromArgb(CByte(0), CByte(0), CByte(0)), textBounds2, System.Windows.Forms.HorizontalAlignment.Center)
        End Using
    End Sub
End Class
End Namespace
