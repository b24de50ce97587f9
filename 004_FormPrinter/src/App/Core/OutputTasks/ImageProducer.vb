' Renders the output data into a new white bitmap at a resolution of 300, sized to the data's
' dimensions rounded to whole units, and returns that image. A Graphics on the bitmap is set up
' for anti-aliased drawing, wrapped by the supplied provider into a render target and handed to
' the inner chain task, which does all of the drawing.
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
Public Class ImageProducer(Of TOutputData As IDimensions)
    Inherits ChainTaskLink(Of TOutputData, VoidValue, Image, TOutputData, IRenderable, VoidValue)

#Region "Konstruktor"

    Private ReadOnly resolution As New Resolution(300)
    Private ReadOnly renderableProvider As Func(Of Graphics, IRenderable)

    Public Sub New(inner As IChainTask(Of TOutputData, IRenderable, VoidValue), renderableProvider As Func(Of Graphics, IRenderable))
        MyBase.New(inner)

        If renderableProvider Is Nothing Then Throw New ArgumentNullException(NameOf(renderableProvider))

        Me.renderableProvider = renderableProvider
    End Sub

#End Region

    Public Overrides Function Perform(data As TOutputData, arg As VoidValue) As Image
        If data Is Nothing Then Throw New ArgumentNullException("Die übergebenen Daten dürfen nicht nicht null sein")


        Dim size = USize.Round(data.Dimensions)


        Dim img As Image = ImageUtils.CreateBitmap(size, resolution)
        Try
            Using grafix As Graphics = img.CreateUGraphics()
                grafix.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                grafix.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                grafix.Clear(Drawing.Color.White)

                Dim renderTarget = renderableProvider.Invoke(grafix)

                inner.Perform(data, renderTarget)
            End Using

            Return img

        Catch ex As Exception
            ' On any failure the bitmap is disposed before the exception is rethrown, so the
            ' caller gets either a finished image, which it then owns, or the exception.
            img.Dispose()
            Throw
        End Try
    End Function

End Class

End Namespace
