Imports FormPrinter.App.Common.Utils
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports FormPrinter.App.Common.ChainTask

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' A Task for converting DataS to PdfPage
    ''' You have to deliver the Dimensions of the PDF-Page
    ''' TData: Type of Data to convert
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PdfDocumentProducer(Of TOutputData As IDimensions)
        Inherits ChainTaskLink(Of IEnumerable(Of TOutputData), VoidValue, PdfDocument, TOutputData, IRenderable, VoidValue)

        Private ReadOnly renderableProvider As Func(Of PdfPage, IRenderable)

        Public Sub New(inner As IChainTask(Of TOutputData, IRenderable, VoidValue),
                       renderableProvider As Func(Of PdfPage, IRenderable))
            MyBase.New(inner)
            If renderableProvider Is Nothing Then Throw New ArgumentNullException(NameOf(renderableProvider))
            Me.renderableProvider = renderableProvider
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of TOutputData)))
            ' Inner works on single items, so the nested batches are flattened into one sequence
            ' first.
            inner.InitializePerform(allData.Flatten)
        End Sub

        ''' <summary>
        ''' Perform the conversion
        ''' </summary>
        ''' <param name="data">Data to convert to PDF</param>
        ''' <returns>PdfDocument with the converted PdfPage</returns>
        ''' <remarks></remarks>
        Public Overrides Function Perform(data As IEnumerable(Of TOutputData), arg As VoidValue) As PdfDocument
            Dim doc = New PdfDocument

            ' One PDF page is added per item, in enumeration order. Empty data gives a document
            ' without pages.
            For Each d In data
                Dim page = doc.AddPage
                RenderPage(page, d)
            Next

            Return doc
        End Function

        ''' <summary>
        ''' Set PdfPage Dimensions, initialize a IRenderable and render this page to PdfPage
        ''' </summary>
        ''' <param name="target">PdfPage with no content</param>
        ''' <param name="data">Page Data to render</param>
        ''' <remarks></remarks>
        Private Sub RenderPage(target As PdfPage, data As TOutputData)
            ' Dimensions are read as hundredths of an inch: rounded, then divided by 100. For
            ' example, 850 x 1100 gives a page of 8.5 x 11 inches.
            Dim size = USize.Round(data.Dimensions)
            target.Width = New XUnit(size.Width / 100, XGraphicsUnit.Inch)
            target.Height = New XUnit(size.Height / 100, XGraphicsUnit.Inch)
            'initialize renderable
            Dim renderable As IRenderable = renderableProvider.Invoke(target)
            inner.Perform(data, renderable)
        End Sub

    End Class
End Namespace
