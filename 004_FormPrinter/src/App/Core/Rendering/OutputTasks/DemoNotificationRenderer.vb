' A decorator in the render chain. When the current license is a demo, it draws a black diagonal
' cross and a centered "FormPrinter Demo" caption over the output area. It then always passes the
' same data and target on to the inner task. Because the marks are drawn first, anything the inner
' task renders lies on top of them.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Rendering.OutputTasks


    ''' <summary>Zeigt ggf. einen Demo-Text an</summary>
    Public Class DemoNotificationRenderer(Of TOutputData As IDimensions)
        Inherits RenderOutputDecorator(Of TOutputData)

        Public Sub New(ByVal inner As IChainTask(Of TOutputData, IRenderable, VoidValue))
            MyBase.New(inner)
        End Sub

        Public Overrides Function Perform(ByVal data As TOutputData, ByVal renderTarget As IRenderable) As VoidValue
            Try
                ' Failures while checking the license or drawing the marks are wrapped in
                ' RenderException; the inner task runs outside the Try, so its exceptions pass
                ' through unchanged.
                If Context.LizenzRechte.IsDemo Then DrawDemoNotification(data.Dimensions, renderTarget)

            Catch ex As Exception
                Throw New RenderException("Unerwarteter Fehler beim Erzeugen der Ausgabe", ex)

            End Try

            Me.inner.Perform(data, renderTarget)
        End Function

        Private Shared Sub DrawDemoNotification(ByVal dimensions As USizeF, ByVal renderTarget As IRenderable)
            Dim bounds As New URectangleF(UPointF.Empty, dimensions)
            DrawCross(bounds, renderTarget)
            DrawDemoLettering(bounds, renderTarget)
        End Sub

        ''' <summary>
        ''' renderTarget is typed as Object here, so the DrawLine calls are bound at run time.
        ''' </summary>
        Private Shared Sub DrawCross(ByVal bounds As URectangleF, ByVal renderTarget As Object)
            Using Pen As New System.Drawing.Pen(System.Drawing.Brushes.Black, 5)
                renderTarget.DrawLine(Pen, bounds.Left, bounds.Top, bounds.Right, bounds.Bottom)
                renderTarget.DrawLine(Pen, bounds.Left, bounds.Bottom, bounds.Right, bounds.Top)
            End Using
        End Sub

        Private Shared Sub DrawDemoLettering(ByVal bounds As URectangleF, ByVal renderTarget As IRenderable)
            Using Font As New System.Drawing.Font("Arial", 25, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World)
                Dim containingRect As RectangleF = bounds
                ' The box is shifted so the text line straddles the vertical center: with a center
                ' of 50 and a font height of 30, Y becomes 50 - 15 = 35, while the box keeps the
                ' full height of the bounds.
                containingRect.Y = CSng(bounds.VerticalCenter - (Font.Height / 2))
                renderTarget.DrawString("FormPrinter Demo", Font, Drawing.Brushes.DarkGreen, containingRect, HorizontalAlignment.Center)
            End Using
        End Sub

    End Class
End Namespace
