Imports System.IO
Imports FormPrinter.App.Common.ChainTask
Imports PdfSharp.Pdf

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Renders a single Page of Data to a PdfDocument and saves it to Stream
    ''' The done by composing a ChainTaskLink: TData->PdfPage->PdfDocument
    ''' TData is Type of source Data (e.g. PageWithContent)
    ''' </summary>
    Public Class PdfFileWriter(Of TOutputData)
        Inherits ChainTaskLink(Of TOutputData, Stream, VoidValue, TOutputData, VoidValue, PdfDocument)

        Public Sub New(inner As IChainTask(Of TOutputData, VoidValue, PdfDocument))
            MyBase.New(inner)
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of TOutputData))
            inner.InitializePerform(allData)
        End Sub

        ''' <summary>
        ''' Render a PdfDocument and Save it to a Stream
        ''' </summary>
        ''' <param name="data">Data to Convert</param>
        ''' <param name="stream">Output Stream</param>
        ''' <remarks></remarks>
        Public Overrides Function Perform(data As TOutputData, stream As Stream) As VoidValue
            ' Inner builds a complete PdfDocument for this single item.
            Dim page = inner.Perform(data, Nothing)
            ' False leaves the stream open, so the caller that opened it stays responsible for
            ' closing it.
            page.Save(stream, False)
            ' The document is released right after saving and is not used afterwards.
            page.Dispose()

            Return Nothing
        End Function
    End Class
End Namespace
