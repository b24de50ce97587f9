' Draws and caches 160 by 160 pixel sketches that show how a form lies in a scanner.
' GetScannerSketch builds a key from the type id and the landscape flag, and draws a missing
' sketch only once through DrawScannerSketch. DrawScannerSketch picks the flatbed or the
' sheet-feed drawing by id range, or a grey question mark for any other id. Both drawings place a
' sheet and hand it to DrawPaper, which renders either a lettered front in a given rotation or a
' crossed-out back side.
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common.Scan

Namespace Gui_FP.Gui.Dialogs
   Partial Public Module Dialogs
      ''' <summary>
      ''' Shared by all callers and never cleared; the lock in GetScannerSketch guards every access
      ''' to it.
      ''' </summary>
      Private ReadOnly scannerSketches As New Dictionary(Of String, Image)

      ''' <summary>
      ''' Skizze, wie ein Formular in den Scanner des angegebenen Typs gelegt wird (Flachbett: Ecke
      ''' und Lage; Einzugsscanner: Anlage, Einzugsrichtung und ob die Vorderseite oben liegt).
      ''' horizontal: das Formular ist ein Querformat. Je Typ und Lage wird dieselbe Bildinstanz
      ''' geliefert.
      ''' </summary>
      Public Function GetScannerSketch(type As ScannerType, Optional horizontal As Boolean = False) As Image
         ' For example, id 12 in landscape gives the key "12|True".
         Dim key = type.Id & "|" & horizontal
         SyncLock scannerSketches
            Dim sketch As Image = Nothing
            If Not scannerSketches.TryGetValue(key, sketch) Then
               ' Drawing happens inside the lock, so two threads asking for the same key still get
               ' one instance. Because that instance is shared, disposing a returned image would
               ' break later calls for the same key.
               sketch = DrawScannerSketch(type.Id, horizontal)
               scannerSketches.Add(key, sketch)
            End If
            Return sketch
         End SyncLock
      End Function

      Private Function DrawScannerSketch(id As Integer, horizontal As Boolean) As Image
         Const size As Integer = 160
         Dim bmp = New Bitmap(size, size)
         Using g = Graphics.FromImage(bmp)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Clear(Color.White)
            ' For example, id 0 or id 33 falls through to the question mark.
            If id >= 1 AndAlso id <= 8 Then
               DrawFlatbedSketch(g, size, id, horizontal)
            ElseIf id >= 9 AndAlso id <= 32 Then
               DrawSheetFeedSketch(g, size, id, horizontal)
            Else
               Using f As New Font("Arial", 40, FontStyle.Bold, GraphicsUnit.Pixel)
                  g.DrawString("?", f, Brushes.Gray, New RectangleF(0, 0, size, size), New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
               End Using
            End If
         End Using
         ' Only the Graphics is disposed; the bitmap is returned to the cache.
         Return bmp
      End Function

      ''' <summary>
      ''' Flachbett (Ids 1-8): untere/obere Ecke, links/rechts, Blatt quer oder hochkant ("Vertikal").
      ''' </summary>
      Private Sub DrawFlatbedSketch(g As Graphics, size As Integer, id As Integer, horizontal As Boolean)
         ' A 10 px margin on each side makes the bed 140 by 140.
         Dim bed = New RectangleF(10, 10, size - 20, size - 20)
         g.FillRectangle(Brushes.Gainsboro, bed)
         g.DrawRectangle(Pens.DimGray, bed.X, bed.Y, bed.Width, bed.Height)
         Dim top = id >= 5
         Dim right = (id Mod 2 = 0)
         ' For example, id 7 gives top, left (odd id) and vertical, since (7-1) Mod 4 = 2. The
         ' sheet is then 70 by 98 in the bed's top left corner.
         Dim vertical = ((id - 1) Mod 4) >= 2
         Dim paperSize = If(vertical, New SizeF(bed.Width * 0.5F, bed.Height * 0.7F), New SizeF(bed.Width * 0.7F, bed.Height * 0.5F))
         ' The sheet sits flush against the right or left edge and the top or bottom edge of the
         ' bed.
         Dim paper = New RectangleF(If(right, bed.Right - paperSize.Width, bed.Left), If(top, bed.Top, bed.Bottom - paperSize.Height), paperSize.Width, paperSize.Height)
         ' Leserichtung: hochkant liegt der Kopf oben, quer liegt er links (um 90° gedreht)
         DrawPaper(g, paper, If(vertical, 0, 270) + If(horizontal, 90, 0), False)
      End Sub

      ''' <summary>
      ''' Einzugsscanner (Ids 9-32): je 6 Ids eine Drehung (0/90/180/270°), darin Anlage links,
      ''' mittig, rechts, jeweils Vorderseite oben / unten (Flip).
      ''' </summary>
      Private Sub DrawSheetFeedSketch(g As Graphics, size As Integer, id As Integer, horizontal As Boolean)
         Dim n = id - 9
         ' For example, id 20 gives n = 11, rotation 90, position 2 (right) and flipped. The back
         ' side is drawn, so the rotation has no visible effect.
         Dim rotation = (n \ 6) * 90
         Dim position = (n Mod 6) \ 2
         Dim flipped = (n Mod 2) = 1
         ' Einzug oben
         Dim slot = New RectangleF(8, 8, size - 16, 22)
         g.FillRectangle(Brushes.DimGray, slot)
         Using arrowPen As New Pen(Color.SteelBlue, 4) With {.EndCap = LineCap.ArrowAnchor}
            ' The arrow runs up the right margin from y 148 to y 40, pointing toward the feed
            ' slot.
            g.DrawLine(arrowPen, size - 14, size - 12, size - 14, 40)
         End Using
         Dim paperSize = New SizeF((size - 40) * 0.55F, size * 0.62F)
         ' For the 66 px wide sheet, x is 12, 37 or 66 for left, centre and right.
         Dim x = Select0(position, 12, (size - 20 - paperSize.Width) / 2, size - 28 - paperSize.Width)
         DrawPaper(g, New RectangleF(x, 38, paperSize.Width, paperSize.Height), rotation + If(horizontal, 90, 0), flipped)
      End Sub

      Private Function Select0(index As Integer, ParamArray values As Single()) As Single
         ' The index is zero-based; position is always 0 to 2 here, so it stays within the three
         ' values.
         Return values(index)
      End Function

      ''' <summary>
      ''' Blatt mit Kopfzeile ("A") in der angegebenen Drehung; die Rückseite ist grau ohne Schrift.
      ''' </summary>
      Private Sub DrawPaper(g As Graphics, paper As RectangleF, rotation As Integer, backSide As Boolean)
         g.FillRectangle(If(backSide, Brushes.LightGray, Brushes.White), paper)
         g.DrawRectangle(Pens.Black, paper.X, paper.Y, paper.Width, paper.Height)
         ' The back side is drawn without rotation.
         If backSide Then
            Using dash As New Pen(Color.Gray) With {.DashStyle = DashStyle.Dash}
               g.DrawLine(dash, paper.Left, paper.Top, paper.Right, paper.Bottom)
               g.DrawLine(dash, paper.Right, paper.Top, paper.Left, paper.Bottom)
            End Using
            Return
         End If
         ' Saving and restoring the state keeps the translation and rotation from affecting later
         ' drawing on the same Graphics.
         Dim state = g.Save()
         g.TranslateTransform(paper.X + paper.Width / 2, paper.Y + paper.Height / 2)
         ' Callers can pass 360 (270 plus 90 for landscape); Mod 360 turns it into 0.
         g.RotateTransform(rotation Mod 360)
         Dim w = If(rotation Mod 180 = 0, paper.Width, paper.Height)
         ' At 90 or 270 degrees width and height swap, so the rotated frame still covers the
         ' sheet. For example, a 66 by 99 sheet at 90 degrees gives w 99 and h 66.
         Dim h = If(rotation Mod 180 = 0, paper.Height, paper.Width)
         ' The font is at least 8 px, otherwise a quarter of the frame height.
         Using f As New Font("Arial", Math.Max(8.0F, h / 4), FontStyle.Bold, GraphicsUnit.Pixel)
            g.DrawString("A", f, Brushes.Black, -w / 2 + 3, -h / 2 + 1)
         End Using
         For i = 1 To 4
            ' The text lines sit at 47, 59, 71 and 83 percent of the frame height, below the
            ' letter.
            Dim y = -h / 2 + h * (0.35F + i * 0.12F)
            g.DrawLine(Pens.Gray, -w / 2 + 4, y, w / 2 - 4, y)
         Next
         g.Restore(state)
      End Sub
   End Module
End Namespace
