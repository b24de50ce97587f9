' Detects fillable fields on a form page's background image and turns them into selectable
' controls. RecognizedElements hands the bitmap to SearchElements, which binarises it and runs
' checkbox, line and rectangle detection on three parallel threads. The found rectangles and lines
' go through ConvertToSelControls, which merges rows of small neighbouring boxes into one
' fixed-width character text box and turns single boxes into checkboxes or text boxes. These
' controls are built inside a delegate run through a caller-supplied control. Overlapping
' candidates are then discarded against the page's existing objects and against each other, and
' the survivors are returned through ByRef lists.
Imports FormPrinter.App.Core.AutoRecognition.ImgAnalyse
Imports FormPrinter.Gui_FP
Imports FormPrinter.Gui_FP.Gui

Namespace App.Core.AutoRecognition
    Public Class AutoRecognition
        ''' <summary>
        ''' Chooses how a text box's top is placed: Center measures from the top of a detected box,
        ''' BottomLine from the bottom of an underline rectangle.
        ''' </summary>
        Private Enum RectType
            Center
            BottomLine
        End Enum
        ''' <summary>
        ''' Orders rectangles by ascending left edge.
        ''' </summary>
        Private Class RectLeftComparer
            Implements IComparer(Of Rectangle)
            Public Function Compare(x As Rectangle, y As Rectangle) As Integer Implements IComparer(Of Rectangle).Compare
                Return x.Left.CompareTo(y.Left)
            End Function
        End Class

        ''' <summary>
        ''' Returns the number of newly detected candidates that were discarded for overlapping; the
        ''' kept text boxes from boxes, text boxes from underlines and checkboxes come back through
        ''' the three ByRef lists, each of which is replaced. Objects already on the page are never
        ''' discarded.
        ''' </summary>
        Public Shared Function RecognizedElements(source As AppWorkspace.AppWorkspace.AppWorkspacePage, font As Font, color As Color, createContext As Control, ByRef lineTBs As IEnumerable(Of Gui.SelControls.SelectableControlBase), ByRef rectTBs As IEnumerable(Of SelControls.SelectableControlBase), ByRef checkBoxes As IEnumerable(Of SelControls.SelectableControlBase), cancellationToken As Threading.CancellationToken) As Integer
            Dim cbRects = New List(Of Drawing.Rectangle)
            Dim Lines = New List(Of Line)
            Dim tbRects2 As New List(Of Rectangle)
            Dim tbRechts As New List(Of Rectangle)
            Dim tbHeight As Integer = Gui.SelControls.Controls.SelTextBox.MinimalHeight(font) 'Die Höhe ist aus der Schriftart generiert
            Dim cd = font.FontFamily.GetCellDescent(font.Style)
            ' Passed to SearchElements as its line height; for a 12 pt font it is CInt(12 / 72 *
            ' 100) = 17.
            Dim dpi As Integer = CInt(font.SizeInPoints / 72 * 100)  'Font.SizeInPoints / 72 * 100dpi
            SearchElements(CType(source.BackgroundImage, Bitmap), source.CanvasSize, dpi, cbRects, Lines, tbRechts, cancellationToken) 'Findet Zellen / Checkboxen / Kästchen zum ausfüllen
            For Each foundLine In Lines
                ' Each detected line becomes a rectangle of text box height whose bottom edge sits
                ' on the line, so the box stands on the underline.
                tbRects2.Add(New Rectangle(foundLine._x1, foundLine._y - tbHeight, foundLine.Width, tbHeight))
            Next
            Dim cb As List(Of Gui.SelControls.SelectableControlBase) = Nothing
            Dim SuSoTb As List(Of Gui.SelControls.SelectableControlBase) = Nothing
            Dim lineTbList As List(Of Gui.SelControls.SelectableControlBase) = Nothing
            Dim checkBoxList As List(Of Gui.SelControls.SelectableControlBase) = Nothing
            ' Control creation runs inside this delegate so it happens through
            ' createContext.Invoke; the lists are read only after Invoke returns, and would still
            ' be Nothing if the delegate had not run by then.
            Dim delAction = Sub()
                                cb = New List(Of Gui.SelControls.SelectableControlBase)
                                ' Box rectangles may become checkboxes, so the text boxes and
                                ' checkboxes are split out of cb afterwards by type; line
                                ' rectangles never become checkboxes.
                                cb.AddRange(ConvertToSelControls(cbRects, tbHeight, True, font, color, RectType.Center))
                                cb.AddRange(ConvertToSelControls(tbRechts, tbHeight, True, font, color, RectType.Center))
                                SuSoTb = New List(Of Gui.SelControls.SelectableControlBase)(cb.Where(Function(elem) TypeOf elem Is Gui.SelControls.Controls.SelTextBox))

                                lineTbList = New List(Of Gui.SelControls.SelectableControlBase)(ConvertToSelControls(tbRects2, tbHeight, False, font, color, RectType.BottomLine))
                                checkBoxList = New List(Of Gui.SelControls.SelectableControlBase)(cb.Where(Function(elem) TypeOf elem Is Gui.SelControls.Controls.SelCheckBox))
                            End Sub
            createContext.Invoke(delAction)
            ' The order defines three index ranges used below: [0, beforeCount) are existing page
            ' objects, [beforeCount, afterCount) are controls from boxes and checkboxes, and
            ' [afterCount, end) are line text boxes.
            Dim objects = source.Objects.Cast(Of Gui.SelControls.SelectableControlBase).Concat(cb).Concat(lineTbList).ToArray()
            Dim found As New HashSet(Of Gui.SelControls.SelectableControlBase)
            Dim beforeCount = source.Objects.Count
            Dim afterCount = beforeCount + cb.Count
            ' Pairwise overlap check; "found" holds the candidates to discard. Checkboxes are
            ' compared by their CheckBoxRect instead of their full Rect.
            For i = 0 To objects.Length - 1
                cancellationToken.ThrowIfCancellationRequested()

                'Bereits gefundene Elemente überspringen
                If (found.Contains(objects(i))) Then
                    Continue For
                End If

                Dim CheckBox = TryCast(objects(i), Gui.SelControls.Controls.SelCheckBox)
                Dim rect = If(CheckBox Is Nothing, objects(i).Rect, CheckBox.CheckBoxRect)
                ' j never starts below beforeCount, so existing objects are never compared with
                ' each other and never land in found.
                For j = Math.Max(beforeCount, i + 1) To objects.Length - 1
                    If (Not found.Contains(objects(j))) Then
                        Dim other = TryCast(objects(j), Gui.SelControls.Controls.SelCheckBox)
                        If (rect.IntersectsWith(If(other Is Nothing, objects(j).Rect, other.CheckBoxRect))) Then   'Schnittmenge nicht leer
                            'Prüfe ob Control i aus der ersten Kategorie (vor Suchen) ist
                            If (i < beforeCount) Then
                                found.Add(objects(j)) 'Element j löschen
                            Else
                                'Prüfe ob Element i eine Checkbox ist
                                If (TypeOf objects(i) Is Gui.SelControls.Controls.SelCheckBox) Then
                                    found.Add(objects(i))
                                    Exit For 'Element i entfernt; nächstes Element von i aufrufen
                                Else
                                    If (TypeOf objects(j) Is Gui.SelControls.Controls.SelCheckBox) Then
                                        found.Add(objects(j)) 'Element j gefunden
                                    Else
                                        'Beide Controls keine Checkboxen
                                        'Wenn das erste Objekt aus den Rechtecken stammt und das zweite eine Linien-Tf ist: Lieber die Linien-Tf löschen
                                        If (i < afterCount AndAlso Not j < afterCount) Then
                                            found.Add(objects(j))
                                        Else
                                            found.Add(objects(i))
                                            Exit For 'Element i entfernt
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next

            'Entferne doppelt gefundene Controls aus List
            Dim index = 0
            ' Manual index loop because RemoveAt shifts the following items; the index only
            ' advances when nothing was removed.
            While (index < SuSoTb.Count)
                If (found.Contains(SuSoTb(index))) Then
                    SuSoTb.RemoveAt(index)
                Else
                    index += 1
                End If
            End While

            index = 0
            While (index < lineTbList.Count)
                If (found.Contains(lineTbList(index))) Then
                    lineTbList.RemoveAt(index)
                Else
                    index += 1
                End If
            End While

            index = 0
            While (index < checkBoxList.Count)
                If (found.Contains(checkBoxList(index))) Then
                    checkBoxList.RemoveAt(index)
                Else
                    index += 1
                End If
            End While

            rectTBs = SuSoTb
            lineTBs = lineTbList
            checkBoxes = checkBoxList
            ' Counts discarded candidates only, since existing objects are never added to found.
            Return found.Count
        End Function

        ''' <summary>
        ''' Works on a byte matrix scaled to the canvas size, so detected coordinates are in canvas
        ''' space. The output lists are replaced, not filled.
        ''' </summary>
        Private Shared Sub SearchElements(source As Bitmap, targetSize As Size, lineHeight As Integer, ByRef checkBoxes As List(Of Rectangle), ByRef lines As List(Of Line), ByRef rects As List(Of Rectangle), cancellationToken As Threading.CancellationToken)
            Dim bin As Boolean(,)
            Dim scannedData As Byte(,)
            Dim binh As Boolean(,)
            Dim thresshold As Byte
            Dim winThresshold As Byte
            scannedData = ScaleToSwData(source, targetSize)
            ' Yields two thresholds: thresshold for the shared binary image, winThresshold only
            ' for the adaptive image used by rectangle detection.
            OptimalThreshold(scannedData, thresshold, winThresshold)
            bin = Binarization(scannedData, thresshold)
            binh = HorizontalMinimum(bin)

            Dim exLines = New List(Of Line)(), exCheckBoxes = New List(Of Rectangle)(), exRects = New List(Of Rectangle)()
            ' Shared by all three threads; if more than one fails, whichever wrote last is the one
            ' rethrown.
            Dim exception As Exception = Nothing

            ' The three detections read the same bin, binh and scannedData arrays and write only
            ' their own result variable.
            Dim threadCheckBoxes = New Threading.Thread(Sub()
                                                            Try
                                                                exCheckBoxes = DetectCheckBoxes(bin, cancellationToken)
                                                            Catch ex As Exception
                                                                exception = ex
                                                            End Try
                                                        End Sub
                                                        )
            Dim threadLines = New Threading.Thread(Sub()
                                                       Try
                                                           exLines = DetectLines(binh, lineHeight, cancellationToken)
                                                       Catch ex As Exception
                                                           exception = ex
                                                       End Try
                                                   End Sub
                                                   )
            Dim threadRects = New Threading.Thread(Sub()
                                                       Try
                                                           Dim binAdaptive = Binarization(scannedData, winThresshold)
                                                           exRects = DetectRectangles(bin, RemoveVerticalBadBixel(binh), binAdaptive, True, cancellationToken)
                                                       Catch ex As Exception
                                                           exception = ex
                                                       End Try
                                                   End Sub
                                                  )

            threadCheckBoxes.Start()
            threadLines.Start()
            threadRects.Start()

            ' All threads are joined before the exception or results are touched, so their writes
            ' are complete by then.
            threadCheckBoxes.Join()
            threadLines.Join()
            threadRects.Join()
            If (exception IsNot Nothing) Then
                Throw exception
            End If
            ' Cancellation is checked only after the threads finish; results are not handed out
            ' when it was requested.
            cancellationToken.ThrowIfCancellationRequested()
            checkBoxes = exCheckBoxes
            lines = exLines
            rects = exRects
        End Sub

        ''' <summary>
        ''' Consumes rectangles from the end of a working copy, so the caller's list is untouched.
        ''' Each pass removes the current rectangle, alone or with its row of neighbours, which
        ''' guarantees the loop ends.
        ''' </summary>
        Private Shared Function ConvertToSelControls(rects As IList(Of Rectangle), tbHeight As Integer, allowCheckBoxes As Boolean, font As Font, color As Color, modus As RectType) As IList(Of Gui.SelControls.SelectableControlBase)
            Dim workingList = New List(Of Rectangle)(rects)
            Dim result = New List(Of Gui.SelControls.SelectableControlBase)
            Dim cbSize = (New Gui.SelControls.Controls.SelCheckBox).Size
            While (workingList.Count > 0)
                Dim current = workingList(workingList.Count - 1)

                Dim Subs = New List(Of Rectangle) 'Kästchen > 1
                ' Only boxes narrower than 30 can form a row of character cells; for wider ones
                ' Subs stays empty.
                If (current.Width < 30) Then
                    ' A candidate neighbour must cover the middle 20% band of current's height and
                    ' be at most 1.6 times as wide, e.g. for a 20×20 box at Top 100: Top ≤ 108,
                    ' Bottom ≥ 112, Width ≤ 32.
                    Dim minTop = CInt(current.Top + current.Height * 0.4)
                    Dim maxBottom = CInt(current.Bottom - current.Height * 0.4)
                    Dim maxWidth = CInt(current.Width * 1.6)
                    Dim rectCandidates As New List(Of Rectangle)
                    For Each rect In workingList
                        If (rect.Top <= minTop AndAlso rect.Bottom >= maxBottom AndAlso rect.Width <= maxWidth AndAlso Not rect.Equals(current)) Then
                            rectCandidates.Add(rect)
                        End If
                    Next
                    Subs.Add(current)
                    ' Probes the point one box width left of current's left edge; a candidate
                    ' covering it is the left neighbour. Example: Left 100, Width 20 probes x =
                    ' 80, and a box spanning 75–95 is taken, after which the next probe is 55.
                    Dim i = current.Left - current.Width
                    While (True)
                        Dim rect = Rectangle.Empty
                        For Each possibleRect In rectCandidates
                            If (possibleRect.Left <= i AndAlso possibleRect.Right > i) Then
                                rect = possibleRect
                                Exit For
                            End If
                        Next
                        If (Not rect.IsEmpty) Then 'Linkes Nachbarrechteck gefunden
                            Subs.Insert(0, rect)
                            i = rect.Left - rect.Width
                        Else
                            Exit While
                        End If
                    End While
                    ' Mirror of the left walk: probes one width beyond the right edge, appending
                    ' neighbours so Subs stays ordered left to right.
                    i = current.Right + current.Width
                    While (True)
                        Dim rect = Rectangle.Empty
                        For Each possibleRect In rectCandidates
                            If (possibleRect.Left <= i AndAlso possibleRect.Right > i) Then
                                rect = possibleRect
                                Exit For
                            End If
                        Next
                        If (Not rect.IsEmpty) Then 'Rechtes Nachbarrechteck gefunden
                            Subs.Add(rect)
                            i = rect.Right + rect.Width
                        Else
                            Exit While
                        End If
                    End While
                End If

                ' A lone box (no neighbours, or width 30 and over) becomes one control; boxes up
                ' to 25 wide become checkboxes of default size centred in the box when allowed.
                If (current.Width > 30 Or Subs.Count <= 1) Then
                    If (current.Width <= 25 And allowCheckBoxes) Then
                        result.Add(New Gui.SelControls.Controls.SelCheckBox(New Rectangle(CInt(current.Left + (current.Width - cbSize.Width) / 2), CInt(current.Top + (current.Height - cbSize.Height) / 2), CInt(cbSize.Width), CInt(cbSize.Height))))
                    Else
                        'Wenn Unterstreichene Linien und Kästchen
                        result.Add(New Gui.SelControls.Controls.SelTextBox(New RectangleF(current.Left, If(modus = RectType.BottomLine, current.Bottom + Gui.SelControls.Controls.SelTextBox.GetTopDeltaFromBaseLine(font), current.Top + Gui.SelControls.Controls.SelTextBox.GetTopDeltaFromTopRect(current.Height, font)), current.Width, tbHeight)) With {.Font = font}) 'Der Text muss hier schon kleiner sein, als die TB- nur die Höhe ist festgelegt
                    End If
                    ' Current is always the last element, so removing the last index removes it.
                    workingList.RemoveAt(workingList.Count - 1)
                Else
                    'Anzahl Zellen
                    Dim x As Single = 0
                    Dim wrongX = New List(Of Single)
                    Dim standardX = New List(Of Single)
                    Dim offset, oldOffset, average As Single
                    Dim totalAverage As Single

                    ' Builds cell boundaries in standardX: Subs(0).Left, the midpoints of each
                    ' gap, and last Right plus half the mean gap, with the first shifted left by
                    ' half the mean gap. wrongX holds the widths between boundaries.
                    offset = Subs(0).Left
                    average = 0
                    standardX.Add(offset)
                    For i = 0 To Subs.Count - 2
                        x = CSng(Subs(i).Right + (Subs(i + 1).Left - Subs(i).Right) / 2)
                        wrongX.Add(x - offset)
                        standardX.Add(x)
                        average += Subs(i + 1).Left - Subs(i).Right
                        offset = x
                    Next
                    ' Example: three 20-wide boxes at Left 100, 124, 148 give gaps of 4,
                    ' boundaries 98, 122, 146, 170 and widths 24, 24, 24, so average = 24.
                    totalAverage = average / (Subs.Count - 1)
                    wrongX.Add(Subs(Subs.Count - 1).Right - offset + totalAverage / 2)
                    standardX.Add(Subs(Subs.Count - 1).Right + totalAverage / 2)
                    standardX(0) -= totalAverage / 2
                    wrongX(0) += totalAverage / 2
                    average = wrongX.Average()

                    ' x becomes the mean of the ideal positions average * i (0, 24, 48, 72 → 36),
                    ' the dependent mean of the fit below.
                    x = 0
                    For i = 0 To standardX.Count - 1
                        x += average * i
                    Next
                    x /= standardX.Count

                    Dim xAverage As Single
                    xAverage = standardX.Average()

                    ' Least-squares fit of the ideal positions against the measured boundaries;
                    ' val1 is the covariance sum, val2 the variance sum of the measured values.
                    Dim val1 As Single = 0
                    For i = 0 To standardX.Count - 1
                        val1 += (standardX(i) - xAverage) * (average * i - x)
                    Next

                    Dim val2 = standardX.Sum(Function(valX) (valX - xAverage) ^ 2)

                    ' Ideal = StartValue + IncrValue * measured. In the example xAverage = 134,
                    ' IncrValue = 1 and StartValue = 36 - 134 = -98.
                    Dim IncrValue = val1 / val2   '-b
                    Dim StartValue = x - IncrValue * xAverage  'A

                    ' Measured x where the ideal position is 0, i.e. the fitted left edge of the
                    ' first cell: 98 in the example.
                    Dim startint = CInt(-StartValue / IncrValue)

                    ' Maps the ideal end (average * count) back to a measured x and spreads the
                    ' span over the cells, giving the fitted cell pitch: ((72 + 98) / 1 - 98) / 3
                    ' = 24 in the example.
                    average = CSng(((average * Subs.Count - StartValue) / IncrValue - startint) / Subs.Count)

                    ' Middle element of the sorted tops and bottoms, so one box standing out of
                    ' the row does not move the text box.
                    Dim topMax = Subs.Select(Function(r) r.Top).OrderBy(Function(s As Single) s).ElementAtOrDefault(Subs.Count \ 2)
                    Dim bottomMax = Subs.Select(Function(r) r.Bottom).OrderBy(Function(s As Single) s).ElementAtOrDefault(Subs.Count \ 2)
                    ' MaxLength allows one character per cell; the initial width of 30 is replaced
                    ' right after by CharWidthTbWidth from the fitted pitch.
                    Dim cellTextBox As New Gui.SelControls.Controls.SelTextBox(New RectangleF(startint - 1, If(modus = RectType.BottomLine, bottomMax + Gui.SelControls.Controls.SelTextBox.GetTopDeltaFromBaseLine(font), topMax + Gui.SelControls.Controls.SelTextBox.GetTopDeltaFromTopRect(current.Height, font)), 30, tbHeight)) With {.Font = font, .CharWidthFixed = True, .MaxLength = Subs.Count}
                    cellTextBox.Width = cellTextBox.CharWidthTbWidth(average, -1)
                    result.Add(cellTextBox)
                    ' Subs includes current, so this also removes the rectangle that started the
                    ' row.
                    For Each rect In Subs
                        workingList.Remove(rect)
                    Next 'Subs aus der Liste löschen
                End If
            End While

            ' Every created control, checkbox or text box, gets the requested colour.
            For Each ctrl In result
                ctrl.ForeColor = color
            Next
            Return result
        End Function
    End Class
End Namespace
