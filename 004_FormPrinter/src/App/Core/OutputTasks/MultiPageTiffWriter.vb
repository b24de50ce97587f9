Imports System.Drawing.Imaging
Imports System.IO
Imports FormPrinter.App.Common.ChainTask
Imports FormPrinter.App.Common.Utils

Namespace App.Core.OutputTasks
    ''' <summary>
    ''' Write Image data as a TiffFormat with Multiple Pages to Stream
    ''' </summary>
    ''' <typeparam name="TOutputData">Type of Returned Image / Page in Output</typeparam>
    ''' <remarks></remarks>
    Public Class MultiPageTiffWriter(Of TOutputData)
        Inherits ChainTaskLink(Of IEnumerable(Of TOutputData), Stream, VoidValue, TOutputData, VoidValue, Image)

        Public Sub New(inner As IChainTask(Of TOutputData, VoidValue, Image))
            MyBase.New(inner)
        End Sub

        ''' <summary>
        ''' Disposes every page, including the first, so this runs only after Flush or after a failure.
        ''' </summary>
        Private Shared Sub ReleaseImages(images As IEnumerable(Of Image))
            For Each img In images
                img.Dispose()
            Next
        End Sub

        Public Overrides Sub InitializePerform(allData As IEnumerable(Of IEnumerable(Of TOutputData)))
            inner.InitializePerform(allData.Flatten)
        End Sub

        ''' <summary>
        ''' Render multiple Data to Tiff Image as MultiPage Document
        ''' </summary>
        ''' <param name="data">Data to ConvertJ</param>
        ''' <param name="stream">a Stream for saving the MultiPage TIFF</param>
        ''' <remarks></remarks>
        Public Overrides Function Perform(data As IEnumerable(Of TOutputData), stream As Stream) As VoidValue
            ' With empty data, nothing is written to the stream.
            If data.Any Then
                ' All pages are rendered into memory first, because the first image must start the
                ' file before the others are appended.
                Dim lstPages = GetImages(data)
                Try
                Dim firstPage = lstPages.First

                Dim tiffCodec = ImageFormat.Tiff.GetImageDecoder
                ' One parameter set is reused. Its single entry is replaced before each save step.
                Dim ep As New EncoderParameters(1)

                Try
                    'Save first Page and init Multipage-Output
                    ep.Param(0) = New EncoderParameter(Encoder.SaveFlag, CLng(EncoderValue.MultiFrame))
                    ' MultiFrame on the first Save opens a multi-frame TIFF. Later frames are added
                    ' through SaveAdd on this same first image.
                    firstPage.Save(stream, tiffCodec, ep)

                    'Add all Frames to MultiPage-Document
                    ep.Param(0) = New EncoderParameter(Encoder.SaveFlag, CLng(EncoderValue.FrameDimensionPage))
                    For Each p In lstPages.Skip(1)
                        ' Each further image becomes a new page, in data order.
                        firstPage.SaveAdd(p, ep)
                    Next

                    ep.Param(0) = New EncoderParameter(Encoder.SaveFlag, CLng(EncoderValue.Flush))
                    ' Flush completes the multi-frame file. Without it the TIFF is left unfinished.
                    firstPage.SaveAdd(ep)
                Catch ex As NotImplementedException
                    ' GDI+ without SaveAdd (libgdiplus): the file is written anew by LibTiff.
                    stream.SetLength(0)
                    WriteWithLibTiff(lstPages, stream)
                End Try

                Finally
                    'Release memory of all references Images
                    ReleaseImages(lstPages)
                End Try

            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' One TIFF page (RGB, LZW) per image, in order, with the images' resolution.
        ''' </summary>
        Private Shared Sub WriteWithLibTiff(images As IEnumerable(Of Image), stream As Stream)
            Dim pageCount = images.Count
            ' LibTiff reads back what it wrote while it links the pages, so it writes to memory
            ' first.
            Dim buffer As New MemoryStream()
            Dim tif = BitMiracle.LibTiff.Classic.Tiff.ClientOpen("MultiPageTiff", "w", buffer, New BitMiracle.LibTiff.Classic.TiffStream())
            For Each img In images
                Using bmp As New Bitmap(img.Width, img.Height, PixelFormat.Format24bppRgb)
                    bmp.SetResolution(img.HorizontalResolution, img.VerticalResolution)
                    Using g = Graphics.FromImage(bmp)
                        g.DrawImage(img, 0, 0, img.Width, img.Height)
                    End Using
                    With tif
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.IMAGEWIDTH, bmp.Width)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.IMAGELENGTH, bmp.Height)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.SAMPLESPERPIXEL, 3)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.BITSPERSAMPLE, 8)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.ORIENTATION, BitMiracle.LibTiff.Classic.Orientation.TOPLEFT)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.PLANARCONFIG, BitMiracle.LibTiff.Classic.PlanarConfig.CONTIG)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.PHOTOMETRIC, BitMiracle.LibTiff.Classic.Photometric.RGB)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.COMPRESSION, BitMiracle.LibTiff.Classic.Compression.LZW)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.ROWSPERSTRIP, bmp.Height)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.XRESOLUTION, bmp.HorizontalResolution)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.YRESOLUTION, bmp.VerticalResolution)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.RESOLUTIONUNIT, BitMiracle.LibTiff.Classic.ResUnit.INCH)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.SUBFILETYPE, BitMiracle.LibTiff.Classic.FileType.PAGE)
                        .SetField(BitMiracle.LibTiff.Classic.TiffTag.PAGENUMBER, .CurrentDirectory(), pageCount)
                    End With
                    Dim data = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
                    Try
                        Dim row(bmp.Width * 3 - 1) As Byte
                        For y = 0 To bmp.Height - 1
                            Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, row.Length)
                            ' GDI+ keeps the pixels as BGR, TIFF as RGB.
                            For x = 0 To row.Length - 1 Step 3
                                Dim blue = row(x)
                                row(x) = row(x + 2)
                                row(x + 2) = blue
                            Next
                            tif.WriteScanline(row, y)
                        Next
                    Finally
                        bmp.UnlockBits(data)
                    End Try
                    tif.WriteDirectory()
                End Using
            Next
            tif.Flush()
            buffer.WriteTo(stream)
        End Sub

        ''' <summary>
        ''' Convert Data to a List of Render Images
        ''' </summary>
        ''' <param name="data">Data to convert</param>
        ''' <returns>List of Convertedd Images</returns>
        ''' <remarks>All Tiff Pages are in memory until the complete Data is initialized</remarks>
        Private Function GetImages(data As IEnumerable(Of TOutputData)) As IEnumerable(Of Image)
            Dim images As New List(Of Image)
            Try
                For Each d As TOutputData In data
                    images.Add(inner.Perform(d, Nothing))
                Next
            Catch
                ReleaseImages(images)
                Throw
            End Try
            Return images.ToArray()
        End Function
    End Class
End Namespace
