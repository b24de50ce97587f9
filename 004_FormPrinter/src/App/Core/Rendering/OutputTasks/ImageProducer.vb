' Creates the output media for rendering. ImageProducer makes a white bitmap sized to the rounded
' item dimensions and lets the inner task draw into it through an IRenderable built from its
' Graphics. PdfDocumentProducer adds one PDF page per item, sized from the same rounded
' dimensions, and hands each page's IRenderable to the inner task. Both get the drawing target
' from a provider function, so neither link depends on how the renderable wraps Graphics or
' PdfPage.
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.ChainTask.SimpleTasks
Imports System.Drawing.Imaging


Namespace App.Core.Rendering.OutputTasks


#Region "ImageProducer"

    Public Class ImageProducer(Of TOutputData As IDimensions)
        Inherits Common.ChainTask.ChainTaskLink(Of TOutputData, VoidValue, Image, TOutputData, IRenderable, VoidValue)

        Private ReadOnly resolution As Resolution
        Private ReadOnly renderableProvider As Func(Of Graphics, IRenderable)


        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of TOutputData, IRenderable, VoidValue), ByVal resolution As Resolution, ByVal renderableProvider As System.Func(Of Graphics, IRenderable))
            MyBase.New(inner)

            Me.resolution = resolution
            Me.renderableProvider = renderableProvider
        End Sub

        ''' <summary>
        ''' Returns a bitmap that the caller must dispose; if drawing fails, the bitmap is disposed
        ''' here and the exception rethrown.
        ''' </summary>
        Public Overrides Function Perform(ByVal data As TOutputData, ByVal arg As VoidValue) As Image
            If data Is Nothing Then Throw New ArgumentNullException("Die übergebenen Daten dürfen nicht nicht null sein")

            Dim dims As USize = USize.Round(data.Dimensions) ' Dimensionen auf ein Ausgabeformat Bilder erzeugen immer gerundet werden


            Dim r As Image = ImageUtils.CreateBitmap(dims, resolution)

            Try
                Using g As Graphics = r.CreateUGraphics()
                    ' Voreinstellungen und Farbe für die Renderableinitialisierung des Hintergrunds
                    g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    g.Clear(Color.White)

                    ' Ausgabeobjekt erzeugen und Inhalt übermitteln
                    Dim renderable = renderableProvider.Invoke(g)
                    Inner.Perform(data, renderable)
                End Using
                ' Returning inside Using disposes the Graphics first, so the returned image
                ' carries no open drawing context.
                Return r

            Catch ex As Exception
                r.Dispose()
                Throw
            End Try
        End Function

    End Class

#End Region


#Region "PdfDocumentProducer"

    Public Class PdfDocumentProducer(Of TOutputData As IDimensions)
        Inherits Common.ChainTask.ChainTaskLink(Of IEnumerable(Of TOutputData), VoidValue, PdfSharp.Pdf.PdfDocument, TOutputData, IRenderable, VoidValue)

        Private ReadOnly renderableProvider As Func(Of PdfSharp.Pdf.PdfPage, IRenderable)


        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of TOutputData, IRenderable, VoidValue), ByVal renderableProvider As System.Func(Of PdfSharp.Pdf.PdfPage, IRenderable))
            MyBase.New(inner)

            If renderableProvider Is Nothing Then Throw New ArgumentNullException("renderableProvider")
            Me.renderableProvider = renderableProvider
        End Sub

        ''' <summary>
        ''' The inner task works on single items, so the nested sequences are flattened before it is
        ''' initialized.
        ''' </summary>
        Public Overrides Sub InitializePerform(ByVal allData As IEnumerable(Of IEnumerable(Of TOutputData)))
            MyBase.Inner.InitializePerform(allData.Flatten())
        End Sub

        ''' <summary>
        ''' Each item becomes one page, in order; an empty sequence gives a document with no pages.
        ''' The document is returned unsaved.
        ''' </summary>
        Public Overrides Function Perform(ByVal data As IEnumerable(Of TOutputData), ByVal arg As VoidValue) As PdfSharp.Pdf.PdfDocument
            Dim r As New PdfSharp.Pdf.PdfDocument

            For Each dataItem As TOutputData In data
                Dim currentPage = r.AddPage()
                Me.RenderPage(currentPage, dataItem)
            Next

            Return r
        End Function


        Private Sub RenderPage(ByVal target As PdfSharp.Pdf.PdfPage, ByVal data As TOutputData)
            Dim pageSize As USize = USize.Round(data.Dimensions)

            ' Dimensions are read as hundredths of an inch: for example 850 by 1100 gives an 8.5
            ' by 11 inch page.
            target.Width = New PdfSharp.Drawing.XUnit(pageSize.Width / 100, PdfSharp.Drawing.XGraphicsUnit.Inch)
            target.Height = New PdfSharp.Drawing.XUnit(pageSize.Height / 100, PdfSharp.Drawing.XGraphicsUnit.Inch)

            Dim pageRenderable = renderableProvider.Invoke(target)
            MyBase.Inner.Perform(data, pageRenderable)
        End Sub

    End Class

#End Region

End Namespace
