' Runs the inner chain task first. If it fails with a RenderException, this covers the whole
' output area with white, writes a bold, centred error message and rethrows the original
' exception. Other exception types pass through without any drawing.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
Public Class RenderExceptionRenderer(Of TOutputData As IDimensions)
    Inherits RenderOutputDecorator(Of TOutputData)

    Public Sub New(inner As IChainTask(Of TOutputData, IRenderable, VoidValue))
        MyBase.New(inner)
    End Sub

    Public Overrides Function Perform(data As TOutputData, renderTarget As IRenderable) As VoidValue
        '' Fehler-Notification
        Try
            inner.Perform(data, renderTarget)
        Catch renderFehler As RenderException
            DrawErrorNotification(data.Dimensions, renderTarget)
            Throw
        End Try

        Return Nothing
    End Function


    Private Shared Sub DrawErrorNotification(dimensions As USizeF, renderTarget As IRenderable)
        Dim totalBounds = New URectangleF(UPointF.Empty, dimensions)
        ' The white fill is drawn after the inner task's partial output and hides it, so only the
        ' message remains visible.
        renderTarget.FillRect(Brushes.White, totalBounds)


        Using tf As New Font("Arial", 15, FontStyle.Bold, GraphicsUnit.World)
            Dim h = tf.GetHeight()


            Dim textBounds As URectangleF = totalBounds
            ' The text is placed so that one line of the font is centred vertically.
            textBounds.Y = CSng(totalBounds.VerticalCenter - (tf.Height / 2#))


            renderTarget.DrawString("Unerwarteter Fehler beim Erzeugen der Ausgabe.", tf, Color.Black, textBounds, System.Windows.Forms.HorizontalAlignment.Center)
        End Using

    End Sub

End Class
End Namespace
