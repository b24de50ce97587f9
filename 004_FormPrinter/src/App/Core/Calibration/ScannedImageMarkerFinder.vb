' Finds dark, filled, roughly round spots of the small marker size in a scan. The first
' FindMarkers converts an expected position and the search radius from hundredths of an inch to
' pixels using the bitmap's resolution, then delegates to the second. The second copies the
' clipped window into its own bitmap, binarizes it, labels connected dark areas with FindDarkAreas
' and filters them by edge contact, size and fill ratio. The centroids that survive are turned
' back into hundredths of an inch in source coordinates. An empty result means nothing matched.
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.AutoRecognition

Namespace App.Core.Calibration
  ''' <summary>
  ''' Sucht die schwarzen Markerpunkte des Kalibrierungsblattes in einem Scan: der Suchbereich wird
  ''' in Graustufen gewandelt, mit dem optimalen Schwellwert binarisiert (ImgAnalyse), in
  ''' zusammenhängende dunkle Flächen zerlegt, und jede gefüllte, annähernd runde Fläche in der
  ''' Größe des kleinen Markerkreises zählt als Marker (Mittelpunkt = Schwerpunkt).
  ''' </summary>
  Public Class ScannedImageMarkerFinder
    Implements IMarkerFinder

    Private ReadOnly properties As ScanCalibrationProperties

    Public Sub New()
      Me.New(New ScanCalibrationProperties())
    End Sub

    Public Sub New(properties As ScanCalibrationProperties)
      Me.properties = properties
    End Sub

    Public Function FindMarkers(source As Bitmap, expectedCenter As UPointF) As MarkerFinderResult Implements IMarkerFinder.FindMarkers
      Dim centerPx = ToPixel(source, expectedCenter)
      ' A radius of 78.74 at 300 dpi gives CInt(236.2) = 236 pixels, so the window is 472 pixels
      ' each way.
      Dim radiusX = CInt(properties.SearchRadius * source.HorizontalResolution / 100)
      Dim radiusY = CInt(properties.SearchRadius * source.VerticalResolution / 100)
      Dim searchRect = New Rectangle(CInt(centerPx.X) - radiusX, CInt(centerPx.Y) - radiusY, 2 * radiusX, 2 * radiusY)
      Return FindMarkers(source, searchRect)
    End Function

    Public Function FindMarkers(source As Bitmap, searchRect As Rectangle) As MarkerFinderResult Implements IMarkerFinder.FindMarkers
      ' Clipping keeps the copy inside the source. A window that lies wholly outside ends up with
      ' no area and returns an empty result.
      searchRect.Intersect(New Rectangle(Point.Empty, source.Size))
      Dim result = New MarkerFinderResult()
      If searchRect.Width <= 0 OrElse searchRect.Height <= 0 Then Return result

      Dim swData As Byte(,)
      ' Copying into a fresh 24-bit bitmap hands ImgAnalyse one fixed pixel format, whatever the
      ' source uses.
      Using part = New Bitmap(searchRect.Width, searchRect.Height, Imaging.PixelFormat.Format24bppRgb)
        Using g = Graphics.FromImage(part)
          g.Clear(Color.White)
          g.DrawImage(source, New Rectangle(0, 0, searchRect.Width, searchRect.Height), searchRect, GraphicsUnit.Pixel)
        End Using
        swData = ImgAnalyse.TransformToSwData(part)
      End Using

      Dim threshold As Byte, contrast As Byte
      ' The threshold comes only from this window's grey values, so each search adapts to its own
      ' region of the scan.
      ImgAnalyse.OptimalThreshold(swData, threshold, contrast)
      ' True = hell
      Dim light = ImgAnalyse.Binarization(swData, threshold)

      ' This is the expected dot size in pixels. A size of 5.906 at 300 dpi is about 17.72 px, so
      ' blobs between 8.86 and 28.35 px pass the size check.
      Dim expectedW = properties.SmallElipseSize.Width * source.HorizontalResolution / 100
      Dim expectedH = properties.SmallElipseSize.Height * source.VerticalResolution / 100

      For Each blob In FindDarkAreas(light)
        ' Flächen am Rand des Suchbereichs sind abgeschnitten und zählen nicht
        If blob.Bounds.Left = 0 OrElse blob.Bounds.Top = 0 OrElse blob.Bounds.Right >= searchRect.Width OrElse blob.Bounds.Bottom >= searchRect.Height Then Continue For
        If Not (blob.Bounds.Width / expectedW).IsBetween(0.5, 1.6) OrElse Not (blob.Bounds.Height / expectedH).IsBetween(0.5, 1.6) Then Continue For
        ' gefüllter Kreis: ca. Pi/4 der umschließenden Fläche; Ringe und Linien liegen deutlich darunter
        If blob.PixelCount / (blob.Bounds.Width * blob.Bounds.Height) < 0.55 Then Continue For
        ' The mean pixel index plus 0.5 gives the pixel centre, and the window offset moves it
        ' into source pixels. A mean X of 8.0 in a window starting at 500 gives 508.5.
        Dim centerPx = New PointF(CSng(blob.SumX / blob.PixelCount + searchRect.Left + 0.5), CSng(blob.SumY / blob.PixelCount + searchRect.Top + 0.5))
        ' At 300 dpi, 508.5 px becomes 169.5 hundredths of an inch.
        result.BlackMarkers.Add(New UPointF(centerPx.X * 100 / source.HorizontalResolution, centerPx.Y * 100 / source.VerticalResolution))
      Next
      Return result
    End Function

    Private Shared Function ToPixel(source As Bitmap, pos As UPointF) As PointF
      Return New PointF(pos.X * source.HorizontalResolution / 100, pos.Y * source.VerticalResolution / 100)
    End Function

    Private Class DarkArea
      Public PixelCount As Integer
      Public SumX As Double
      Public SumY As Double
      Public Bounds As Rectangle
    End Class

    ''' <summary>
    ''' Zusammenhängende dunkle Flächen (4er-Nachbarschaft).
    ''' </summary>
    Private Shared Function FindDarkAreas(light As Boolean(,)) As List(Of DarkArea)
      ' The light array is read as rows by columns, so dimension 0 is the height.
      Dim h = light.GetLength(0), w = light.GetLength(1)
      Dim visited = New Boolean(h - 1, w - 1) {}
      Dim result = New List(Of DarkArea)
      Dim stack = New Stack(Of Point)
      For y = 0 To h - 1
        For x = 0 To w - 1
          ' Each dark pixel not yet visited starts a new area. Pixels are marked when pushed
          ' rather than when popped, so each one enters the stack once.
          If light(y, x) OrElse visited(y, x) Then Continue For
          Dim area = New DarkArea()
          Dim left = x, top = y, right = x, bottom = y
          visited(y, x) = True
          stack.Push(New Point(x, y))
          ' An explicit stack means the size of a dark region does not depend on recursion depth.
          While stack.Count > 0
            Dim p = stack.Pop()
            area.PixelCount += 1
            area.SumX += p.X
            area.SumY += p.Y
            left = Math.Min(left, p.X) : right = Math.Max(right, p.X)
            top = Math.Min(top, p.Y) : bottom = Math.Max(bottom, p.Y)
            ' Only the four direct neighbours are checked, so pixels touching only diagonally end
            ' up in separate areas.
            For Each n In {New Point(p.X - 1, p.Y), New Point(p.X + 1, p.Y), New Point(p.X, p.Y - 1), New Point(p.X, p.Y + 1)}
              If n.X >= 0 AndAlso n.Y >= 0 AndAlso n.X < w AndAlso n.Y < h AndAlso Not light(n.Y, n.X) AndAlso Not visited(n.Y, n.X) Then
                visited(n.Y, n.X) = True
                stack.Push(n)
              End If
            Next
          End While
          ' The +1 makes the bounds exclusive. A single pixel at (3, 4) gives a 1 by 1 rectangle.
          area.Bounds = Rectangle.FromLTRB(left, top, right + 1, bottom + 1)
          result.Add(area)
        Next
      Next
      Return result
    End Function
  End Class
End Namespace
