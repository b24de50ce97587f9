Imports System.Drawing.Imaging
Imports System.IO
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Render output to Stream in Image File Format
    ''' </summary>
    ''' <typeparam name="TOutputData">Type of Data to Convert</typeparam>
    Public Class ImageFileWriter(Of TOutputData)
        Inherits ChainTaskLink(Of TOutputData, Stream, VoidValue, TOutputData, VoidValue, Image)

        ''' <summary>
        ''' Protected so subclasses can save with their own codec and keep the format.
        ''' </summary>
        Protected ReadOnly _format As ImageFormat

        Public Sub New(inner As IChainTask(Of TOutputData, VoidValue, Image), format As ImageFormat)
            MyBase.New(inner)
            If format Is Nothing Then Throw New ArgumentNullException(NameOf(format))
            _format = format
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of TOutputData))
            inner.InitializePerform(allData)
        End Sub

        ''' <summary>
        ''' Render an Image ans save it to a Stream
        ''' </summary>
        ''' <param name="data">Data to convert to a ImageFormat</param>
        ''' <param name="stream">The stream for outputting the Image</param>
        ''' <remarks></remarks>
        Public Overrides Function Perform(data As TOutputData, stream As Stream) As VoidValue
            ' Inner takes no argument, so Nothing stands for VoidValue.
            Dim img = inner.Perform(data, Nothing)
            Try
                PerformSave(stream, img)
            Finally
                ' This writer owns the rendered image and disposes it after saving. Subclasses can
                ' change that through ReleaseImage.
                ReleaseImage(img)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Overridable hook: JpegFileWriter replaces it to pass encoder parameters.
        ''' </summary>
        Protected Overridable Sub PerformSave(stream As Stream, data As Image)
            data.Save(stream, _format)
        End Sub

        Protected Overridable Sub ReleaseImage(img As Image)
            img.Dispose()
        End Sub
    End Class
End Namespace
