' Applies a 3x3 box blur to 24-bit RGB pixel bytes. ApplyFilter clones the bitmap, locks the
' source and the clone as Format24bppRgb, copies the source bytes out, filters them and copies the
' result into the clone. Each channel byte is averaged with the same channel of its eight
' neighbours, which lie 3 bytes to the side and one stride above or below. The first and last rows
' and the first and last pixel of each row are set to 255.
Imports System.Drawing.Imaging
Imports FormPrinter.App.Common.Utils

Namespace App.Common.Draw
Public Class SmoothFilter

    Public Shared Function ApplyFilter(source As Bitmap) As Bitmap
        ' The clone gives the result the same size; all its locked pixel bytes are then
        ' overwritten.
        Dim Result As Bitmap = CType(source.Clone, Bitmap)
        Dim SourceData As BitmapData = source.LockBits(New Rectangle(Point.Empty, Result.Size), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
        Dim ResultData As BitmapData = Result.LockBits(New Rectangle(Point.Empty, Result.Size), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
        Try

            Dim SourceMem As Byte() = SourceData.CopyToArray

            ' Passing Width*3 as rowBytes limits filtering to pixel bytes, so the padding at the
            ' end of each row stays 0 in the result.
            Dim ResultMem As Byte() = ApplyFilterToRgb24Bytes(SourceMem, SourceData.Stride, SourceData.Height, SourceData.Width * 3)
            Runtime.InteropServices.Marshal.Copy(ResultMem, 0, ResultData.Scan0, ResultMem.Length)
        Finally
            source.UnlockBits(SourceData)
            Result.UnlockBits(ResultData)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Treats the whole stride as pixel data, so padding bytes are filtered too, and the border
    ''' test uses stride instead of the pixel width.
    ''' </summary>
    Public Shared Function ApplyFilterToRgb24Bytes(bmpPSource As Byte(), stride As Integer, height As Integer) As Byte()
        Return ApplyFilterToRgb24Bytes(bmpPSource, stride, height, stride)
    End Function

    Private Shared Function ApplyFilterToRgb24Bytes(bmpPSource As Byte(), stride As Integer, height As Integer, rowBytes As Integer) As Byte()
        Dim bmpPResult(bmpPSource.Length - 1) As Byte
        Dim SumValue As Integer
        Dim ResVal As Integer
        For i As Integer = 0 To height - 1
            Dim upper As Integer = (i - 1) * stride
            Dim middle As Integer = i * stride
            Dim lower As Integer = (i + 1) * stride
            For j As Integer = 0 To rowBytes - 1
                ' Any exception for a single byte is swallowed, and that byte keeps its initial
                ' value of 0.
                Try
                    ' For example, a row 4 pixels wide gives rowBytes 12: bytes 3 to 8 (pixels 1
                    ' and 2) are averaged, and bytes 0 to 2 and 9 to 11 become 255.
                    If i = 0 Or i = height - 1 Or j < 3 Or j > rowBytes - 4 Then
                        'Kanten auslassen
                        ResVal = 255
                    Else
                        SumValue = _
                            0 + _
                            bmpPSource(upper + j - 3) + bmpPSource(upper + j) + _
                            bmpPSource(upper + j + 3) + _
                            bmpPSource(middle + j - 3) + bmpPSource(middle + j) + _
                            bmpPSource(middle + j + 3) + _
                            bmpPSource(lower + j - 3) + bmpPSource(lower + j) + _
                            bmpPSource(lower + j + 3)

                        ' Multiplying by about 1/9 and rounding with CInt keeps the value within a
                        ' byte; nine bytes of 255 sum to 2295, which gives 255.
                        ResVal = CInt(SumValue * 0.11111111!)
                    End If
                    bmpPResult(middle + j) = CByte(ResVal)
                Catch ex As Exception

                End Try
            Next j
        Next i
        Return bmpPResult
    End Function

End Class
End Namespace
