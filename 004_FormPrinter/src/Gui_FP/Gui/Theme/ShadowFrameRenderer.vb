Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Gui_FP.Gui.Theme
  ''' <summary>
  ''' "Shadow frame" style renderer to paint a image with a shadow around. A variant of a Vista style shadow border around.
  ''' </summary>
  ''' <remarks>
  ''' <para>This class could be used for example in some advanced graphic apps (such like a paint application). Or just for simple image viewer.</para>
  ''' <para>Current implentation allows to display a figure or a sprite without "zoom fit to window" by upscaling a small sprite - we're keeping sprite's sizes, and in the mean time decorating it with a border that follows the window's bounds.
  ''' </para>
  ''' <para>Example of use:</para>
  ''' <para>Imports FormPrinter.Gui_FP.Gui.Theme</para>
  ''' <para>Partial Public Class ShadowFrameControl</para>
  ''' <para>    Inherits Control</para>
  ''' <para>    Dim shadowFrameRenderer As New ShadowFrameRenderer ' shadow frame renderer</para>
  ''' <para>    Private currentInnerImage As Image ' the image we want to paint</para>
  ''' <para>    'Draws the shadow frame as background, and also draws the image.
  ''' Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)</para>
  ''' <para>        If currentInnerImage Is Nothing Then Return '  Return</para>
  ''' <para>        shadowFrameRenderer.RenderShadowFrame(e.Graphics, shadowFrameRenderer.GetZoomInnerPictureRectF(ClientRectangle, CurrentInnerImage.Size)) ' render shadow</para>
  ''' <para>    End Sub</para>
  ''' </remarks>
  Public Class ShadowFrameRenderer
    Implements IDisposable
    ''' <summary>
    ''' Padding order is Left, Top, Right, Bottom. The thickness sets each strip's width in pixels.
    ''' </summary>
    Private ReadOnly _shadowThickness As New Padding(6, 6, 8, 8)
    ''' <summary>
    ''' The peak shadow alpha per side. Each value must stay within 0 to 255, or Color.FromArgb
    ''' throws while a strip is painted.
    ''' </summary>
    Private ReadOnly _alphaStart As New Padding(50, 50, 165, 165)
    ''' <summary>
    ''' Insets each strip from the corners of the render rectangle along its length.
    ''' </summary>
    Private ReadOnly _shadowMargins As New Padding(4, 4, 3, 3)
    Private ReadOnly _shadowColor As Color = Color.FromArgb(30, 48, 71)

    ' Holds the cached value for shadow sripe
    Private _ShadowStripCache As Image() = New Image(3) {}
    ''' <summary>
    ''' Empty until the first render. It is keyed on the inner picture size only.
    ''' </summary>
    Private Property CachedStripSize As SizeF = SizeF.Empty

    Private ReadOnly Property ShadowStripCache As Image()
      Get
        Return _ShadowStripCache
      End Get
    End Property

    ' Public ctor
