' Turns one data item into an image file on a stream: the inner task renders the item to an Image,
' this link saves it in a fixed format and then disposes it. JPEGFileWriter changes only the
' saving step, adding a quality parameter to the JPEG encoder.
Imports System.Drawing.Imaging
Imports System.IO

Imports FormPrinter.App.Common.ChainTask.SimpleTasks


Namespace App.Core.Rendering.OutputTasks

#Region "ImageFileWriter"

    Public Class ImageFileWriter(Of TOutputData)
        Inherits Common.ChainTask.ChainTaskLink(Of TOutputData, IO.Stream, Common.ChainTask.VoidValue, TOutputData, Common.ChainTask.VoidValue, Image)

        Protected ReadOnly format As ImageFormat


        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of TOutputData, Common.ChainTask.VoidValue, Image), ByVal format As ImageFormat)
            MyBase.New(inner)

            If format Is Nothing Then Throw New ArgumentNullException("format")
            Me.format = format
        End Sub


        Public Overrides Sub InitializePerform(ByVal allData As IEnumerable(Of TOutputData))
            Inner.InitializePerform(allData)
        End Sub


        Public Overrides Function Perform(ByVal data As TOutputData, ByVal stream As Stream) As Common.ChainTask.VoidValue
            ' The inner task takes no argument, so Nothing is passed; the returned image is owned
            ' and released by this link.
            Dim img As Image = Inner.Perform(data, Nothing)
            Try
                PerformSave(stream, img)
            Finally
                ReleaseImage(img)
            End Try
            Return Nothing
        End Function


        ''' <summary>
        ''' Overridable so subclasses can choose encoder and parameters; the base saves with the
        ''' format given to the constructor.
        ''' </summary>
        Protected Overridable Sub PerformSave(ByVal stream As Stream, ByVal data As Image)
            data.Save(stream, format)
        End Sub


        Protected Overridable Sub ReleaseImage(ByVal img As Image)
            img.Dispose()
        End Sub

    End Class

#End Region


#Region "JPEGFileWriter"

    Public Class JPEGFileWriter(Of TOutputData)
        Inherits ImageFileWriter(Of TOutputData)

        Private ReadOnly compression As Integer


        ''' <summary>
        ''' The format is always JPEG; compression is passed through unchecked as the encoder
        ''' quality.
        ''' </summary>
        Public Sub New(ByVal inner As Common.ChainTask.IChainTask(Of TOutputData, Common.ChainTask.VoidValue, Image), ByVal compression As Integer)
            MyBase.New(inner, ImageFormat.Jpeg)
            Me.compression = compression
        End Sub


        Protected Overrides Sub PerformSave(ByVal stream As Stream, ByVal data As Image)
            Dim decoder As ImageCodecInfo = format.GetImageDecoder()
            Dim encoderParams As EncoderParameters = GetEncoderParams()

            data.Save(stream, decoder, encoderParams)
        End Sub


        Private Function GetEncoderParams() As EncoderParameters
            Dim encoderParams As New EncoderParameters(1)
            ' One parameter only. Encoder.Quality expects a Long, hence CLng; for example
            ' compression 75 is saved as quality 75.
            encoderParams.Param(0) = New EncoderParameter(Encoder.Quality, CLng(compression))

            Return encoderParams
        End Function

    End Class

#End Region

End Namespace
