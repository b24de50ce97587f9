' Saves an Image produced by an inner chain task as JPEG, giving the base writer the JPEG format
' and overriding its save step so that each save carries a single quality parameter taken from the
' constructor value.
Imports System.Drawing.Imaging
Imports System.IO
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
    Public Class JpegFileWriter(Of TOutputData)
        Inherits ImageFileWriter(Of TOutputData)

        ''' <summary>
        ''' Fixed for the life of the writer, so every image it saves uses the same setting.
        ''' </summary>
        Private ReadOnly compression As Integer

        Public Sub New(inner As IChainTask(Of TOutputData, VoidValue, Image), compression As Integer)
            MyBase.New(inner, ImageFormat.Jpeg)
            ' Used as the GDI+ JPEG Encoder.Quality value, 0 to 100, where higher keeps more
            ' detail.
            Me.compression = compression
        End Sub

        Protected Overrides Sub PerformSave(stream As Stream, data As Image)
            Dim ici As ImageCodecInfo = _format.GetImageDecoder
            ' A new parameter set is built for each save, and Using disposes it once Save returns.
            Using ep As EncoderParameters = GetEncoderParams()
                data.Save(stream, ici, ep)
            End Using
        End Sub

        ''' <summary>
        ''' Builds a set with a single slot; for example, a compression of 85 becomes Quality 85L.
        ''' </summary>
        Private Function GetEncoderParams() As EncoderParameters
            'Compreception for Jpegs: https://msdn.microsoft.com/en-us/library/system.drawing.imaging.encoderparameters(v=vs.110).aspx
            Dim ep As New Imaging.EncoderParameters(1)
            ' Encoder.Quality takes a Long value, hence CLng.
            ep.Param(0) = New Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(compression))
            Return ep
        End Function
    End Class
End Namespace