#Region "#Contructors : default and custom params constructors for this class"
    Public Sub New()
    End Sub

    Public Sub New(ByVal shadowThickness As Padding)
      _shadowThickness = shadowThickness
    End Sub

    ''' <param name="shadowColor">Default color is a dark blue.</param>
    Public Sub New(ByVal shadowThickness As Padding, ByVal alphaStart As Padding, ByVal shadowMargin As Padding, Optional ByVal shadowColor As Color = Nothing)
      _shadowThickness = shadowThickness
      _alphaStart = alphaStart
      _shadowMargins = shadowMargin
      ' Color.Empty, the value of an omitted argument, keeps the dark blue default.
      If Not shadowColor = Color.Empty Then _shadowColor = shadowColor
    End Sub
#End Region

    ''' <summary>
    ''' Returns a bitmap containing the shadow, painted in the given shadowColor with an alpha channel fading from alphaMax.
    ''' </summary>
    ''' <param name="clientSize">
    ''' This allows us to dynamically change the size, and paint the window according to its sizes.
    ''' It means, we can just dynamically re-paint the shadow if window was extended or cut, or simply re-painted.
    ''' </param>
    ''' <param name="rotateFlip">How to render the shadow strip (you need to specify how to treat a strip of image  (rotate, flip, and so on)</param>
    Protected Function GetShadowStrip(ByVal alphaMax As Integer, ByRef shadowColor As Color, ByVal clientSize As Size, rotateFlip As RotateFlipType, Optional ByVal paintAusstieg As Boolean = True) As Image
      Dim i, ii, a As Integer
      Dim delta As Single
      ' The alpha lost per column. With alphaMax 50 and width 6, delta is about 8.33, so columns
      ' fade from 50 down to 0. A width of 0 gives no usable ramp.
      delta = alphaMax / clientSize.Width

      '# the main starting of the shadow line
      Dim objBitmap As New Bitmap(clientSize.Width, clientSize.Height, PixelFormat.Format32bppArgb)
      Dim g As Graphics = Graphics.FromImage(objBitmap)
      Try
        '# Painting the shadow with alpha blending...

        'create horizontal gradient shade
        i = 0
        ii = 0
        ' Walks from the right edge leftwards, so the right side is darkest and the strip is
        ' painted vertical.
        For x As Integer = clientSize.Width To 0 Step -1
          For y As Integer = 0 To clientSize.Width
            ' The top corner square fades in downward. For column alpha 50 at ii 3 of 6, a is 25.
            a = (alphaMax - delta * i) * (ii / clientSize.Width)
            If a > (alphaMax - delta * i) Then a = (alphaMax - delta * i)
            Using myBrush As New SolidBrush(Color.FromArgb(a, shadowColor))
              g.FillRectangle(myBrush, x, y, 1, 1)
            End Using
            ii += 1
          Next
          ii = 0
          i += 1
        Next

        i = 0
        For x As Integer = clientSize.Width To 0 Step -1
          ' The middle run gets the full column alpha, between the two corner squares.
          Using objPen As New Pen(Color.FromArgb(CInt((alphaMax - delta * i)), shadowColor))
            g.DrawLine(objPen, x, clientSize.Width + 1, x, clientSize.Height - clientSize.Width - 1)
          End Using
          i += 1
        Next

        ' The bottom strip passes False, so its far end keeps the full column alpha instead of
        ' fading out.
        If paintAusstieg Then
          'create ausstieg.. bottom right
          i = 0
          ii = 0
          For x As Integer = clientSize.Width To 0 Step -1
            For y As Integer = clientSize.Height - clientSize.Width To clientSize.Height
              a = (alphaMax - delta * i) * (1 - ii / clientSize.Width)
              If a > (alphaMax - delta * i) Then a = (alphaMax - delta * i)
              Using myBrush As New SolidBrush(Color.FromArgb(a, shadowColor))
                g.FillRectangle(myBrush, x, y, 1, 1)
              End Using
              ii += 1
            Next
            ii = 0
            i += 1
          Next
        End If
      Finally
        ' Frees the Graphics even when Color.FromArgb throws on an alpha outside 0 to 255.
        If g IsNot Nothing Then
          g.Dispose()
        End If
      End Try
      ' Turns the vertical strip so its dark edge faces the picture. Rotate90 puts that edge at
      ' the bottom for the top strip, Rotate270 at the top for the bottom strip, and FlipX at the
      ' left for the right strip.
      objBitmap.RotateFlip(rotateFlip)
      Return objBitmap
    End Function

    Public Function GetLeftShadowStrip(height As Integer) As Image
      ' Builds a new strip that is not cached, so the caller owns it and must dispose it.
      Return GetShadowStrip(_alphaStart.Left, _shadowColor, New Size(_shadowThickness.Left, height - _shadowMargins.Left * 2), RotateFlipType.RotateNoneFlipNone)
    End Function
    ''' <summary>
    ''' Allows to draw a shadow frame to the control using current inner picture's bounds. So, the client rectange will be painted using a vista style shadow frame.
    ''' </summary>
    ''' <param name="g">Graphics to render in</param>
    Public Sub RenderShadowFrame(ByVal g As Graphics, ByVal innerPictureRect As RectangleF)
      ' A failing statement is skipped and the next one runs, so painting does not throw.
      On Error Resume Next

      ' Empty or negative sizes, such as a client smaller than the shadow thickness, draw nothing.
      If innerPictureRect.Width <= 0 OrElse innerPictureRect.Height <= 0 Then Return

      Dim renderRect As RectangleF = GetRenderRect(innerPictureRect)

      ' check if cached stipe is save to use
      If innerPictureRect.Size <> CachedStripSize Then
        ' Disposes the old bitmaps before their slots are overwritten.
        ClearShadowStripCache() ' clear cach
        CachedStripSize = SizeF.Empty

        ' GetShadowStrip takes the color ByRef, so a local copy is passed instead of the field.
        Dim s As Drawing.Color = _shadowColor
        ' Left shadow stripe
        ShadowStripCache(0) = GetShadowStrip(_alphaStart.Left, s, New Size(_shadowThickness.Left, CInt(renderRect.Height - _shadowMargins.Left * 2)), RotateFlipType.RotateNoneFlipNone)

        ' Top shadow stripe
        ShadowStripCache(1) = GetShadowStrip(_alphaStart.Top, s, New Size(_shadowThickness.Top, CInt(renderRect.Width - _shadowMargins.Top * 2)), RotateFlipType.Rotate90FlipNone)

        ' Right shadow stripe
        ShadowStripCache(2) = GetShadowStrip(_alphaStart.Right, s, New Size(_shadowThickness.Right, CInt(renderRect.Height - _shadowMargins.Right * 2 + 1)), RotateFlipType.RotateNoneFlipX)

        ' Bottom shadow stripe
        ShadowStripCache(3) = GetShadowStrip(_alphaStart.Bottom, s, New Size(_shadowThickness.Bottom, CInt(renderRect.Width - _shadowMargins.Bottom * 2 + 2)), RotateFlipType.Rotate270FlipNone, False)


        ' Set only after all four strips are rebuilt.
        If Array.IndexOf(ShadowStripCache, Nothing) < 0 Then CachedStripSize = innerPictureRect.Size
      End If


      ' render images
      g.DrawImage(ShadowStripCache(0), renderRect.Left, renderRect.Top + _shadowMargins.Left, ShadowStripCache(0).Width, ShadowStripCache(0).Height) ' left stripe

      g.DrawImage(ShadowStripCache(1), renderRect.Left + _shadowMargins.Top, renderRect.Top, ShadowStripCache(1).Width, ShadowStripCache(1).Height) ' top stripe

      ' The right and bottom strips start at the picture's edge and fill the Right and Bottom
      ' thickness bands.
      g.DrawImage(ShadowStripCache(2), innerPictureRect.Right, renderRect.Top + _shadowMargins.Right, ShadowStripCache(2).Width, ShadowStripCache(2).Height) ' right stripe

      g.DrawImage(ShadowStripCache(3), renderRect.Left + _shadowMargins.Top, innerPictureRect.Bottom, ShadowStripCache(3).Width, ShadowStripCache(3).Height) ' bottom stripe
    End Sub
    ''' <summary>
    ''' Creates a bitmap containing the client's picture zoomed
    ''' "fit window style" and with a Vista-like shadow around.
    ''' </summary>
    ''' <remarks>
    ''' <para>The resulting bitmap will have a size = zoomed innerPictureSize + shadowThickness.</para>
    ''' <para>This method is used to create a screenshot of a shadow-framed zoomed picture.</para>
    ''' <para>Creates a Bitmap, renders the shadow frame, then draws in the image, and returns the resulting Bitmap
    ''' with the shadow framed based on current innerPicture's rectangle.</para>
    ''' </remarks>
    Public Function RenderImageWithShadow(ByVal clientSize As Size, ByVal innerPicture As Image) As Image
      ' With no picture there is nothing to frame, so no bitmap is made.
      If innerPicture Is Nothing Then Return Nothing
      Dim zoomInnerPictureRect = GetZoomInnerPictureRect(clientSize, innerPicture.Size)
      ' A 200x150 client with a 100x100 picture gives a usable area of 186x136, a zoom of 1.36, an
      ' inner rect of 136x136 at (6,6), and an image of 150x150.
      Dim imageSize = Size.Truncate(GetRenderRect(zoomInnerPictureRect).Size)
      Dim image As New Bitmap(imageSize.Width, imageSize.Height)

      Using g As Graphics = Graphics.FromImage(image)
        ' The shadow goes first and the picture is drawn over it.
        RenderShadowFrame(g, zoomInnerPictureRect)
        g.DrawImage(innerPicture, zoomInnerPictureRect)
      End Using
      ' The caller owns the returned bitmap.
      Return image
    End Function

    ''' <summary>
    ''' Returns a rectangular area adjusted for current shadow frame bounds.
    ''' </summary>
    Public Function GetRenderRect(ByVal innerPictureRect As RectangleF) As RectangleF
      Return New RectangleF(
          innerPictureRect.Left - _shadowThickness.Left,
          innerPictureRect.Top - _shadowThickness.Top,
          innerPictureRect.Width + _shadowThickness.Horizontal,
          innerPictureRect.Height + _shadowThickness.Vertical
      )
    End Function

    ''' <summary>
    ''' Returns a new rectangle that can be used to draw an inner picture scaled to current window (by
    ''' converting the rect given by GetZoomInnerPictureRectF into an integer rectangle).
    ''' </summary>
    Public Function GetZoomInnerPictureRect(ByVal clientSize As SizeF, ByVal innerPictureSize As SizeF) As Rectangle
      Dim rectF = GetZoomInnerPictureRectF(clientSize, innerPictureSize)
      ' The location is rounded up and the size truncated, so (6.2, 6.2, 136.7, 136.7) becomes (7,
      ' 7, 136, 136).
      Return New Rectangle(Point.Ceiling(rectF.Location), Size.Truncate(rectF.Size))
    End Function

    ''' <summary>
    ''' Returns a new rectangle that can be used to draw an inner picture scaled to current window.
    ''' Calls an additional overload in a handy way, that simply wraps the want-to-be-clientRectangle
    ''' into a [floating-point] RectangleF instance and passe it to the other overload, with a
    ''' clientLocation set to Point.Empty.
    ''' </summary>
    Public Function GetZoomInnerPictureRectF(ByVal clientSize As SizeF, ByVal innerPictureSize As SizeF) As RectangleF
      Return GetZoomInnerPictureRectF(New RectangleF(PointF.Empty, clientSize), innerPictureSize)
    End Function

    ''' <summary>
    ''' Returns a new rectangle that can be used to draw an inner picture scaled to current window.
    ''' </summary>
    ''' <param name="clientRectangle">Starting client rectangle (for the parent control).
    ''' We're using its size, and location.</param>
    ''' <returns>The RectangleF  floting point values</returns>
    Public Function GetZoomInnerPictureRectF(ByVal clientRectangle As RectangleF, ByVal innerPictureSize As SizeF) As RectangleF
      ' Calculate current inner picture control size, in the middle of our UserControl
      ' Set our window size allowed to display the picture...
      Dim usageSize = New RectangleF(
          clientRectangle.Left + _shadowThickness.Left,
          clientRectangle.Top + _shadowThickness.Top,
          clientRectangle.Width - _shadowThickness.Horizontal,
          clientRectangle.Height - _shadowThickness.Vertical
      )
      ' Calculate the zoom factor
      Dim zoomFactor As Single
      ' The smaller ratio makes the picture fit both dimensions with its aspect kept, which also
      ' upscales small pictures. A zero picture width or height gives no finite factor.
      zoomFactor = Math.Min(usageSize.Width / innerPictureSize.Width,
                            usageSize.Height / innerPictureSize.Height)
      ' Calculate the needed zoomed size
      Dim newInnerPictureSizeF = New SizeF(innerPictureSize.Width * zoomFactor,
                                           innerPictureSize.Height * zoomFactor)
      ' Set back the original location of our window
      Return New RectangleF(usageSize.Left, usageSize.Top,
          newInnerPictureSizeF.Width, newInnerPictureSizeF.Height)
    End Function


#Region "Impl. of IDisposable"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' Only the cached strips are released, and later calls do nothing.
      If Not Me.disposedValue Then
        If disposing Then
          ClearShadowStripCache()
        End If
      End If
      Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

    Private Sub ClearShadowStripCache()
      ' Slots stay Nothing until the first render.
      For i As Integer = 0 To Me.ShadowStripCache.Length - 1
        If Me.ShadowStripCache(i) IsNot Nothing Then Me.ShadowStripCache(i).Dispose()
        Me.ShadowStripCache(i) = Nothing
      Next
    End Sub

#End Region

  End Class


End Namespace
