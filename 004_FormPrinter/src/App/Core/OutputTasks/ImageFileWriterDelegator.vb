' Writes a sequence of items as image files to a stream, with the writer picked from the
' ImageFormat given at construction. TIFF goes to a multi-page writer that takes the whole
' sequence. JPEG and every other format go to single-item writers that are adapted to sequences.
' All three writers wrap lockableInner, which turns each item into a System.Drawing.Image.
Imports System.Drawing.Imaging
Imports System.IO
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils


Namespace App.Core.OutputTasks
Public Class ImageFileWriterDelegator(Of TData)
    Inherits DelegatorBaseTask(Of IEnumerable(Of TData), Stream, VoidValue, TData,
                               VoidValue, System.Drawing.Image)
#Region "Fields"

    Private ReadOnly _format As ImageFormat
    Private ReadOnly _multiPageTiffWriter As MultiPageTiffWriter(Of TData)
    Private ReadOnly _jpegFileWriter As IChainTask(Of IEnumerable(Of TData), Stream, VoidValue)
    Private ReadOnly _imageFileWriter As IChainTask(Of IEnumerable(Of TData), Stream, VoidValue)

#End Region


#Region "Methods"

    Public Sub New(inner As IChainTask(Of TData, VoidValue, System.Drawing.Image), format As ImageFormat)
        MyBase.New(inner)
        _format = format
        _multiPageTiffWriter = New MultiPageTiffWriter(Of TData)(lockableInner)
        ' JPEG gets its own writer instead of going through the generic ImageFileWriter with the
        ' format.
        _jpegFileWriter =
            ChainTaskFactory.AsEnumerableDataAdapter(Of TData, Stream,
                VoidValue)(New JpegFileWriter(Of TData)(lockableInner, 97))
        _imageFileWriter =
            ChainTaskFactory.AsEnumerableDataAdapter(Of TData, Stream,
                VoidValue)(New ImageFileWriter(Of TData)(lockableInner, format))
        RegisterDelegatorOptions(
            {_multiPageTiffWriter, _jpegFileWriter, _imageFileWriter})
    End Sub


    Protected Overrides Function ConvertAllDataDataTypeToInnerDataType(
        allData As IEnumerable(Of IEnumerable(Of TData))) As IEnumerable(Of TData)
        ' The inner task works on single items, so the nested sequences are merged into one
        ' sequence of TData.
        Return allData.Flatten()
    End Function


    Protected Overrides Function SelectOptionForPerform(data As IEnumerable(Of TData),
                                                        arg As Stream) As IChainTask( _
        Of IEnumerable(Of TData), Stream, VoidValue)
        ' Is compares references, so only the shared ImageFormat.Tiff and ImageFormat.Jpeg
        ' instances match. A separately built ImageFormat with the same Guid falls through to
        ' _imageFileWriter.
        If _format Is ImageFormat.Tiff Then
            Return _multiPageTiffWriter
        End If
        If _format Is ImageFormat.Jpeg Then
            Return _jpegFileWriter
        End If
        Return _imageFileWriter
    End Function

#End Region
End Class
End Namespace
