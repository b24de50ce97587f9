' Wraps the rest of the render chain so that a RenderException leaves a visible error notice
' instead of a half-drawn page: the page area is painted white, a centered message is drawn, and
' the exception is rethrown.
Imports FormPrinter.App.Common.Utils


Namespace App.Core.Rendering.OutputTasks

#Region "RenderExceptionRenderer"

    Public Class RenderExceptionRenderer(Of TOutputData As IDimensions)
        Inherits RenderOutputDecorator(Of TOutputData)


        ' Konstruktor
        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of TOutputData, IRenderable, Common.ChainTask.VoidValue))
            MyBase.New(inner)
        End Sub


        Public Overrides Function Perform(ByVal data As TOutputData, ByVal renderTarget As IRenderable) As Common.ChainTask.VoidValue

            Try
                MyBase.Inner.Perform(data, renderTarget)
            Catch rExcept As RenderException
                DrawErrorNotification(data.Dimensions, renderTarget)
                Throw
            End Try
        End Function


        ' Nachlauf - aufurufen wenn ein Fehler aufgetreten ist
        Private Shared Sub DrawErrorNotification(ByVal dimensions As USizeF, ByVal renderTarget As IRenderable)
            Dim r As New URectangleF(UPointF.Empty, dimensions)

            ' Weiß löschen - auf jeden Fall!
            renderTarget.FillRect(Brushes.White, r)

            Dim errorText As String = "Unerwarteter Fehler beim Erzeugen der Ausgabe."
            Using font As New Font("Arial", 15, FontStyle.Bold, GraphicsUnit.World)
                Dim height As Single = font.GetHeight()
                Dim rect As URectangleF = r
                ' The text rectangle is moved down so its top sits half a font height above the
                ' page's vertical centre, centering one line of text.
                rect.Y = r.VerticalCenter - font.Height / 2
                renderTarget.DrawString(errorText, font, Brushes.Black, rect, HorizontalAlignment.Center)
            End Using
        End Sub

    End Class

#End Region

End Namespace
