' Converts form images into gray and binary pixel grids and finds form elements in them:
' horizontal lines, framed rectangles and check boxes. A caller gets a gray array indexed (row,
' column) from ScaleToSwData or TransformToSwData, picks a threshold with OptimalThreshold, and
' turns the array into a Boolean grid in which True marks pixels at or above the threshold (the
' lighter ones). That grid goes to DetectLines, DetectRectangles or DetectCheckBoxes. All three
' detectors build connected areas with Segement, which scans the grid column by column, splits
' each column into vertical runs (VChain) and grows Area objects whose runs stay ordered by column
' and then top. The detectors then filter and reshape those Area objects in place, using fill
' ratios, histograms and neighbour-column checks, and they poll the cancellation token between
' steps.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading


Namespace App.Core.AutoRecognition

    ''' <summary>
    ''' Every member is shared, and the only state is the constants below. Each grid is indexed (y,
    ''' x), so GetLength(0) is the height and GetLength(1) is the width.
    ''' </summary>
    Public Class ImgAnalyse

        ''' <summary>
        ''' Smallest check-box width accepted by DetectCheckBoxes, and one input to its size limits.
        ''' </summary>
        Private Const RectMinwidth As Int32 = 6
        ''' <summary>
        ''' Smallest height a rectangle candidate may have in DetectRectangles. The final height
        ''' histogram starts counting at this value, and DetectCheckBoxes uses it for its size
        ''' limit.
        ''' </summary>
        Private Const RectMinheight As Int32 = 11
        ''' <summary>
        ''' PrepareDetectRectangle ignores vertical runs taller than this. It is also the largest
        ''' height counted in DetectRectangles' final height histogram.
        ''' </summary>
        Private Const RectMaxheight As Int32 = 55

        ''' <summary>
        ''' Margins (left, top, right, bottom) that define the content rectangle: detected lines and
        ''' rectangles must lie inside it. For an 800 x 1000 grid the content rectangle is (11, 12)
        ''' with size 777 x 976.
        ''' </summary>
        Private Shared ReadOnly ContentRectMargin As Padding = New Padding(11, 12, 12, 12)

        ''' <summary>
        ''' Returns the gray grid of bmp at targetSize. Every path passes a 24-bit RGB bitmap to
        ''' TransformToSwData, and any temporary bitmap is disposed. The caller keeps ownership of
        ''' bmp.
        ''' </summary>
        Public Shared Function ScaleToSwData(bmp As Bitmap, targetSize As Size) As Byte(,)
            Dim scaled As Bitmap
            ' When the size differs, the image is redrawn with bilinear filtering into a new
            ' 24-bit bitmap of the target size.
            If bmp.Size <> targetSize Then
                scaled = New Bitmap(targetSize.Width, targetSize.Height, PixelFormat.Format24bppRgb)
                Try
                    Using g = Graphics.FromImage(scaled)
                        g.InterpolationMode = Drawing2D.InterpolationMode.Bilinear
                        g.DrawImage(bmp, New Rectangle(0, 0, scaled.Width, scaled.Height), New Rectangle(0, 0, bmp.Width, bmp.Height), GraphicsUnit.Pixel)
                    End Using
                    ' The conversion runs inside the Try, so the temporary bitmap is disposed even
                    ' when the conversion throws.
                    Return TransformToSwData(scaled)
                Finally
                    scaled.Dispose()
                End Try
            End If

            ' At the same size, a 24-bit bitmap is used directly. Any other pixel format is
            ' redrawn at the same size only to change the format.
            If bmp.PixelFormat = PixelFormat.Format24bppRgb Then
                scaled = bmp
            Else
                scaled = New Bitmap(targetSize.Width, targetSize.Height, PixelFormat.Format24bppRgb)
                Try
                    Using g = Graphics.FromImage(scaled)
                        ' Nearest-neighbour filtering at an unchanged size copies pixel values
                        ' instead of blending them.
                        g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                        g.DrawImage(bmp, New Rectangle(0, 0, scaled.Width, scaled.Height), New Rectangle(0, 0, bmp.Width, bmp.Height), GraphicsUnit.Pixel)
                    End Using
                Catch
                    ' The copy is disposed here only when drawing fails. On success, the Finally
                    ' below disposes it.
                    scaled.Dispose()
                    Throw
                End Try
            End If

            Try
                Return TransformToSwData(scaled)
            Finally
                ' The bitmap passed in belongs to the caller, so only a copy made here is
                ' disposed.
                If scaled IsNot bmp Then scaled.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Averages the three colour bytes of each pixel into one gray byte, giving an array
        ''' indexed (y, x). Any pixel format other than 24-bit RGB is rejected with an
        ''' ArgumentException.
        ''' </summary>
        Public Shared Function TransformToSwData(bmp As Bitmap) As Byte(,)
            If bmp.PixelFormat <> PixelFormat.Format24bppRgb Then
                Throw New ArgumentException("Bild ist nicht im RGB24-Format")
            End If
            Dim bmpData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.[ReadOnly], PixelFormat.Format24bppRgb)
            Try
                ' The buffer size is stride times height, so the padding at the end of each row is
                ' copied too.
                Dim rgbValues = New Byte(bmpData.Stride * bmpData.Height - 1) {}

                Marshal.Copy(bmpData.Scan0, rgbValues, 0, rgbValues.Length)
                Dim w = bmp.Width, h = bmp.Height

                Dim data = New Byte(h - 1, w - 1) {}
                ' Lookup table from the sum of three channels (0 to 765) to their integer mean.
                ' For example, the bytes 30, 60 and 90 sum to 180, and the table gives 60. Channel
                ' order does not matter for a sum.
                Dim vals As Byte() = New Byte(765) {}
                For i As Integer = 0 To vals.Length - 1
                    vals(i) = CByte(i \ 3)
                Next

                For y As Integer = 0 To h - 1
                    ' Each row starts at y times the stride and not at y times 3 times the width,
                    ' because rows may be padded.
                    Dim v = y * bmpData.Stride
                    For x As Integer = 0 To w - 1
                        ' CShort makes the addition run in Short arithmetic, so a sum up to 765
                        ' does not overflow a Byte.
                        data(y, x) = vals(CShort(rgbValues(v)) + rgbValues(v + 1) + rgbValues(v + 2))
                        v += 3
                    Next
                Next
                Return data
            Finally
                ' The bits are unlocked in the Finally block, so the bitmap is released even if
                ' the copy or the loop throws.
                bmp.UnlockBits(bmpData)
            End Try
        End Function

        ''' <summary>
        ''' Maps a binary grid to gray values: True becomes 255 and False becomes 0. The array shape
        ''' is kept.
        ''' </summary>
        Public Shared Function TransformToSwData(binData As Boolean(,)) As Byte(,)
            Dim w = binData.GetLength(1), h = binData.GetLength(0)
            Dim swData = New Byte(h - 1, w - 1) {}
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    swData(y, x) = CByte(If(binData(y, x), 255, 0))
                Next
            Next
            Return swData
        End Function

        ''' <summary>
        ''' Builds a new 24-bit bitmap showing the gray grid. The caller owns the returned image and
        ''' must dispose it.
        ''' </summary>
        Public Shared Function TransformToBitmap(swData As Byte(,)) As Image
            Dim w = swData.GetLength(1), h = swData.GetLength(0)
            Dim bmp = New Bitmap(w, h, PixelFormat.Format24bppRgb)
            Dim bmpData = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
            Try
                Dim rgbValues = New Byte(bmpData.Stride * bmpData.Height - 1) {}

                ' The existing buffer is read first, so the row padding bytes are written back
                ' unchanged by the copy below.
                Marshal.Copy(bmpData.Scan0, rgbValues, 0, rgbValues.Length)

                For y As Integer = 0 To h - 1
                    For x As Integer = 0 To w - 1
                        Dim b = y * bmpData.Stride + x * 3
                        ' Writing the same value to all three channels gives a neutral gray pixel.
                        rgbValues(b) = swData(y, x)
                        rgbValues(b + 1) = swData(y, x)
                        rgbValues(b + 2) = swData(y, x)
                    Next
                Next

                Marshal.Copy(rgbValues, 0, bmpData.Scan0, rgbValues.Length)
            Finally
                bmp.UnlockBits(bmpData)
            End Try
            Return bmp
        End Function

        ''' <summary>
        ''' Computes a binarization threshold (optimalVal) and a second, higher value (contrastVal)
        ''' from the gray histogram. Both are returned through ByRef.
        ''' </summary>
        Public Shared Sub OptimalThreshold(swData As Byte(,), ByRef optimalVal As Byte, ByRef contrastVal As Byte)
            Dim histo = Histogramm(swData)
            OptimalThresholdInternal(swData, histo, optimalVal, contrastVal)
        End Sub

        ''' <summary>
        ''' Finds the main histogram peak and a second peak. It may first remove fully white border
        ''' rows and columns from the 255 bin and run again. It then picks a threshold between the
        ''' two peaks, or at the point where the histogram flattens after a single peak, and pulls
        ''' that threshold toward the mean gray value. The histogram array is changed in place.
        ''' </summary>
        Private Shared Sub OptimalThresholdInternal(swData As Byte(,), histo As Int32(),
            ByRef optimalVal As Byte, ByRef contrastVal As Byte)
            Dim mostFoundGrayVal As Byte = 0, mostFoundGrayValCount = 0
            Dim secondMostFoundGrayVal As Byte = 0, secondMostFoundGrayValCount = 0

            ' Because the test is strictly greater, a tie between bins keeps the lowest gray value
            ' as the main peak.
            For i = 0 To histo.Length - 1
                If histo(i) > mostFoundGrayValCount Then
                    mostFoundGrayValCount = histo(i)
                    mostFoundGrayVal = i
                End If
            Next

            ' The second peak is the bin with the highest count that is still strictly below the
            ' main peak's count. It must also have no higher bin nearby on the side facing the
            ' main peak.
            For i = 0 To histo.Length - 1
                If histo(i) > secondMostFoundGrayValCount And histo(i) < mostFoundGrayValCount Then
                    Dim noHigherNeighbour As Boolean = True
                    ' Below the main peak, the check looks at the next seven bins above the
                    ' candidate. Otherwise it looks at up to nine bins below. Both searches stop
                    ' at the ends of the array.
                    If i < mostFoundGrayVal Then
                        For p = i + 1 To i + 8 - 1
                            If p > histo.Length - 1 Then Exit For
                            If histo(p) > histo(i) Then
                                noHigherNeighbour = False
                                Exit For
                            End If
                        Next
                    Else
                        For p = i - 1 To i - 8 - 1 Step -1
                            If p < 0 Then Exit For
                            If histo(p) > histo(i) Then
                                noHigherNeighbour = False
                                Exit For
                            End If
                        Next
                    End If
                    If noHigherNeighbour Then
                        secondMostFoundGrayValCount = histo(i)
                        secondMostFoundGrayVal = i
                    End If

                End If
            Next


            Dim minVal = Math.Min(mostFoundGrayVal, secondMostFoundGrayVal)
            Dim maxVal = Math.Max(mostFoundGrayVal, secondMostFoundGrayVal)
            ' The limit is the pixel count times 5/255, about 2 percent. A 100 x 100 image needs
            ' more than 196.08 pixels in the second peak.
            Dim moreThan5PercentFoundForSecVal = secondMostFoundGrayValCount > swData.Length / 255 * 5

            ' If white (255) dominates, the code measures how much of it lies in fully white outer
            ' rows and columns.
            If mostFoundGrayVal = 255 Or (secondMostFoundGrayVal = 255 And moreThan5PercentFoundForSecVal) Then
                Dim whitePixelCount = GetWhiteBoarderPixelCount(swData)
                Dim ratio As Double = whitePixelCount / histo(255)
                ' If 80 to 99 percent of the white pixels lie in the border, the border is removed
                ' from the histogram and the calculation runs again. For example, 900 border
                ' pixels out of 1000 white ones leaves 100 in the bin. On the repeat run the ratio
                ' is 900/100 = 9, so the recursion happens at most once.
                If ratio >= 0.8F And ratio < 1 Then
                    histo(255) -= whitePixelCount
                    OptimalThresholdInternal(swData, histo, optimalVal, contrastVal)
                    Return
                End If
            End If


            ' Two clear peaks: the threshold is placed in the valley between them.
            If moreThan5PercentFoundForSecVal Then
                Dim edgeList As New List(Of Int32)
                For i = minVal + 1 To maxVal - 1
                    edgeList.Add(histo(i))
                Next
                edgeList.Sort()

                ' Takes the 30th-percentile count of the bins strictly between the peaks.
                ' Double-to-Integer conversion rounds, so with peaks at 40 and 200 there are 159
                ' bins, and index 47.7 becomes 48.
                Dim edgeTop30PercentMinVal As Int32 = edgeList(edgeList.Count * 0.3)
                Dim tmpEdgeMinVal As Int32 = -1, tmpEdgeMaxVal As Int32 = 0
                ' Finds the first and last bins in the peak range whose count is at or below that
                ' percentile value. The percentile bin itself qualifies, so at least one bin is
                ' always found.
                For i As Int32 = minVal To maxVal
                    If histo(i) > edgeTop30PercentMinVal Then Continue For
                    If tmpEdgeMinVal = -1 Then tmpEdgeMinVal = i
                    tmpEdgeMaxVal = i
                Next

                ' Because the last match is never left of the first, this takes the highest
                ' low-count bin between the peaks.
                optimalVal = Math.Max(tmpEdgeMinVal, tmpEdgeMaxVal)


            Else

                ' Single peak: the search moves away from the peak toward the other end of the
                ' gray range. It goes up to 254 for peaks below 200, otherwise down to 1. This
                ' keeps i - 1 and i + 1 inside 0 to 255.
                Dim startSearchIndexForMinVal As Int32, startSearchIndexForMaxVal As Int32
                If mostFoundGrayVal < 200 Then
                    startSearchIndexForMinVal = mostFoundGrayVal + 1
                    startSearchIndexForMaxVal = 254
                Else
                    startSearchIndexForMinVal = mostFoundGrayVal - 1
                    startSearchIndexForMaxVal = 1
                End If
                Dim bestOtherMinVal = -1
                Dim searchDir = If(startSearchIndexForMinVal < startSearchIndexForMaxVal, 1, -1)
                Dim probabilityEdgeFoundCount = -1
                ' The first comparison uses the peak's raw count. Later steps use the three-bin
                ' average of the previous bin.
                Dim prevVal As Single = mostFoundGrayValCount
                For i = startSearchIndexForMinVal To startSearchIndexForMaxVal Step searchDir
                    Dim curVal = CSng((histo(i - 1) + histo(i) + histo(i + 1)) / 3)
                    ' Going up, the ratio is previous over current. Going down, it is current over
                    ' previous. A ratio from 0.9 to 1.3 counts as a flat step. For example, 130
                    ' then 100 gives 1.3.
                    Dim quotient As Single = If(searchDir = -1, curVal, prevVal) / If(searchDir = -1, prevVal, curVal)
                    If quotient >= 0.9F AndAlso quotient <= 1.3 Then
                        ' The first flat step records its bin. Four further flat steps in a row
                        ' end the search with that bin. Any steep step resets the count, so the
                        ' next flat step becomes the new candidate.
                        If probabilityEdgeFoundCount = -1 Then
                            bestOtherMinVal = i
                            probabilityEdgeFoundCount = 4
                        Else
                            probabilityEdgeFoundCount -= 1
                            If probabilityEdgeFoundCount = 0 Then Exit For
                        End If
                    Else
                        probabilityEdgeFoundCount = -1
                    End If
                    prevVal = curVal
                Next
                If bestOtherMinVal > -1 Then
                    optimalVal = CByte(bestOtherMinVal)
                Else
                    ' 230 is the threshold used when no flat stretch was found.
                    optimalVal = 230
                End If
            End If

            ' Computes the mean gray value with 64-bit sums, so large images do not overflow.
            Dim pixelCount As Int64 = 0, grayValSum As Int64 = 0
            For i = 0 To 255
                pixelCount += histo(i)
                grayValSum += Convert.ToInt64(histo(i)) * i
            Next
            Dim gravityVal As Int32 = grayValSum / pixelCount
            ' A mean below the threshold pulls the threshold halfway toward it. For example, a
            ' threshold of 200 and a mean of 150 give 175.
            If gravityVal < optimalVal Then optimalVal = CByte((optimalVal + gravityVal) / 2)
            ' contrastVal lies halfway between the threshold and the brighter of the two peaks.
            ' For example, 175 and 235 give 205. If that peak is below the threshold, contrastVal
            ' equals the threshold.
            contrastVal = CByte(optimalVal + If(maxVal < optimalVal, 0, (maxVal - optimalVal) * 0.5))
        End Sub

        ''' <summary>
        ''' Counts the pixels in the outer frame that is pure white (255). It measures how many full
        ''' columns are white from the left and right, and how many full rows are white from the top
        ''' and bottom.
        ''' </summary>
        Private Shared Function GetWhiteBoarderPixelCount(swData As Byte(,)) As Int64

            Dim w = swData.GetLength(1), h = swData.GetLength(0)

            Dim whiteBorderPixelCount As Padding

            ' Each of the four scans stops at the first column or row that contains a non-white
            ' pixel.
            For x = 0 To w - 1
                Dim found = True
                For y = 0 To h - 1
                    If swData(y, x) <> 255 Then found = False
                Next
                If found Then
                    whiteBorderPixelCount.Left += 1
                Else
                    Exit For
                End If
            Next

            For y = 0 To h - 1
                Dim found = True
                For x = 0 To w - 1
                    If swData(y, x) <> 255 Then found = False
                Next
                If found Then
                    whiteBorderPixelCount.Top += 1
                Else
                    Exit For
                End If
            Next

            For x = w - 1 To 0 Step -1
                Dim found = True
                For y = 0 To h - 1
                    If swData(y, x) <> 255 Then found = False
                Next
                If found Then
                    whiteBorderPixelCount.Right += 1
                Else
                    Exit For
                End If
            Next

            For y = h - 1 To 0 Step -1
                Dim found = True
                For x = 0 To w - 1
                    If swData(y, x) <> 255 Then found = False
                Next
                If found Then
                    whiteBorderPixelCount.Bottom += 1
                Else
                    Exit For
                End If
            Next

            ' The result is the total minus the inner rectangle, so corner pixels are counted
            ' once. For example, 100 x 50 with left 2, right 3, top 1 and bottom 4 gives 5000 - 95
            ' * 45 = 725.
            Return w * h - (w - whiteBorderPixelCount.Horizontal) * (h - whiteBorderPixelCount.Vertical)
        End Function


        ''' <summary>
        ''' Returns 256 counts, one per gray value.
        ''' </summary>
        Private Shared Function Histogramm(swData As Byte(,)) As Int32()
            Dim histo = New Int32(255) {}
            Dim w = swData.GetLength(1), h = swData.GetLength(0)

            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    histo(swData(y, x)) += 1
                Next
            Next
            Return histo
        End Function


        ''' <summary>
        ''' Returns the mean gray value of the grid. The division gives a Double, which is rounded
        ''' on return.
        ''' </summary>
        Private Shared Function GravityThreshold(swData As Byte(,)) As Int32
            Dim histo = Histogramm(swData)

            'Ermittlung des Schwerpunktes der Verteilung
            Dim pixelCount = 0, grayValSum = 0
            For i = 0 To 255
                pixelCount += histo(i)
                grayValSum += histo(i) * i
            Next
            Return grayValSum / pixelCount
        End Function

        ''' <summary>
        ''' Binarizes like Binarization, but first darkens narrow dark spots. If the pixel three
        ''' columns to the left and the pixel two columns to the right are both at least
        ''' minDeltaForAddiionalScore brighter, the pixel is lowered by
        ''' additionalScoreForContrastPixel.
        ''' </summary>
        Public Shared Function ContrastBinarization(swData As Byte(,), threshold As Byte,
            minDeltaForAddiionalScore As Int16, additionalScoreForContrastPixel As Int16) As Boolean(,)
            Dim w = swData.GetLength(1), h = swData.GetLength(0)
            Dim binData = New Boolean(h - 1, w - 1) {}
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    Dim val = swData(y, x)
                    ' Only columns 3 to w - 4 have both comparison neighbours. Pixels outside that
                    ' range are thresholded unchanged.
                    If x > 2 And x < w - 3 Then
                        Dim valL3 = swData(y, x - 3)
                        Dim valR2 = swData(y, x + 2)
                        ' Example: a pixel of 120 with neighbours 180 and 175, a delta of 40 and a
                        ' score of 50 becomes 70. With a threshold of 100 it turns False instead
                        ' of True. Byte plus Int16 is computed as Int16, so no overflow occurs.
                        If valL3 >= val + minDeltaForAddiionalScore And valR2 >= val + minDeltaForAddiionalScore Then
                            Dim contrastVal As Int16 = val - additionalScoreForContrastPixel
                            ' The adjusted value is clamped to 0 to 255 before it is compared with
                            ' the threshold.
                            If contrastVal <= 255 Then
                                If contrastVal >= 0 Then
                                    val = CByte(contrastVal)
                                Else
                                    val = 0
                                End If
                            Else
                                val = 255
                            End If
                        End If
                    End If
                    binData(y, x) = val >= threshold
                Next
            Next
            Return binData
        End Function

        ''' <summary>
        ''' True where the gray value is at or above the threshold, i.e. the light pixels.
        ''' </summary>
        Public Shared Function Binarization(swData As Byte(,), threshold As Byte) As Boolean(,)
            Dim w = swData.GetLength(1), h = swData.GetLength(0)
            Dim binData = New Boolean(h - 1, w - 1) {}
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    binData(y, x) = swData(y, x) >= threshold
                Next
            Next
            Return binData
        End Function

        ''' <summary>
        ''' The inverse test: True where the pixel is darker than the threshold.
        ''' </summary>
        Public Shared Function NegBinarization(swData As Byte(,), threshold As Byte) As Boolean(,)
            Dim w = swData.GetLength(1), h = swData.GetLength(0)
            Dim binData = New Boolean(h - 1, w - 1) {}
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    binData(y, x) = swData(y, x) < threshold
                Next
            Next
            Return binData
        End Function

        ''' <summary>
        ''' Returns a new grid with every value inverted. The input is not changed.
        ''' </summary>
        Public Shared Function NegateBinData(binData As Boolean(,)) As Boolean(,)
            Dim w = binData.GetLength(1), h = binData.GetLength(0)
            Dim negData = New Boolean(h - 1, w - 1) {}
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    negData(y, x) = Not binData(y, x)
                Next
            Next
            Return negData
        End Function


        ''' <summary>
        ''' Horizontal erosion of True pixels. An output pixel is True only when all five pixels
        ''' from x - 2 to x + 2 are True. Columns 0, 1, w - 2 and w - 1 stay False, and the width
        ''' must be at least 5.
        ''' </summary>
        Public Shared Function HorizontalMinimum(binData As Boolean(,)) As Boolean(,)
            Dim w = binData.GetLength(1), h = binData.GetLength(0)
            Dim dimData = New Boolean(h - 1, w - 1) {}
            For y = 0 To h - 1
                Dim blackBlocks = 0
                ' blackBlocks counts the False pixels in the current five-pixel window, starting
                ' with columns 0 to 4.
                If Not binData(y, 0) Then blackBlocks = 1
                If Not binData(y, 1) Then blackBlocks += 1
                If Not binData(y, 2) Then blackBlocks += 1
                If Not binData(y, 3) Then blackBlocks += 1
                If Not binData(y, 4) Then blackBlocks += 1
                dimData(y, 2) = blackBlocks = 0
                ' Sliding the window removes column x - 3 and adds column x + 2, so each step
                ' costs two reads.
                For x As Integer = 3 To w - 3
                    If Not binData(y, x - 3) Then blackBlocks -= 1
                    If Not binData(y, x + 2) Then blackBlocks += 1
                    dimData(y, x) = blackBlocks = 0
                Next
            Next
            Return dimData
        End Function

        ''' <summary>
        ''' Fills single False pixels that have True on their left and right, True above, and True
        ''' one or two rows below. The rules read the input grid and write a copy, so a filled pixel
        ''' never enables another fill.
        ''' </summary>
        Public Shared Function RemoveVerticalBadBixel(binData As Boolean(,)) As Boolean(,)
            Dim w = binData.GetLength(1), h = binData.GetLength(0)
            Dim swData = New Boolean(h - 1, w - 1) {}
            ' Array.Copy treats a two-dimensional array as one flat row-major block, so w * h
            ' elements copy the whole grid.
            Array.Copy(binData, swData, w * h)

            ' Rows stop at h - 3 because the rule reads up to two rows below.
            For y = 1 To h - 3
                For x = 1 To w - 2
                    If binData(y, x - 1) AndAlso binData(y, x + 1) Then
                        If Not binData(y, x) Then
                            If binData(y - 1, x) And (binData(y + 1, x) Or binData(y + 2, x)) Then
                                swData(y, x) = True
                                ' After a fill, or at a True centre, the loop variable skips the
                                ' next column, whose left neighbour was just examined.
                                x += 1
                            End If
                        Else
                            x += 1
                        End If
                    End If
                Next
            Next

            Return swData
        End Function

        ''' <summary>
        ''' Segments the entire grid except the first two and the last column.
        ''' </summary>
        Private Shared Function Segment(binData As Boolean(,), segmentVal As Boolean, cancellationToken As CancellationToken, Optional maxSegmentHeight As Int32 = -1) As List(Of Area)
            Return Segement(binData, Rectangle.FromLTRB(2, 0, binData.GetLength(1) - 1, binData.GetLength(0)), segmentVal, cancellationToken, maxSegmentHeight)
        End Function

        ''' <summary>
        ''' Groups pixels equal to segmentVal inside rect into connected areas. Runs in neighbouring
        ''' columns connect only when they share at least one row. The list of areas created from
        ''' runs of the previous column is merged with the runs of the current column in one sweep,
        ''' and areas absorbed into others are marked invalid. Returns valid areas no taller than
        ''' maxSegmentHeight, with their runs sorted.
        ''' </summary>
        Private Shared Function Segement(binData As Boolean(,), rect As Rectangle, segmentVal As Boolean, cancellationToken As CancellationToken, Optional maxSegmentHeight As Int32 = -1) As List(Of Area)
            Dim prevStripes = New List(Of VChain)
            Dim curStripes = New List(Of VChain)
            Dim prevAreas = New Area(0) {}
            Dim curAreas = New Area(0) {}
            Dim result As New List(Of Area)

            ' With the default of -1 the height limit is the full rectangle, so every valid area
            ' is kept.
            If maxSegmentHeight = -1 Then maxSegmentHeight = rect.Height

            For x As Int32 = rect.Left To rect.Right - 1
                cancellationToken.ThrowIfCancellationRequested()
                Dim y = rect.Top, y1 As Int32 = -1
                ' Splits column x into maximal runs of segmentVal, top to bottom. Each run records
                ' its inclusive first and last row.
                While y < rect.Bottom
                    'Erste Stelle mit gegebenem Wert ermitteln
                    For y = y To rect.Bottom - 1
                        If binData(y, x) = segmentVal Then
                            Exit For
                        End If
                    Next
                    y1 = y
                    If y1 = rect.Bottom Then Exit While
                    'Nächste Stelle, an der sich der Wert ändert, ermitteln
                    For y = y To rect.Bottom - 1
                        If binData(y, x) <> segmentVal Then
                            Exit For
                        End If
                    Next
                    Dim y2 = If(y >= rect.Bottom, rect.Bottom - 1, y - 1)
                    curStripes.Add(New VChain(y1, y2, x))
                End While

                ' Two-pointer sweep. Both run lists are sorted by row, so each current run is
                ' compared only with previous runs that could still overlap it.
                Dim iPrev = 0, iCur = 0
                curAreas = New Area(curStripes.Count - 1) {}

                While iPrev < prevStripes.Count And iCur < curStripes.Count
                    cancellationToken.ThrowIfCancellationRequested()
                    Dim prev = prevStripes(iPrev), cur = curStripes(iCur)
                    ' The current run lies entirely below this previous run, so later current runs
                    ' cannot touch it either.
                    If cur._y1 > prev._y2 Then
                        iPrev += 1
                    ElseIf cur._y2 < prev._y1 Then
                        'neues Objekt
                        Dim n = New Area(cur)
                        result.Add(n)
                        curAreas(iCur) = n
                        iCur += 1
                    Else
                        'bestehendes Objekt vergrößern
                        If prevAreas(iPrev) Is Nothing Then Debugger.Break()
                        prevAreas(iPrev).Merge(cur)
                        curAreas(iCur) = prevAreas(iPrev)
                        ' Further previous runs that also overlap this current run belong to the
                        ' same object now, so their areas are united.
                        While (iPrev + 1) < prevStripes.Count
                            If prevStripes(iPrev + 1)._y1 > cur._y2 Then Exit While
                            iPrev += 1
                            prev = prevStripes(iPrev)
                            If curAreas(iCur) Is prevAreas(iPrev) Then Continue While
                            Dim toRemove = prevAreas(iPrev), toMerge = curAreas(iCur)
                            toRemove._valid = False
                            ' If the growing area is already taller than the limit, the absorbed
                            ' area's runs are not added, but the absorbed area is still marked
                            ' invalid and redirected.
                            If toMerge.Height <= maxSegmentHeight Then
                                ' Large areas switch to appending runs instead of merge-sorting
                                ' them. They are sorted once in the final pass.
                                toMerge._vStripsAreSorted = toMerge._vStrips.Count < 100 And toRemove._vStripsAreSorted
                                toMerge.Merge(toRemove)
                            End If

                            ' Every slot, already filled or still pending, that points at the
                            ' absorbed area is redirected, so later merges reach the surviving
                            ' object.
                            For i = 0 To iCur - 1
                                If curAreas(i) Is toRemove Then
                                    curAreas(i) = toMerge
                                End If
                            Next
                            For i = iPrev To prevStripes.Count - 1
                                If prevAreas(i) Is toRemove Then
                                    prevAreas(i) = toMerge
                                End If
                            Next
                        End While
                        iCur += 1
                    End If
                End While
                ' Current runs left over after the previous list is exhausted start new areas.
                For index = iCur To curStripes.Count - 1
                    Dim n = New Area(curStripes(index))
                    result.Add(n)
                    curAreas(index) = n
                Next

                ' The current column becomes the previous column for the next step.
                prevStripes = curStripes
                curStripes = New List(Of VChain)
                prevAreas = curAreas
            Next

            'Segment-Info-Liste erstellen
            Dim allResult = New List(Of Area)
            ' Absorbed areas are dropped. Areas with unsorted runs are sorted here, so callers get
            ' runs ordered by column and then top.
            For Each seg In result
                cancellationToken.ThrowIfCancellationRequested()
                If seg._valid Then
                    If Not seg._vStripsAreSorted Then
                        seg._vStrips.Sort()
                        seg._vStripsAreSorted = True
                    End If
                    If seg.Height <= maxSegmentHeight Then allResult.Add(seg)
                End If
            Next

            Return allResult
        End Function

        ''' <summary>
        ''' Finds horizontal lines in dark (False) components. In each component it follows a thin
        ''' band whose top row stays within one pixel. It then checks the strip of lineHeight rows
        ''' above each line and cuts out the parts blocked by larger dark shapes. Returns the pieces
        ''' that still reach the line's ends.
        ''' </summary>
        Public Shared Function DetectLines(binData As Boolean(,), lineHeight As Int32, cancellationToken As CancellationToken) As List(Of Line)
            Dim segments = Segment(binData, False, cancellationToken)
            Dim lines As New List(Of Line)
            Dim formSize = New Size(binData.GetLength(1), binData.GetLength(0))
            Dim contentRect As New Rectangle(ContentRectMargin.Left, ContentRectMargin.Top,
                formSize.Width - ContentRectMargin.Horizontal, formSize.Height - ContentRectMargin.Vertical)

            For Each seg In segments
                cancellationToken.ThrowIfCancellationRequested()
                ' Components narrower than 17 columns cannot hold a line of the minimum length.
                If seg.Width < 17 Then Continue For
                Dim startX = seg._left, x = startX
                Dim searchForVertOffset = True
                Dim minVertLineOffset, maxVertLineOffset As Int32
                Dim vertLineWithoutBordersCount As Int32 = 0
                Dim vertLineOffsetSum As Int32 = 0
                ' Only the first run of each column is examined. x advances one column per run
                ' used, and runs lower in the same column are skipped.
                For y = 0 To seg._vStrips.Count - 1
                    Dim vertStripe = seg._vStrips(y)
                    If vertStripe._x <> x Then Continue For

                    ' A new candidate takes the top of its first run and allows a tolerance of one
                    ' row above and below.
                    If searchForVertOffset Then
                        minVertLineOffset = vertStripe._y1 - 1
                        maxVertLineOffset = vertStripe._y1 + 1
                        searchForVertOffset = False
                    End If
                    Dim isVertLine = vertStripe._y1 >= minVertLineOffset And vertStripe._y1 <= maxVertLineOffset

                    If isVertLine Then
                        vertLineOffsetSum += vertStripe._y1
                        ' A column counts as border-free when its run is at most 4 rows tall and
                        ' it is the column's only run.
                        If vertStripe.Height <= 4 And (y = seg._vStrips.Count - 1 OrElse seg._vStrips(y + 1)._x > x) Then
                            vertLineWithoutBordersCount += 1
                        End If
                    End If


                    ' The candidate ends when a run leaves the band or the component's last column
                    ' is reached.
                    If Not isVertLine Or x = seg._right - 1 Then
                        Dim lineW = x - startX + If(isVertLine, 1, 0)
                        ' The candidate is accepted if it is at least 17 wide and has enough thin
                        ' single-run columns: 35 percent of its width, or 17 columns. For example,
                        ' 15 thin columns in 40 gives 0.375.
                        If lineW >= 17 And (vertLineWithoutBordersCount / lineW >= 0.35F Or vertLineWithoutBordersCount >= 17) Then
                            ' Two columns are trimmed at each end. The row is the rounded mean of
                            ' the run tops. For example, a candidate from column 100 that breaks
                            ' at 150 becomes a line from 102 to 147.
                            Dim l As New Line(startX + 2, x + If(isVertLine, 0, -1) - 2,
                                CInt(vertLineOffsetSum / lineW))

                            ' The line must lie in the content rectangle with lineHeight rows of
                            ' room above it.
                            If l._x1 >= contentRect.Left And l._y - lineHeight >= contentRect.Top And
                                l._x2 <= contentRect.Right And l._y <= contentRect.Bottom Then
                                lines.Add(l)
                            End If
                        End If

                        ' The run that broke the band is processed again as the start of a new
                        ' candidate. The loop's increments cancel the two decrements.
                        If x < seg._right - 1 Then
                            startX = x
                            x -= 1
                            y -= 1
                            vertLineWithoutBordersCount = 0
                            vertLineOffsetSum = 0
                            searchForVertOffset = True
                        End If
                    End If
                    x += 1
                Next
            Next

            Dim fullLines As New List(Of Line)
            For Each curLine In lines
                cancellationToken.ThrowIfCancellationRequested()
                ' The search area covers the line's columns and the lineHeight rows directly above
                ' it, ending one row above the line.
                Dim searchArea = Rectangle.FromLTRB(curLine._x1, curLine._y - lineHeight, curLine._x2 + 1, curLine._y - 1)
                Dim withoutVertLines As New List(Of Line)
                Dim horzSegComp = Segement(binData, searchArea, False, cancellationToken)
                If horzSegComp.Count > 0 Then
                    Dim filled(curLine._x2 - curLine._x1) As Boolean
                    For Each seg In horzSegComp
                        ' Small marks (at most 3 rows tall and 10 wide) do not block the line.
                        ' Every other component marks its columns as filled.
                        If seg.Height <= 3 AndAlso seg.Width <= 10 Then Continue For
                        For fillX = seg._left - curLine._x1 To seg._right - curLine._x1 - 1
                            filled(fillX) = True
                        Next
                    Next

                    ' Walks alternating unfilled and filled stretches along the line. Unfilled
                    ' stretches of 17 or more columns become line pieces.
                    Dim currentSearchStart = 0, x = 0, isFilled = False
                    While x < filled.Length
                        While x < filled.Length AndAlso filled(x) = isFilled
                            x += 1
                        End While
                        ' Steps back so x is the last index of the stretch. When the stretch
                        ' reaches the end of the array, x stays one past it.
                        If x < filled.Length Then x -= 1
                        If Not isFilled Then
                            If x - currentSearchStart + 1 >= 17 Then
                                ' The Math.Min keeps the right end inside the original line when
                                ' the last stretch reaches the end.
                                Dim newXRight = Math.Min(curLine._x2, curLine._x1 + x)
                                withoutVertLines.Add(New Line(curLine._x1 + currentSearchStart, newXRight, curLine._y))
                            End If
                        End If

                        currentSearchStart = x + 1
                        isFilled = Not isFilled
                        x += 1
                    End While
                Else
                    withoutVertLines.Add(curLine)
                End If

                Dim addLines As Boolean = False
                ' Keeps one piece that reaches the right end and either starts at the left end or
                ' is at least 34 wide. Also keeps two pieces that reach both ends and are each at
                ' least 34 wide. No pieces, or three or more, drop the line.
                Select Case withoutVertLines.Count
                    Case 1
                        If withoutVertLines(0)._x2 = curLine._x2 AndAlso
                            (withoutVertLines(0)._x1 = curLine._x1 OrElse withoutVertLines(0).Width >= 34) Then
                            addLines = True
                        End If
                    Case 2
                        If withoutVertLines(0)._x1 = curLine._x1 AndAlso withoutVertLines(1)._x2 = curLine._x2 AndAlso
                            withoutVertLines(0).Width >= 34 AndAlso withoutVertLines(1).Width >= 34 Then
                            addLines = True
                        End If
                End Select

                If addLines Then
                    For Each x In withoutVertLines
                        ' Each kept piece is widened by two pixels on each side, without going
                        ' past the original line. Example: a 200-wide line at x 100 blocked above
                        ' columns 150 to 169 gives 100 to 151 and 168 to 299.
                        Dim newX As Line = New Line(Math.Max(curLine._x1, x._x1 - 2), Math.Min(curLine._x2, x._x2 + 2), curLine._y)
                        If newX.Width >= 17 Then fullLines.Add(newX)
                    Next
                End If
            Next
            Return fullLines
        End Function


        ''' <summary>
        ''' Finds framed rectangles, working on light (True) areas. It splits areas at nearly dark
        ''' columns and keeps those inside the content rectangle. It tightens top and bottom from
        ''' histograms of run ends, requires an empty interior and dark borders on both sides,
        ''' splits rows of small boxes, and widens the sides. Finally it adjusts small results and
        ''' drops rectangles much lower than the typical height.
        ''' </summary>
        Public Shared Function DetectRectangles(originalBinData As Boolean(,), binData As Boolean(,),
            contrastBinData As Boolean(,), segmentVal As Boolean, cancellationToken As CancellationToken) As List(Of Rectangle)
            ' Light components are first re-segmented by PrepareDetectRectangle. That keeps only
            ' runs up to RectMaxheight tall and joins pieces across narrow gaps.
            Dim segments = Segment(binData, True, cancellationToken)
            segments = PrepareDetectRectangle(binData, segments, segmentVal, cancellationToken)

            Dim formSize = New Size(binData.GetLength(1), binData.GetLength(0))

            Dim result As New List(Of Rectangle)
            Dim listResult As New List(Of Area)

            Dim contentRect As New Rectangle(ContentRectMargin.Left, ContentRectMargin.Top,
                formSize.Width - ContentRectMargin.Horizontal, formSize.Height - ContentRectMargin.Vertical)

            For Each seg In segments
                cancellationToken.ThrowIfCancellationRequested()
                Dim vChains = seg._vStrips

                If seg.Width >= 6 And seg.Height >= RectMinheight Then
                    'Segmente nach horizontaler Verteilung aufsplitten
                    Dim vertRectLineX As New List(Of Int32)
                    Dim iVertStripStart As Int32 = 0
                    ' For each column, adds up the light pixels of its runs. iVertStripStart moves
                    ' forward through the sorted runs, so it ends at the first run of the next
                    ' column.
                    For x = seg._left To seg._right - 1
                        Dim filledCount As Int32 = 0
                        For iVertStripStart = iVertStripStart To vChains.Count - 1
                            If vChains(iVertStripStart)._x > x Then
                                Exit For
                            Else
                                filledCount += vChains(iVertStripStart).Height
                            End If
                        Next
                        ' A column with fewer than 5 light pixels is treated as a divider. The
                        ' indices of its last run and of the next column's first run become split
                        ' points, so the divider becomes its own slice.
                        If filledCount < 5 Then
                            If vertRectLineX.Count = 0 OrElse vertRectLineX(vertRectLineX.Count - 1) < iVertStripStart - 1 Then
                                vertRectLineX.Add(iVertStripStart - 1)
                            End If
                            If iVertStripStart < vChains.Count Then
                                vertRectLineX.Add(iVertStripStart)
                            End If
                        End If
                    Next

                    ' The split points are turned into slice boundaries starting at run 0 and
                    ' ending at the run count.
                    If vertRectLineX.Count > 0 Then
                        If vertRectLineX(0) <= 0 Then
                            vertRectLineX(0) = 0
                        Else
                            vertRectLineX.Insert(0, 0)
                        End If
                        vertRectLineX.Add(vChains.Count)

                        For i = 0 To vertRectLineX.Count - 2
                            Dim minX As Int32 = vertRectLineX(i), maxX As Int32 = vertRectLineX(i + 1) - 1
                            ' Slices spanning fewer than 6 columns, such as a divider column on
                            ' its own, are skipped.
                            If vChains(maxX)._x - vChains(minX)._x + 1 < 6 Then Continue For

                            Dim rectStripes As New List(Of VChain)(maxX - minX + 1)
                            For x = minX To maxX
                                rectStripes.Add(vChains(x))
                            Next
                            Dim newRect As New Area(rectStripes)
                            If newRect.Height >= RectMinheight Then listResult.Add(newRect)
                        Next
                    Else
                        'Segment hat die Breite eines Rechtecks und kann direkt hinzugefügt werden
                        listResult.Add(seg)
                    End If
                End If
            Next

            ' Rectangles that do not lie fully inside the content rectangle are removed.
            Dim index = 0
            While index < listResult.Count
                Dim rect = listResult(index)
                If rect._left >= contentRect.Left And rect._top >= contentRect.Top AndAlso rect._right <= contentRect.Right AndAlso rect._bottom <= contentRect.Bottom Then
                    index += 1
                Else
                    listResult.RemoveAt(index)
                End If
            End While

            For Each rect In listResult
                cancellationToken.ThrowIfCancellationRequested()
                ' Runs in the same column that are separated by at most one row are joined, so a
                ' one-pixel gap does not produce a false top or bottom.
                Dim stack As New Stack(Of VChain)
                For Each v In rect._vStrips
                    If stack.Count = 0 OrElse (v._x > stack.Peek()._x Or v._y1 - stack.Peek()._y2 - 1 > 1) Then
                        stack.Push(v)
                    Else
                        stack.Push(New VChain(v) With {._y1 = stack.Pop()._y1})
                    End If
                Next

                ' Scans a top-edge histogram from the bottom up for a three-bin sum above half the
                ' width. A new result is taken only after a jump of more than 5 rows. The result
                ' is the lowest hit of the topmost group, or -1 if there is none.
                Dim findTop As Func(Of Int32(), Int32, Int32) =
                    Function(histo As Int32(), areaWidth As Int32) As Int32
                        Dim minSum As Int32 = CInt(areaWidth * 0.5F)
                        Dim foundY As Int32 = -1
                        Dim prevY As Int32 = Int32.MaxValue
                        For hi = histo.Length - 2 To 1 Step -1
                            Dim sum = histo(hi + 1) + histo(hi) + histo(hi - 1)
                            If sum > minSum Then
                                ' Histogram index hi corresponds to row rect._top + hi - 1. The
                                ' heavier of the two lower bins decides the exact row.
                                Dim curY = rect._top + If(histo(hi - 1) >= sum \ 2, hi - 1, hi) - 1
                                If prevY - curY > 5 Then foundY = curY
                                prevY = curY
                            End If
                        Next
                        Return foundY
                    End Function

                ' The histogram has two extra bins so every row can use a neighbour on each side.
                ' Run tops are stored at offset +1.
                Dim topHisto(rect.Height + 1) As Int32
                For Each v In stack
                    topHisto(v._y1 - rect._top + 1) += 1
                Next
                Dim newTop = findTop(topHisto, rect.Width)
                ' Without a clear top edge the top is set to the bottom. The zero height then
                ' fails the later size test.
                If newTop = -1 Then newTop = rect._bottom

                ' For rectangles at least 16.5 rows tall, a second top edge in the left 25
                ' columns, more than 5 rows lower, replaces the first one if it lies within 30
                ' percent of the height.
                If rect.Height >= RectMinheight * 1.5 Then
                    Dim leftTopHisto(rect.Height + 1) As Int32
                    Dim minTextTop = newTop + 5
                    For Each v In stack
                        If v._x <= rect._left + 25 And v._y1 > minTextTop Then
                            leftTopHisto(v._y1 - rect._top + 1) += 1
                        End If
                    Next
                    Dim leftTop = findTop(leftTopHisto, Math.Min(rect.Width, 25))
                    If leftTop > newTop AndAlso leftTop - newTop <= rect.Height * 0.3 Then newTop = leftTop
                End If

                Dim bottomHisto(rect.Height + 1) As Int32
                For Each v In stack
                    bottomHisto(v._y2 - rect._top + 1) += 1
                Next
                Dim minBottomSum As Int32 = CInt(rect.Width * 0.5F)
                Dim newBottom = -1
                Dim lastBottom = -10
                ' Scans bottom edges downward from the new top. A new value is taken only after a
                ' jump of more than 5 rows, so the result is the first hit of the lowest group.
                For bi = newTop - rect._top + 1 To bottomHisto.Length - 2
                    Dim bottomSum = bottomHisto(bi + 1) + bottomHisto(bi) + bottomHisto(bi - 1)
                    If bottomSum > minBottomSum Then
                        Dim bottomY = rect._top + If(bottomHisto(bi + 1) >= bottomSum \ 2, bi + 1, bi) - 1
                        If bottomY - lastBottom > 5 Then newBottom = bottomY
                        lastBottom = bottomY
                    End If
                Next
                rect._top = newTop
                ' Only the bounds change. The runs are kept, and the stored bottom is exclusive.
                If newBottom <> -1 Then rect._bottom = newBottom + 1
            Next

            index = 0
            While index < listResult.Count
                Dim rect = listResult(index)
                ' Keeps rectangles whose interior, leaving out the last two rows, passes
                ' RectangleIsEmtpy.
                If RectangleIsEmtpy(binData, Rectangle.FromLTRB(rect._left, rect._top, rect._right, rect._bottom - 2)) Then
                    index += 1
                Else
                    listResult.RemoveAt(index)
                End If
            End While

            index = 0
            While index < listResult.Count
                cancellationToken.ThrowIfCancellationRequested()
                Dim rect = listResult(index)

                Dim removeRect As Boolean = False
                ' A side counts as bordered when at least 85 percent of the column just outside it
                ' is dark. GetFilledPixel with True counts False pixels.
                Dim completeShadowL As Boolean = GetFilledPixel(binData, New Rectangle(rect._left - 1, rect._top, 1, rect.Height), True) / rect.Height >= 0.85F

                Dim completeShadowR As Boolean = GetFilledPixel(binData, New Rectangle(rect._right, rect._top, 1, rect.Height), True) / rect.Height >= 0.85F
                If Not completeShadowL Then
                    ' If the side is not bordered, the code looks for a dark column in the
                    ' contrast grid from one column outside to six inside. If one is found, the
                    ' edge moves two columns inside it. Otherwise a 60 percent dark outer column
                    ' in the normal grid is enough.
                    For x = rect._left - 1 To rect._left + 8 - 1
                        If GetFilledPixel(contrastBinData, New Rectangle(x, rect._top, 1, rect.Height), True) / rect.Height >= 0.85F Then
                            rect.SetLeft(x + 2)
                            completeShadowL = True
                            Exit For
                        End If
                    Next
                    If Not completeShadowL Then completeShadowL = GetFilledPixel(binData, New Rectangle(rect._left - 1, rect._top, 1, rect.Height), True) / rect.Height >= 0.6
                End If

                If Not completeShadowR Then
                    For x = rect._right To rect._right - 8 Step -1
                        If GetFilledPixel(contrastBinData, New Rectangle(x, rect._top, 1, rect.Height), True) / rect.Height >= 0.85F Then
                            rect.SetRight(x - 1)
                            completeShadowR = True
                            Exit For
                        End If
                    Next
                    If Not completeShadowR Then completeShadowR = GetFilledPixel(binData, New Rectangle(rect._right, rect._top, 1, rect.Height), True) / rect.Height >= 0.6
                End If

                ' A rectangle without a border on both sides is dropped, and so is one whose edge
                ' moves made it too small.
                removeRect = Not (completeShadowL And completeShadowR)


                If rect.Width < 6 Or rect.Height < RectMinheight Then removeRect = True

                If removeRect Then
                    listResult.RemoveAt(index)
                Else
                    index += 1
                End If
            End While

            'Rechtecke heraus filter die linke oder rechte Seite fehlt
            Dim incompleteRects = New List(Of Area)
            index = 0
            While index < listResult.Count
                cancellationToken.ThrowIfCancellationRequested()

                ' Checks whether the rectangle is a row of small boxes. Columns whose last light
                ' run ends at or above row _bottom - 4 are marked as separators. The rectangle is
                ' split at each change between separator and non-separator columns.
                Dim incompleteRect = listResult(index)

                Dim containsTextline = False

                Dim areaHeight = incompleteRect._bottom - 4
                Dim xList As New List(Of Int32)
                Dim xListTextLine As New List(Of Int32)
                Dim searchX = incompleteRect._left
                Dim xStripes = incompleteRect._vStrips
                Dim lastObjIsTextLine As Boolean = False
                ' For each column only the last run is used. searchX follows the columns, one per
                ' run processed.
                For i = 0 To xStripes.Count - 2
                    If xStripes(i + 1)._x <= searchX Then Continue For
                    Dim curObjIsTextLine = xStripes(i)._y2 <= areaHeight
                    ' Each change of state records a split column. xListTextLine stores the index
                    ' of the slice that begins a separator stretch.
                    If lastObjIsTextLine Xor curObjIsTextLine Then
                        xList.Add(searchX)
                        If curObjIsTextLine Then
                            xListTextLine.Add(xList.Count)
                        End If
                        lastObjIsTextLine = curObjIsTextLine
                    End If
                    searchX += 1
                Next

                If xList.Count > 0 Then
                    Dim splitted = incompleteRect.Split(xList)
                    Dim newIncompleteRects As New List(Of Area)
                    Dim i = 0
                    ' The piece count is appended as a sentinel, so breakOff always has a next
                    ' value.
                    xListTextLine.Add(splitted.Count)
                    Dim breakOff As Int32 = xListTextLine(0)
                    For x = 0 To splitted.Count - 1
                        ' Separator slices are skipped. The other slices are at least 6 wide, are
                        ' clamped to the parent's rows, and are flagged as split.
                        If x = breakOff Then
                            i += 1
                            breakOff = xListTextLine(i)
                            Continue For
                        End If
                        Dim newR As Area = splitted(x)
                        If Not newR Is Nothing AndAlso newR.Width >= 6 Then
                            If newR._top < incompleteRect._top Then newR._top = incompleteRect._top
                            If newR._bottom > incompleteRect._bottom Then newR._bottom = incompleteRect._bottom
                            newR._isSplittedForTextPos = True
                            newIncompleteRects.Add(newR)
                        End If
                    Next

                    ' Tallies piece widths from 0 to 23. A wider piece rejects the split, and gaps
                    ' over 10 pixels are counted.
                    Dim widthSummary(23) As Int32
                    Dim gt10pxDistanceCount As Int32 = 0
                    Dim isNewIncompleteRects = True
                    For x = 0 To newIncompleteRects.Count - 1
                        Dim r = newIncompleteRects(x)
                        Dim w = r.Width
                        If w <= 23 Then
                            widthSummary(w) += 1
                        Else
                            isNewIncompleteRects = False
                            Exit For
                        End If
                        If x > 0 Then
                            Dim dist = r._left - newIncompleteRects(x - 1)._right
                            If dist > 10 Then gt10pxDistanceCount += 1
                        End If
                    Next

                    If newIncompleteRects.Count = 0 Then isNewIncompleteRects = False
                    ' With a single piece this is 0 divided by 0, a NaN that fails the test, so it
                    ' does not reject.
                    If gt10pxDistanceCount / (newIncompleteRects.Count - 1) >= 0.4F Then isNewIncompleteRects = False

                    If isNewIncompleteRects Then
                        Dim mostWidthIndex = -1
                        ' The typical width is the width at which the cumulative count first
                        ' reaches half the piece count.
                        Dim mostWidthExpectedBreak = newIncompleteRects.Count \ 2
                        Dim s = 0
                        For i = 0 To widthSummary.Length - 1
                            s += widthSummary(i)
                            If s >= mostWidthExpectedBreak And widthSummary(i) > 0 Then
                                mostWidthIndex = i
                                Exit For
                            End If
                        Next
                        ' Pieces whose width differs from the typical width by more than 2 are
                        ' outliers. For example, widths 12, 12, 13, 12 and 18 give a typical width
                        ' of 12 and one outlier.
                        Dim ungerauteRechtecke = 0
                        For i = 0 To widthSummary.Length - 1
                            If i < mostWidthIndex - 2 OrElse i > mostWidthIndex + 2 Then
                                ungerauteRechtecke += widthSummary(i)
                            End If
                        Next
                        ' Outliers of 15 percent or more reject the split, unless there are at
                        ' least 4 pieces and at most one outlier, as in the example above.
                        If ungerauteRechtecke / newIncompleteRects.Count >= 0.15F Then
                            If Not (newIncompleteRects.Count >= 4 And ungerauteRechtecke <= 1) Then isNewIncompleteRects = False
                        End If

                    End If

                    If isNewIncompleteRects Then
                        incompleteRects.AddRange(newIncompleteRects)
                        containsTextline = True
                    End If
                End If

                If containsTextline Then
                    listResult.RemoveAt(index)
                Else
                    index += 1
                End If
            End While
            ' Split pieces replace their parent at the end of the list.
            listResult.AddRange(incompleteRects)

            Dim maxEnem As Int32 = RectMaxheight
            Dim objForHeightCount(maxEnem) As Int32
            For Each rect In listResult
                cancellationToken.ThrowIfCancellationRequested()
                Dim r As Rectangle = rect
                ' A side with a dark outer column (60 percent), or any side of a split piece,
                ' moves out by 2 pixels. A side without one moves in by 2.
                Dim filledLeft As Boolean = rect._isSplittedForTextPos OrElse GetFilledPixel(binData, New Rectangle(rect._left - 1, rect._top, 1, rect.Height), True) / rect.Height >= 0.6F
                Dim filledRight As Boolean = rect._isSplittedForTextPos OrElse GetFilledPixel(binData, New Rectangle(rect._right, rect._top, 1, rect.Height), True) / rect.Height >= 0.6F
                Dim newLeft = rect._left + If(filledLeft, -2, 2)
                Dim newRight = rect._right + If(filledRight, 2, -2)

                ' The emptiness test uses the area's own bounds. Only the added rectangle uses the
                ' adjusted sides.
                If RectangleIsEmtpy(binData, r) Then
                    result.Add(Rectangle.FromLTRB(newLeft, r.Top, newRight, r.Bottom))
                End If
            Next

            index = 0
            While index < result.Count
                cancellationToken.ThrowIfCancellationRequested()
                Dim rect = result(index)

                ' Rectangles up to 13 wide grow by one pixel on a side when the outer line has
                ' more than one True pixel in the unadjusted grid and the line beyond it has none.
                If rect.Width <= 13 Then
                    If GetFilledPixel(originalBinData, New Rectangle(rect.Left - 1, rect.Top, 1, rect.Height), False) > 1 AndAlso
                        GetFilledPixel(originalBinData, New Rectangle(rect.Left - 2, rect.Top, 1, rect.Height), False) = 0 Then
                        rect.X -= 1
                        rect.Width += 1
                    End If

                    If GetFilledPixel(originalBinData, New Rectangle(rect.Left, rect.Top - 1, rect.Width, 1), False) > 1 AndAlso
                        GetFilledPixel(originalBinData, New Rectangle(rect.Left, rect.Top - 2, rect.Width, 1), False) = 0 Then
                        rect.Y -= 1
                        rect.Height += 1
                    End If

                    If GetFilledPixel(originalBinData, New Rectangle(rect.Right, rect.Top, 1, rect.Height), False) > 1 AndAlso
                        GetFilledPixel(originalBinData, New Rectangle(rect.Right + 1, rect.Top, 1, rect.Height), False) = 0 Then
                        rect.Width += 1
                    End If

                    If GetFilledPixel(originalBinData, New Rectangle(rect.Left, rect.Bottom, rect.Width, 1), False) > 1 AndAlso
                        GetFilledPixel(originalBinData, New Rectangle(rect.Left, rect.Bottom + 1, rect.Width, 1), False) = 0 Then
                        rect.Height += 1
                    End If
                    ' Rectangle is a structure, so the changed copy must be written back into the
                    ' list.
                    result(index) = rect


                    ' Small rectangles with a large rounded corner are removed.
                    If IsRoundedRect(originalBinData, rect, True) Then
                        result.RemoveAt(index)
                    Else
                        index += 1
                    End If
                Else
                    index += 1
                End If
            End While

            For Each resRect In result
                If resRect.Height <= maxEnem Then objForHeightCount(resRect.Height) += 1
            Next

            Dim countSum = 0
            ' The limit is 8 percent of the results plus one, rounded on conversion. With 50
            ' results it is 5.
            Dim maxH As Int32 = result.Count * 0.08 + 1
            Dim peakHeight As Int32 = -1
            ' peakHeight is the lowest height, from RectMinheight up to RectMaxheight, at which
            ' the cumulative count reaches that limit. Heights outside this range are not counted.
            For i = RectMinheight To maxEnem
                countSum += objForHeightCount(i)
                If countSum >= maxH Then
                    peakHeight = i
                    Exit For
                End If
            Next


            If peakHeight > -1 Then
                ' Rectangles lower than three quarters of that height are dropped. For example, a
                ' peak of 20 removes heights below 15.
                Dim minH As Int32 = peakHeight * 0.75
                index = 0
                While index < result.Count
                    Dim r = result(index)
                    If r.Height < minH Then
                        result.RemoveAt(index)
                    Else
                        index += 1
                    End If
                End While
            End If


            Return result
        End Function


        ''' <summary>
        ''' Splits each area into parts built only from runs up to RectMaxheight tall, using the
        ''' same column merge as Segement. Then, in left-to-right order, it joins each part with a
        ''' following part that starts one to three columns past its right edge. The join is made
        ''' only when pixels equal to segmentVal connect the two across the full width of the gap.
        ''' </summary>
        Private Shared Function PrepareDetectRectangle(binData As Boolean(,), areas As List(Of Area), segmentVal As Boolean, cancellationToken As CancellationToken) As List(Of Area)
            Dim result As New List(Of Area)
            For Each seg In areas
                cancellationToken.ThrowIfCancellationRequested()

                Dim vChains = seg._vStrips
                Dim prevStripes = New List(Of VChain)
                Dim curStripes = New List(Of VChain)
                Dim prevAreas = New Area(0) {}
                Dim curAreas = New Area(0) {}

                ' x indexes runs while lastFoundX counts columns. The inner loop collects the runs
                ' of one column, and x is moved to the next column's first run.
                Dim lastFoundX = seg._vStrips(0)._x
                For x = 0 To vChains.Count - 1
                    Dim vIndex = x
                    While vIndex < vChains.Count AndAlso vChains(vIndex)._x = lastFoundX
                        ' Taller runs are left out, so the area falls apart into sections of short
                        ' runs.
                        If vChains(vIndex).Height <= RectMaxheight Then
                            curStripes.Add(vChains(vIndex))
                        End If
                        vIndex += 1
                    End While

                    Dim iPrev = 0, iCur = 0
                    curAreas = New Area(curStripes.Count - 1) {}

                    While iPrev < prevStripes.Count And iCur < curStripes.Count
                        Dim prev = prevStripes(iPrev), cur = curStripes(iCur)
                        If cur._y1 > prev._y2 Then
                            iPrev += 1
                        ElseIf cur._y2 < prev._y1 Then
                            'neues Objekt
                            Dim n = New Area(cur)
                            result.Add(n)
                            curAreas(iCur) = n
                            iCur += 1
                        Else
                            'bestehendes Objekt vergrößern
                            prevAreas(iPrev).Merge(cur)
                            curAreas(iCur) = prevAreas(iPrev)
                            While (iPrev + 1) < prevStripes.Count
                                If prevStripes(iPrev + 1)._y1 > cur._y2 Then Exit While
                                iPrev += 1
                                prev = prevStripes(iPrev)
                                If curAreas(iCur) Is prevAreas(iPrev) Then Continue While
                                Dim toRemove = prevAreas(iPrev), toMerge = curAreas(iCur)
                                ' Unlike Segement, an absorbed area is removed from the result
                                ' immediately instead of being marked invalid.
                                result.Remove(toRemove)
                                toMerge.Merge(toRemove)
                                For j = 0 To iCur - 1
                                    If curAreas(j) Is toRemove Then
                                        curAreas(j) = toMerge
                                    End If
                                Next
                                For j = iPrev To prevStripes.Count - 1
                                    If prevAreas(j) Is toRemove Then
                                        prevAreas(j) = toMerge
                                    End If
                                Next
                            End While
                            iCur += 1
                        End If
                    End While
                    For index = iCur To curStripes.Count - 1
                        Dim n = New Area(curStripes(index))
                        result.Add(n)
                        curAreas(index) = n
                    Next

                    prevStripes = curStripes
                    curStripes = New List(Of VChain)
                    prevAreas = curAreas

                    lastFoundX += 1
                    x = vIndex - 1
                Next
            Next

            ' Sorting by left and then top lets the join scan stop at the first part that starts
            ' too far right.
            result.Sort()

            Dim i = 0
            While i < result.Count
                cancellationToken.ThrowIfCancellationRequested()

                Dim curR = result(i)
                Dim curV As VChain = curR._vStrips(curR._vStrips.Count - 1)
                Dim iNext = i + 1
                ' Candidates must start from one to three columns after the exclusive right edge.
                Dim rightIn = curR._right + 1
                Dim rightOut = curR._right + 3
                While iNext < result.Count AndAlso result(iNext)._left <= rightOut
                    If result(iNext)._left >= rightIn Then
                        Dim nextR = result(iNext)
                        ' The next part's first run must strictly overlap, in rows, the current
                        ' part's last run.
                        If nextR._vStrips(0)._y1 < curV._y2 And nextR._vStrips(0)._y2 > curV._y1 Then
                            'Prüfen ob aneinander gerechte Vertikalstriche einen durchgehenden Rand bilden
                            Dim newBounds = Rectangle.FromLTRB(curR._right, Math.Min(curR._top, nextR._top),
                                nextR._left, Math.Max(curR._bottom, nextR._bottom))
                            Dim seg = Segement(binData, newBounds, segmentVal, cancellationToken)
                            Dim vChains As New List(Of VChain)
                            Dim foundRect = False
                            For Each el In seg
                                ' A component that spans the whole gap links the two parts. Its
                                ' runs lie after the current part's columns, so appending keeps
                                ' the current part's runs in order.
                                If el.Width = newBounds.Width Then
                                    foundRect = True
                                    vChains = Merge(vChains, el._vStrips)

                                End If
                            Next
                            If foundRect Then
                                curR._vStrips.AddRange(vChains)
                                curR.Merge(result(iNext))
                                result.RemoveAt(iNext)
                                iNext -= 1
                                ' The window is recomputed after the current part grows, so a
                                ' chain of close parts can be joined one after another.
                                rightOut = curR._right + 3
                            End If
                        End If
                    End If
                    iNext += 1
                End While

                i += 1
            End While

            Return result
        End Function

        ''' <summary>
        ''' Finds small light regions with a mostly light interior that are not rounded. Edge rows
        ''' or columns that are half dark are trimmed first. Returns their rectangles.
        ''' </summary>
        Public Shared Function DetectCheckBoxes(binData As Boolean(,), cancellationToken As CancellationToken) As List(Of Rectangle)
            ' With the current constants the maximum box size is 14, and maxHw is also 14.
            Dim maxCheckBoxSize = Math.Max(RectMinwidth, RectMinheight) + 4 - 1
            Dim maxHw As Int32 = Math.Max(Math.Max(RectMinwidth, RectMinheight) - 1, maxCheckBoxSize)

            Dim searchArea = New List(Of Area)

            ' Components taller than 28 rows are discarded during segmentation.
            Dim segments = Segment(binData, True, cancellationToken, maxHw * 2)


            Dim result As New List(Of Rectangle)
            For Each seg In segments
                ' Candidates must be 6 to 14 pixels tall and RectMinwidth to 14 pixels wide.
                If seg.Width <= maxHw AndAlso seg.Height <= maxHw AndAlso seg.Height >= 6 AndAlso seg.Width >= RectMinwidth Then
                    searchArea.Add(seg)
                End If
            Next

            For Each rect In searchArea
                cancellationToken.ThrowIfCancellationRequested()

                Dim r = CType(rect, Rectangle)
                If IsRoundedRect(binData, r) Then
                    Continue For
                End If

                Dim rl As New Rectangle(r.Left, r.Top, 1, r.Height)
                Dim rh As New Rectangle(r.Left, r.Top, r.Width, 1)
                Dim rr As New Rectangle(r.Right - 1, r.Top, 1, r.Height)
                Dim rb As New Rectangle(r.Left, r.Bottom - 1, r.Width, 1)
                ' An edge row or column that is at least half dark shrinks the candidate by one
                ' pixel on that side. The Area itself is changed.
                If GetFilledPixel(binData, rh, True) / rect.Width >= 0.5 Then rect._top += 1
                If GetFilledPixel(binData, rb, True) / rect.Width >= 0.5 Then rect._bottom -= 1
                If GetFilledPixel(binData, rl, True) / rect.Height >= 0.5 Then rect._left += 1
                If GetFilledPixel(binData, rr, True) / rect.Height >= 0.5 Then rect._right -= 1

                If rect.Width >= 6 AndAlso rect.Height >= 6 Then
                    Dim filled = GetFilledPixel(binData, rect, True)
                    ' The candidate is kept only if less than 10 percent of the trimmed interior
                    ' is dark.
                    If filled / (rect.Width * rect.Height) < 0.1 Then
                        result.Add(CType(rect, Rectangle))
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Works on a strip exactly one pixel high or wide, with at least two pixels. It counts the
        ''' positions where a True pixel is followed by False, plus one if the strip ends with False
        ''' then True. Any other shape throws.
        ''' </summary>
        Private Shared Function GetSingleWhitePixelCount(binData As Boolean(,), rect As Rectangle) As Int32
            Dim result As Int32 = 0
            If rect.Height = 1 Then
                For x = rect.Left To rect.Right - 2
                    If binData(rect.Top, x) And Not binData(rect.Top, x + 1) Then result += 1
                Next
                If Not binData(rect.Top, rect.Right - 2) And binData(rect.Top, rect.Right - 1) Then result += 1
            ElseIf rect.Width = 1 Then
                For y = rect.Top To rect.Bottom - 2
                    If binData(y, rect.Left) And Not binData(y + 1, rect.Left) Then result += 1
                Next
                If Not binData(rect.Bottom - 2, rect.Left) And binData(rect.Bottom - 1, rect.Left) Then result += 1
            Else
                Throw New ArgumentException("Entweder Width oder Height muss 1 sein")
            End If

            Return result
        End Function

        ''' <summary>
        ''' Checks the corners of rect for missing pixels. A corner where six pixels are all False
        ''' counts as big and returns True at once. Three False pixels mark a small rounding, and
        ''' two small roundings also return True unless only big ones are requested.
        ''' </summary>
        Private Shared Function IsRoundedRect(binData As Boolean(,), rect As Rectangle, Optional detectOnlyBigRoundings As Boolean = False) As Boolean
            Dim x = rect.Left, y = rect.Top
            Dim roundedCornersCount = 0

            If Not binData(y + 1, x) And Not binData(y + 1, x + 1) AndAlso (Not binData(y, x) And Not binData(y, x + 1) And Not binData(y, x + 2)) AndAlso
                Not binData(y + 2, x) Then
                Return True
            End If
            If Not binData(y, x) And Not binData(y + 1, x) And Not binData(y, x + 1) Then roundedCornersCount += 1

            x = rect.Right - 1
            If Not binData(y + 1, x) And Not binData(y + 1, x - 1) AndAlso (Not binData(y, x) And Not binData(y, x - 1) And Not binData(y, x - 2)) AndAlso
                Not binData(y + 2, x) Then
                Return True
            End If
            If Not binData(y, x) And Not binData(y + 1, x) And Not binData(y, x - 1) Then roundedCornersCount += 1

            y = rect.Bottom - 1
            If Not binData(y - 1, x) And Not binData(y - 1, x - 1) AndAlso (Not binData(y, x) And Not binData(y, x - 1) And Not binData(y, x - 2)) AndAlso
                Not binData(y - 2, x) Then
                Return True
            End If
            If Not binData(y, x) And Not binData(y - 1, x) And Not binData(y, x - 1) Then roundedCornersCount += 1

            x = rect.Left
            If Not binData(y - 1, x) And Not binData(y - 1, x + 1) AndAlso (Not binData(y, x) And Not binData(y, x + 1) And Not binData(y, x + 2)) AndAlso
                Not binData(y - 2, x) Then
                Return True
            End If
            If Not binData(y, x) And Not binData(y - 1, x) And Not binData(y, x + 1) Then roundedCornersCount += 1

            ' When only big roundings are requested, small roundings never decide the result.
            Return Not detectOnlyBigRoundings AndAlso roundedCornersCount >= 2
        End Function

        ''' <summary>
        ''' Walks left to right through searchRect. It collects the areas found by
        ''' GetFirstEmtpyRectArea that are at least 4 wide and continues after each one. A
        ''' zero-width result advances one column, and an empty result ends the walk.
        ''' </summary>
        Private Shared Function SplitFilledRect(binData As Boolean(,), searchRect As Rectangle) As IList(Of Rectangle)
            Dim curX = searchRect.Left
            Dim result As New List(Of Rectangle)
            Do
                Dim r = GetFirstEmtpyRectArea(binData, Rectangle.FromLTRB(curX, searchRect.Top, searchRect.Right, searchRect.Bottom))
                If r.IsEmpty Then
                    curX = searchRect.Right
                ElseIf r.Width > 0 Then
                    If r.Width >= 4 Then result.Add(r)
                    curX = r.Right
                Else
                    curX += 1
                End If
            Loop Until curX = searchRect.Right
            Return result
        End Function

        ''' <summary>
        ''' Finds the first mostly empty stretch of columns, with emptiness measured against
        ''' emptyPixelBoolVal. Windows 20 columns wide move in steps of 10. A window with less than
        ''' 22 percent filled pixels starts the area, and the next window with 22 percent or more
        ''' ends it. Returns Rectangle.Empty if no start is found.
        ''' </summary>
        Private Shared Function GetFirstEmtpyRectArea(binData As Boolean(,), searchRect As Rectangle, Optional emptyPixelBoolVal As Boolean = True) As Rectangle
            Dim area_left As Int32 = searchRect.Left
            Dim x1 As Int32 = area_left, xLast = x1
            Dim area_right As Int32
            Do
                Dim curRect = Rectangle.FromLTRB(x1, searchRect.Top, Math.Min(x1 + 20, searchRect.Right), searchRect.Bottom)
                Dim filled = CInt(GetFilledPixel(binData, curRect, emptyPixelBoolVal))
                If (filled / (curRect.Width * curRect.Height)) < 0.22F Then
                    Dim bt As Boolean = False
                    If curRect.Left = searchRect.Left Then
                        bt = True
                    Else
                        ' Scans columns from the window's right end back toward the previous
                        ' window. The left edge moves to each column with fewer than 5 filled
                        ' pixels and stops at the first fuller column after such a column.
                        For x = curRect.Right - 1 To xLast Step -1
                            If GetFilledPixel(binData, New Rectangle(x, curRect.Y, 1, curRect.Height), emptyPixelBoolVal) >= 5 Then
                                If bt Then
                                    area_left = x + 1
                                    Exit For
                                End If
                            Else
                                area_left = x
                                bt = True
                            End If
                        Next
                    End If
                    If bt Then Exit Do
                End If
                xLast = x1
                x1 += 10
                If x1 > searchRect.Right - 10 Then Return Rectangle.Empty
            Loop

            ' If no filled window follows, the area reaches the right edge of the search
            ' rectangle.
            area_right = searchRect.Right
            Do
                Dim r = Rectangle.FromLTRB(x1, searchRect.Top, Math.Min(x1 + 20, searchRect.Right), searchRect.Bottom)
                Dim filledCount = CInt(GetFilledPixel(binData, r, emptyPixelBoolVal))
                If (filledCount / (r.Width * r.Height)) >= 0.22F Then
                    Dim bt As Boolean = False
                    area_right = r.Left
                    ' The right edge lies just before the first column with 5 or more filled
                    ' pixels that follows an emptier column. If there is no such column, it stays
                    ' at the window's start.
                    For x = xLast To r.Right - 1
                        If GetFilledPixel(binData, New Rectangle(x, r.Y, 1, r.Height), emptyPixelBoolVal) >= 5 Then
                            If bt Then
                                area_right = x - 1
                                Exit For
                            End If
                        Else
                            bt = True
                        End If
                    Next

                    Exit Do
                End If
                xLast = x1
                x1 += 10
                If x1 > searchRect.Right - 10 Then Exit Do
            Loop
            Return Rectangle.FromLTRB(area_left, searchRect.Top, area_right, searchRect.Bottom)
        End Function

        ''' <summary>
        ''' Checks the rectangle in 30-column windows that advance by 15, so the windows overlap by
        ''' half. It is not empty if any window has 25 percent or more pixels that differ from
        ''' emptyPixelBoolVal. Example: 70 columns are checked as windows starting at 0, 15, 30 and
        ''' 45, and the last one is cut at 70.
        ''' </summary>
        Private Shared Function RectangleIsEmtpy(binData As Boolean(,), rect As Rectangle, Optional emptyPixelBoolVal As Boolean = True) As Boolean

            Dim x = rect.Left
            Do
                Dim xe = Math.Min(x + 30, rect.Right)
                Dim fullrectcount = rect.Height * (xe - x)
                If (GetFilledPixel(binData, Rectangle.FromLTRB(x, rect.Top, xe, rect.Bottom), emptyPixelBoolVal) / fullrectcount) >= 0.25F Then
                    Return False
                End If

                x += 15
                If x > rect.Right - 15 Then Exit Do
            Loop
            Return True
        End Function

        ''' <summary>
        ''' Counts the pixels in rect whose value differs from emptyPixelBoolVal. Passing True
        ''' counts the False pixels, and passing False counts the True pixels.
        ''' </summary>
        Private Shared Function GetFilledPixel(binData As Boolean(,), rect As Rectangle, emptyPixelBoolVal As Boolean)
            Dim filled As Int32 = 0
            For x = rect.Left To rect.Right - 1
                For y = rect.Top To rect.Bottom - 1
                    If emptyPixelBoolVal <> binData(y, x) Then filled += 1
                Next
            Next
            Return filled
        End Function

        ''' <summary>
        ''' Merges two run lists sorted by column and top into a new sorted list, the same order
        ''' VChain.CompareTo defines. On equal keys the run from a goes first. The input lists are
        ''' not changed.
        ''' </summary>
        Private Shared Function Merge(a As List(Of VChain), b As List(Of VChain)) As List(Of VChain)
            Dim lengthA = a.Count, lengthB = b.Count
            Dim result As New List(Of VChain)(lengthA + lengthB)
            Dim aIndex = 0, bIndex = 0

            If lengthA > 0 And lengthB > 0 Then
                Dim vFromA = a(0), vFromB = b(0)
                Do
                    If vFromA._x < vFromB._x Then
                        result.Add(vFromA)
                        aIndex += 1
                        If aIndex < lengthA Then
                            vFromA = a(aIndex)
                        Else
                            Exit Do
                        End If
                    ElseIf vFromA._x > vFromB._x Then
                        result.Add(vFromB)
                        bIndex += 1
                        If bIndex < lengthB Then
                            vFromB = b(bIndex)
                        Else
                            Exit Do
                        End If
                    Else
                        ' In the same column, the run that starts higher goes first.
                        If vFromA._y1 <= b(bIndex)._y1 Then
                            result.Add(vFromA)
                            aIndex += 1
                            If aIndex < lengthA Then
                                vFromA = a(aIndex)
                            Else
                                Exit Do
                            End If
                        Else
                            result.Add(vFromB)
                            bIndex += 1
                            If bIndex < lengthB Then
                                vFromB = b(bIndex)
                            Else
                                Exit Do
                            End If
                        End If
                    End If
                Loop
            End If

            ' Once one list is used up, the rest of the other is appended unchanged.
            If aIndex < lengthA Then
                For i = aIndex To lengthA - 1
                    result.Add(a(i))
                Next
            ElseIf bIndex < lengthB Then
                For i = bIndex To lengthB - 1
                    result.Add(b(i))
                Next
            End If

            Return result
        End Function


        ''' <summary>
        ''' One vertical run of equal pixels in column _x, spanning rows _y1 to _y2 inclusive.
        ''' </summary>
        <DebuggerDisplay("VChain {x}; {y1} - {y2} (h={Height}); HasArea={HasArea}")>
        Public Class VChain
            Implements IComparable(Of VChain)

            Public _y1, _y2, _x As Int32
            Public ReadOnly Property Height As Int32
                Get
                    Return _y2 - _y1 + 1
                End Get
            End Property


            Public Sub New(y1 As Int32, y2 As Int32, x As Int32)
                _y1 = y1
                _y2 = y2
                _x = x
            End Sub

            Public Sub New(other As VChain)
                Me.New(other._y1, other._y2, other._x)
            End Sub

            ''' <summary>
            ''' Orders runs by column and then top. Merge and the sorting in Segement depend on this
            ''' order.
            ''' </summary>
            Public Function CompareTo(other As VChain) As Int32 Implements IComparable(Of VChain).CompareTo
                If _x <> other._x Then Return _x.CompareTo(other._x)
                Return _y1.CompareTo(other._y1)
            End Function
        End Class

        ''' <summary>
        ''' A connected area made of vertical runs, with bounds kept in step with the runs when they
        ''' are added.
        ''' </summary>
        <DebuggerDisplay("Area x = {left}; y={top}; r={Right}; b={Bottom}")>
        Public Class Area
            Implements IComparable(Of Area)

            ''' <summary>
            ''' _left and _top are inclusive, _right and _bottom exclusive, so Width and Height are
            ''' plain differences.
            ''' </summary>
            Public _left, _top, _right, _bottom As Int32
            ''' <summary>
            ''' Set only by the single-run constructor: the column and top row of that run.
            ''' </summary>
            Public _startPoint As Point
            Public _vStrips As List(Of VChain) = New List(Of VChain)
            ''' <summary>
            ''' Cleared by Segement when this area is absorbed into another. Invalid areas are left
            ''' out of its result.
            ''' </summary>
            Friend _valid As Boolean = True
            ''' <summary>
            ''' Set on pieces split off a row of small boxes. DetectRectangles then treats both of
            ''' their sides as bordered.
            ''' </summary>
            Friend _isSplittedForTextPos As Boolean = False
            ''' <summary>
            ''' When False, Merge(Area) appends runs instead of merge-sorting them, and Segement
            ''' sorts them at the end.
            ''' </summary>
            Friend _vStripsAreSorted As Boolean = True

            Public ReadOnly Property Width As Int32
                Get
                    Return _right - _left
                End Get
            End Property

            Public ReadOnly Property Height As Int32
                Get
                    Return _bottom - _top
                End Get
            End Property

            ''' <summary>
            ''' The bounds cover a single run: one column wide and the run's rows tall.
            ''' </summary>
            Friend Sub New(c As VChain)
                _startPoint = New Point(c._x, c._y1)
                _left = c._x
                _top = c._y1
                _right = c._x + 1
                _bottom = c._y2 + 1
                _vStrips.Add(c)
            End Sub

            ''' <summary>
            ''' The list becomes the area's own run list without being copied. Left and right come
            ''' from the first and last runs, so the list must be sorted by column. _bottom starts
            ''' at 0, so the loop sets it.
            ''' </summary>
            Friend Sub New(c As List(Of VChain))
                _left = c(0)._x
                _right = c(c.Count - 1)._x + 1
                _top = Int32.MaxValue
                For Each el In c
                    If el._y1 < _top Then _top = el._y1
                    If el._y2 + 1 > _bottom Then _bottom = el._y2 + 1
                Next
                _vStrips = c
            End Sub

            ''' <summary>
            ''' The right edge is set from the run's column without any comparison, and the left
            ''' edge is untouched. Runs must therefore arrive in non-decreasing column order, as the
            ''' column sweeps add them.
            ''' </summary>
            Friend Sub Merge(c As VChain)
                If c._y1 < _top Then _top = c._y1
                If c._y2 + 1 > _bottom Then _bottom = c._y2 + 1
                _right = c._x + 1
                _vStrips.Add(c)
            End Sub

            ''' <summary>
            ''' Cuts the runs at ascending column positions. Slice k gets the runs left of position
            ''' k that no earlier slice took. The last slice gets the rest. An empty slice is
            ''' returned as Nothing, so the result always has one entry per position plus one.
            ''' </summary>
            Friend Function Split(splitPositions As IEnumerable(Of Int32)) As IList(Of Area)
                Dim result As New List(Of Area)
                Dim i = 0
                For Each x In splitPositions
                    Dim tmpList As New List(Of VChain)
                    For i = i To _vStrips.Count - 1
                        Dim obj = _vStrips(i)
                        If obj._x < x Then
                            tmpList.Add(obj)
                        Else
                            Exit For
                        End If
                    Next
                    If tmpList.Count > 0 Then
                        result.Add(New Area(tmpList))
                    Else
                        result.Add(Nothing)
                    End If
                Next

                Dim lastList As New List(Of VChain)
                For i = i To _vStrips.Count - 1
                    lastList.Add(_vStrips(i))
                Next
                If lastList.Count > 0 Then
                    result.Add(New Area(lastList))
                Else
                    result.Add(Nothing)
                End If

                Return result
            End Function

            ''' <summary>
            ''' Extends the bounds to cover other and takes its runs. The runs are merge-sorted
            ''' while this area is flagged as sorted, otherwise appended.
            ''' </summary>
            Friend Sub Merge(other As Area)
                With other
                    If ._left < Me._left Then Me._left = ._left
                    If ._top < Me._top Then Me._top = ._top
                    If ._right > Me._right Then Me._right = ._right
                    If ._bottom > Me._bottom Then Me._bottom = ._bottom
                    If Me._vStripsAreSorted Then
                        Me._vStrips = ImgAnalyse.Merge(Me._vStrips, other._vStrips)
                    Else
                        Me._vStrips.AddRange(other._vStrips)
                    End If
                End With
            End Sub

            ''' <summary>
            ''' Drops the runs left of newVal and moves the left edge. Top and bottom are not
            ''' recalculated.
            ''' </summary>
            Friend Sub SetLeft(newVal As Int32)
                Dim firstIndex = -1
                For i = 0 To _vStrips.Count - 1
                    If _vStrips(i)._x >= newVal Then
                        firstIndex = i
                        Exit For
                    End If
                Next

                If firstIndex = -1 Then
                    _vStrips.Clear()
                ElseIf firstIndex > 0 Then
                    _vStrips.RemoveRange(0, firstIndex)
                End If

                _left = newVal
            End Sub

            ''' <summary>
            ''' When a run at column newVal or beyond exists, that run and every run after it are
            ''' removed. The right edge is then set to newVal.
            ''' </summary>
            Friend Sub SetRight(newVal As Int32)
                Dim lastValidIndex = -1
                For i = 0 To _vStrips.Count - 1
                    If _vStrips(i)._x >= newVal Then
                        lastValidIndex = i - 1
                        Exit For
                    End If
                Next
                Dim removeCount = _vStrips.Count - (lastValidIndex + 1)
                If removeCount > 0 Then _vStrips.RemoveRange(lastValidIndex + 1, removeCount)

                _right = newVal
            End Sub


            ''' <summary>
            ''' Orders areas by left edge and then top. PrepareDetectRectangle depends on this order
            ''' for its join scan.
            ''' </summary>
            Public Function CompareTo(other As Area) As Int32 Implements IComparable(Of Area).CompareTo
                If _left <> other._left Then Return _left.CompareTo(other._left)
                Return _top.CompareTo(other._top)
            End Function

            ''' <summary>
            ''' Converts the exclusive right and bottom directly into a Rectangle with the same
            ''' meaning.
            ''' </summary>
            Public Shared Widening Operator CType(elem As Area) As Rectangle
                Return Rectangle.FromLTRB(elem._left, elem._top, elem._right, elem._bottom)
            End Operator
        End Class


        ''' <summary>
        ''' A horizontal line segment at row _y, from _x1 to _x2 inclusive.
        ''' </summary>
        <DebuggerDisplay("Line {x1}; {x2}; {y} (w={Width})")>
        Public Class Line
            Implements IComparable(Of Line)

            Public ReadOnly _x1, _x2, _y As Int32

            Public ReadOnly Property Width As Int32
                Get
                    Return _x2 - _x1 + 1
                End Get
            End Property

            Friend Sub New(x1 As Int32, x2 As Int32, y As Int32)
                _x1 = x1
                _x2 = x2
                _y = y
            End Sub

            ''' <summary>
            ''' Orders lines from top to bottom, then from left to right.
            ''' </summary>
            Public Function CompareTo(other As Line) As Int32 Implements IComparable(Of Line).CompareTo
                If _y <> other._y Then Return _y.CompareTo(other._y)
                Return _x1.CompareTo(other._x1)
            End Function
        End Class
    End Class

End Namespace
