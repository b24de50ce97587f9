' Draws an image scaled into a destination rectangle, keeping a few pre-scaled copies so that
' strong downscaling does not resample the full image on every paint. Assigning Image converts it
' to the working pixel format at 220 dpi when needed and empties the cache. RenderImage clips the
' target to the visible area and asks GetImage for a bitmap suited to the full target size.
' GetImage returns the original, a cached copy or a new one from GenerateCacheImage, after which
' FlushCache evicts the oldest entries. Enums and interfaces for the workspace's objects follow.
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Partial Public Class AppWorkspace
    Inherits ScrollableControl

    Partial Public Class TurboImageRenderer
        Implements IDisposable

        ''' <summary>
        ''' Size-ratio threshold: GetImage looks for or makes a smaller copy only above it, and
        ''' reuses a cached copy only below it. A 4400-pixel original shown at 800 pixels has ratio
        ''' 5.5, so a copy is used.
        ''' </summary>
        Const GenerateCacheSizeDiffSchwelle As Single = 2.2F

        ''' <summary>
        ''' Holds only bitmaps made by GenerateCacheImage, least recently used first, and FlushCache
        ''' evicts from index 0. The original pair is never stored here, so ClearCache never
        ''' disposes it.
        ''' </summary>
        Private ReadOnly _ImageCache As New List(Of ImgPair)
        Private UsedImageFormat As PixelFormat = Imaging.PixelFormat.Format24bppRgb

        ''' <summary>
        ''' The getter may return a converted copy rather than the assigned object. Every
        ''' assignment, even Nothing or one that throws, ends by discarding all cached copies.
        ''' </summary>
        Public Property Image As Image
            Get
                Return _Image
            End Get
            Set
                Try
                    If Value Is Nothing Then
                        _Image = Nothing
                        _OriginalImgPair = Nothing
                    Else
                        Try
                            ' Conversion is skipped only for an image already in the working
                            ' format at exactly 220 dpi on both axes; anything else is redrawn
                            ' into a bitmap the renderer owns.
                            If Value.PixelFormat <> UsedImageFormat OrElse Value.HorizontalResolution <> 220 OrElse
                                    Value.VerticalResolution <> 220 Then
                                Dim img As New Bitmap(Value.Width, Value.Height, UsedImageFormat)
                                img.SetResolution(220, 220)
                                Using g = Graphics.FromImage(img)
                                    g.InterpolationMode = InterpolationMode.Low
                                    ' Without alpha support the bitmap is filled white first, so
                                    ' transparent areas of the source end up over white.
                                    If SupportAlphaImage = False Then g.Clear(Color.White)
                                    g.DrawImage(Value, 0, 0, Value.Width, Value.Height)
                                End Using
                                ' Only a renderer-owned previous original (CopyCount 1) is
                                ' disposed, and not when the caller hands that same object back
                                ' in.
                                If _OriginalImgPair IsNot Nothing AndAlso _OriginalImgPair.CopyCount = 1 AndAlso
                                        _OriginalImgPair.Image IsNot Value Then _OriginalImgPair.Image.Dispose()
                                _OriginalImgPair = New ImgPair(img, 1)
                                _Image = img
                            Else
                                ' CopyCount 0 marks the caller's own image, which Dispose leaves
                                ' undisposed.
                                _Image = Value
                                _OriginalImgPair = New ImgPair(Value, 0)
                            End If
                        Catch ex As OutOfMemoryException
                            Throw New OutOfMemoryException(
                                $"Bild konnte in der Größe {Value.Size.ToString} nicht verarbeitet werden; es ist zu groß. Pixelformat: {Value.PixelFormat.ToString}",
                                ex)
                        Catch ex As Exception
                            Throw New Exception(
                                $"Bild konnte in der Größe {Value.Size.ToString} nicht verarbeitet werden; es ist zu groß. Pixelformat: {Value.PixelFormat.ToString}",
                                ex)
                        End Try
                    End If
                Finally
                    ClearCache()
                End Try
            End Set
        End Property

        Protected ReadOnly Property OriginalImgPair As ImgPair
            Get
                Return _OriginalImgPair
            End Get
        End Property


        Private ReadOnly Property ImageCache As List(Of ImgPair)
            Get
                Return _ImageCache
            End Get
        End Property

        ''' <summary>
        ''' True only while the working format is Format32bppArgb. The format is applied when an
        ''' image is assigned, so it can be changed only while Image is Nothing.
        ''' </summary>
        Public Property SupportAlphaImage As Boolean
            Get
                Return UsedImageFormat = PixelFormat.Format32bppArgb
            End Get
            Set(value As Boolean)
                If Image IsNot Nothing Then Throw New InvalidOperationException("Der Wert kann nur vor dem Festlegen des Bildes verändert werden")
                UsedImageFormat = CType(If(value, &H26200A, &H21808), PixelFormat)
            End Set
        End Property

        Private ReadOnly Property MaxCacheItems As UInteger
            Get
                Return 4
            End Get
        End Property

        Public Sub New(Optional image As Image = Nothing)
            Me.Image = image
        End Sub

        ''' <summary>
        ''' Draws only the part of destRect inside the visible clip. The caller's interpolation mode
        ''' is restored in Finally even when drawing fails.
        ''' </summary>
        Public Sub RenderImage(g As Graphics, destRect As RectangleF)
            If Image IsNot Nothing Then
                Dim imgInterpolationMode = g.InterpolationMode
                Try
                    g.InterpolationMode = InterpolationMode.Low

                    Dim g_VisibleClipBounds = g.VisibleClipBounds
                    Dim mydestRect = destRect
                    mydestRect.Intersect(g_VisibleClipBounds)

                    If mydestRect <> RectangleF.Empty Then
                        ' The unclipped size is requested so that the same zoom asks for the same
                        ' size while scrolling, which lets GetImage find its exact-size cache
                        ' entries.
                        Dim desired_size As New Size(CInt(destRect.Width), CInt(destRect.Height))
                        Dim img = GetImage(desired_size)
                        ' Maps the visible part into source pixels by the image-to-target scale.
                        ' Example: destRect X 100, width 400, image width 200, visible X 200,
                        ' width 100: source X = 200/400 × 100 = 50, width 50.
                        Dim sourceRect As New RectangleF(img.Width / destRect.Width * (mydestRect.X - destRect.X),
                                img.Height / destRect.Height * (mydestRect.Y - destRect.Y),
                                img.Width / destRect.Width * mydestRect.Width,
                                img.Height / destRect.Height * mydestRect.Height)
                        g.DrawImage(img, mydestRect, sourceRect, GraphicsUnit.Pixel)
                    End If
                Catch ex As Exception

                Finally
                    g.InterpolationMode = imgInterpolationMode
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Draws a new copy at exactly size from the original or from a cached copy that still
        ''' covers size. It appends the copy as most recent and flushes the cache. The copy's
        ''' CopyCount is its source's plus one, e.g. 2 when drawn from a converted original.
        ''' </summary>
        Public Function GenerateCacheImage(size As Size) As ImgPair
            Dim useImgPair = OriginalImgPair
            For i = ImageCache.Count - 1 To 0 Step -1
                Dim act = ImageCache(i)

                ' Each candidate is compared with the current choice, so the scan narrows to ever
                ' smaller sources that still cover size. Copies with CopyCount 4 or more are never
                ' used as sources, which limits chains of resampling from resampled copies.
                If act.CopyCount < 4 AndAlso
                        act.Image.Width < useImgPair.Image.Width AndAlso
                        act.Image.Width >= size.Width AndAlso
                        act.Image.Height < useImgPair.Image.Height AndAlso
                        act.Image.Height >= size.Height Then
                    useImgPair = act
                End If
            Next

            ' The chosen source is moved to the end so that the following FlushCache keeps it. The
            ' Count - 1 index is read only when the source came from the cache, so the list is not
            ' empty there.
            If useImgPair IsNot OriginalImgPair AndAlso ImageCache(ImageCache.Count - 1) IsNot useImgPair Then
                ImageCache.Remove(useImgPair)
                ImageCache.Add(useImgPair)
            End If

            Dim img As New Bitmap(size.Width, size.Height, UsedImageFormat)
            Using g = Graphics.FromImage(img)
                g.InterpolationMode = InterpolationMode.Low
                g.DrawImage(useImgPair.Image, New Rectangle(0, 0, size.Width, size.Height),
                            New Rectangle(0, 0, useImgPair.Image.Width, useImgPair.Image.Height), GraphicsUnit.Pixel)
            End Using
            Dim result = New ImgPair(img, useImgPair.CopyCount + 1)

            ImageCache.Add(result)
            FlushCache()
            Return result
        End Function

        ''' <summary>
        ''' Returns the original when its size ratio to the request is at most the threshold, or
        ''' when the sizes differ by no more than PeanutAbsDelta pixels. Otherwise an exact-size
        ''' cached copy is returned and marked most recent. Failing that, the closest copy under the
        ''' threshold becomes the candidate.
        ''' </summary>
        Private Function GetImage(size As Size) As Image
            If Image Is Nothing Then Return Nothing
            Dim useImgPair = OriginalImgPair
            Dim deltafaktor = GetDeltaFactor(size, useImgPair.Image.Size)
            Dim isPeanutDelta = GetIsPeanutDelta(size, useImgPair.Image.Size)

            If deltafaktor > GenerateCacheSizeDiffSchwelle And isPeanutDelta = False Then
                'Cache produzieren
                'existiert bereits ein Cache?
                For i = ImageCache.Count - 1 To 0 Step -1
                    Dim act = ImageCache(i)
                    If act.Image.Size = size Then
                        'Perfekter Treffer
                        If i < ImageCache.Count - 1 Then
                            ImageCache.RemoveAt(i)
                            ImageCache.Add(act)
                        End If
                        Return act.Image
                    End If
                    ' Example: an original side of 4400 and a request of 800 give 5.5. A cached
                    ' 1600 × 1200 copy gives 2.0, which is below both 5.5 and 2.2, so it becomes
                    ' the candidate and deltafaktor drops to 2.0.
                    Dim deltafaktoract = GetDeltaFactor(act.Image.Size, size)
                    If deltafaktoract < deltafaktor AndAlso deltafaktoract < GenerateCacheSizeDiffSchwelle Then
                        useImgPair = act
                        deltafaktor = deltafaktoract
                    End If
                Next

                ' Only a request smaller than the original on both axes uses a copy; any other
                ' size draws the original, scaled up if needed.
                If size.Width < Image.Size.Width AndAlso size.Height < Image.Size.Height Then
                    isPeanutDelta = GetIsPeanutDelta(size, useImgPair.Image.Size)
                    ' A new copy is made only if no cached copy came under the threshold and the
                    ' request is not within PeanutAbsDelta of the candidate. In the example above
                    ' the 1600-pixel copy is returned and keeps its place in the eviction order.
                    If deltafaktor >= GenerateCacheSizeDiffSchwelle And isPeanutDelta = False Then
                        Return GenerateCacheImage(size).Image
                    Else
                        Return useImgPair.Image
                    End If
                Else
                    Return Image
                End If
            Else
                Return Image
            End If
        End Function

        ''' <summary>
        ''' Compares only the larger side of each size and returns larger ÷ smaller, so the result
        ''' is at least 1 and ignores aspect ratio. Example: 800 × 600 against 4400 × 3300 gives
        ''' 5.5. A 0 × 0 size against a non-empty one gives infinity.
        ''' </summary>
        Private Shared Function GetDeltaFactor(desired As Size, actual As Size) As Single
            Dim desiredmax = Math.Max(desired.Width, desired.Height)
            Dim actmax = Math.Max(actual.Width, actual.Height)
            Return CSng(Math.Max(desiredmax, actmax) / Math.Min(desiredmax, actmax))
        End Function

        ''' <summary>
        ''' True when neither width nor height differs by more than PeanutAbsDelta pixels, so
        ''' near-equal sizes are drawn from the existing image instead of a new copy.
        ''' </summary>
        Private Shared Function GetIsPeanutDelta(desired As Size, actual As Size) As Boolean
            Dim deltaPx = Math.Max(Math.Abs(desired.Width - actual.Width), Math.Abs(desired.Height - actual.Height))
            Return deltaPx <= PeanutAbsDelta
        End Function

        ''' <summary>
        ''' Disposes and removes entries from the least recently used end until at most
        ''' MaxCacheItems remain.
        ''' </summary>
        Private Sub FlushCache()
            Do While ImageCache.Count > MaxCacheItems
                ImageCache(0).Image.Dispose()
                ImageCache.RemoveAt(0)
            Loop
        End Sub

#Region "IDisposable Support"

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Cached copies are disposed here, and the original pair too when it is a
                    ' converted bitmap owned by this renderer. A caller's image is left alone.
                    ClearCache()
                    If _OriginalImgPair IsNot Nothing AndAlso _OriginalImgPair.CopyCount = 1 Then _OriginalImgPair.Image.Dispose()
                End If

            End If
            Me.disposedValue = True
        End Sub

        ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private Sub ClearCache()
            For Each p In ImageCache
                p.Image.Dispose()
            Next
            ImageCache.Clear()
        End Sub


#End Region

        ''' <summary>
        ''' CopyCount is 0 for a caller's image used directly, 1 for a conversion made by the
        ''' renderer, and the source's count plus one for each cached copy.
        ''' </summary>
        <Diagnostics.DebuggerDisplay("ImgPair Size={GetDebuggerSize}; CopyCount={CopyCount}")>
        Public Class ImgPair
            Inherits EventArgs
            Public ReadOnly Property CopyCount As Integer
            Public ReadOnly Property Image As Image

            Public Sub New(Image As Image, CopyCount As Integer)
                If Image Is Nothing Then Throw New ArgumentException("Image")
                _Image = Image
                _CopyCount = CopyCount
            End Sub

            Private Function GetDebuggerSize() As String
                Return Image.Size.ToString
            End Function
        End Class

    End Class


#Region "Grabs und Action"
    ''' <summary>
    ''' CustomAction1 to CustomAction4 are pinned to 13 to 16, right after EndPoint's implicit 12.
    ''' Inserting a member above EndPoint would make an implicit value collide with CustomAction1.
    ''' </summary>
    Public Enum Action
        None
        ResizeTopAll
        ResizeTopLine
        ResizeRightAll
        ResizeRightLine
        ResizeBottomAll
        ResizeBottomLine
        ResizeLeftAll
        ResizeLeftLine
        Rotate
        MoveAll
        StartPoint
        EndPoint
        'frei zu definierende Actions
        CustomAction1 = 13
        CustomAction2 = 14
        CustomAction3 = 15
        CustomAction4 = 16

    End Enum
#End Region

    Public Enum CollisionBehaviors As Integer
        Demarcation
        LeaveCanvas
        AutoExpand
    End Enum

    ''' <summary>Prioritäten zum Anzeigen des Mauszeigers </summary>
    Public Enum CursorPriority As Integer
        Lowest
        Low
        Middle
        High
    End Enum

    Public Enum DrawPriority As Integer
        BeforeLevel1
        Level1
        AfterLevel1
        BeforeLevel2
        Level2
        AfterLevel2
        BeforeLevel3
        Level3
        AfterLevel3
        BeforeLevel4
        Level4
        AfterLevel4
    End Enum

    ''' <summary>
    ''' Extensions.Clone saves an item with SaveToXml, creates a new instance of its runtime type
    ''' through the parameterless constructor and calls LoadFromXml. The two methods must therefore
    ''' round-trip all the state a copy needs.
    ''' </summary>
    Public Interface ILoadSaveableItem
        Inherits ISelectableObject

        Sub LoadFromXml(Source As SerXMLFileFormat)
        Sub SaveToXml(Target As SerXMLFileFormat)

    End Interface

    ''' <summary>
    ''' Every selectable object is IDisposable. Besides its geometry and selection state, it takes
    ''' input, drag, message, scaling and rendering callbacks through the Object_ members, and it
    ''' reports an action and a cursor for a mouse position.
    ''' </summary>
    Public Interface ISelectableObject


        Inherits IDisposable

        Property Owner As AppWorkspacePage
        ReadOnly Property DrawRect As RedrawRect
        Property RotatePoint As PointF
        Property Angle As Single
        ReadOnly Property ImpulsRedraw As Boolean
        Property DrawLevel As DrawPriority
        Property Selected As Boolean


        ''' <summary>Reagiert auf Veränderungen an einer <see cref="Pages"/>. Damit können Objekte in größeren Pages untergebracht (oder verschoben) werden </summary>
        ''' <param name="sender">die Workspace die dieses Objekt enthält</param>
        Sub Object_AppWorkspaceChanged(sender As Object, e As AppWorkspacePage.AppWorkspaceChangedEventArgs)

        ''' <summary>Abweichend vom Standard wird das Objekt neu positioniert</summary>
        ''' <param name="sender">die Workspace die dieses Objekt enthält</param>
        ''' <remarks>Das ist im Moment nur nötig, um das Objekt neu zu positionieren </remarks>
        Sub Object_CanvasPositionChanged(sender As Object, e As EventArgs)

        '        Wenn Sie das Contextmenu für vorhandene Objekte steuern möchten, dann
        '        00 In RaiseCreateContextMenu das cMenu erzeugen und selektierte Objekte
        '            auf die Aktion vorbereiten.
        '        01 Ein neues Event (in diesem Fall Obj_ContexMenu) an die Objekte senden,
        '            die dann auf dieses Event reagieren. Das ist ein Zugeständnis des Designs
        '            und nicht unbennding erforderlich
        '        02 in Obj_ContexMenu die Aktion an die Objekte übertragen
        Sub Object_ContexMenu(sender As Object, e As CooperatedContextMenuEventArgs)
        '        1. Prüfung e.action, e.action abhängig behandeln
        '        2. in e.data kann irgendein Objekt hinterlegt werden, z.B. Korrekturfaktoren
        '        3. e.drop auf true setzen, wenn Da tatsächlich gezogen werden soll
        Sub Object_DragOver(sender As Object, e As ObjDragEventArgs)

        Sub Object_DragDrop(sender As Object, e As ObjDragEventArgs)
        Sub Object_KeyDown(sender As Object, e As KeyEventArgs)
        Sub Object_KeyUp(sender As Object, e As KeyEventArgs)
        Sub Object_Message(sender As Object, e As ObjMessageArgs)
        Sub Object_MouseDown(sender As Object, e As CooperatedObjMouseEventArgs)
        Sub Object_MouseMove(sender As Object, e As CooperatedObjMouseEventArgs)
        Sub Object_MouseUp(sender As Object, e As CooperatedObjMouseEventArgs)
        Sub Object_DoubleClick(sender As Object, e As ObjMouseEventArgs)

        Sub Object_MouseWheel(sender As Object, e As ObjMouseEventArgs)
        Sub Object_RubberBand(sender As Object, e As RubberBandEventArgs)
        Sub Object_ScaleFactorChanged(sender As Object, e As EventArgs)

        Function GetAction(e As ObjMouseEventArgs) As SelObjAction
        ''' <summary>Gibt die Cursorart zurück, die an der Position in e erwartet wird. Falls in der Objektfarmung kein Wert vorgeschrieben ist wird <see cref="SelObjCursor.Standard"/> zurückgegeben </summary>
        ''' <param name="e">Das Event erhält die akutelle Mausposition im Objekt, alternativ vorgeschriebene Cursor</param>
        Function GetCursor(e As ObjMouseEventArgs) As SelObjCursor

        Sub RenderObject(e As RenderEventArgs)
        ''' <summary>Zeichnet alles außerhalb des Zeichnungsbereiches </summary>
        Sub RenderSurroundingGrabStrip(e As RenderEventArgs)
        ''' <summary>Zeichnet den Selektierbaren Griff</summary>
        Sub RenderGrabBox(e As RenderEventArgs)

    End Interface

    Private Delegate Sub ObjRaiseMethod(obj As ISelectableObject)

    Public Enum RubberBandModie As Integer
        Intersect
        include
    End Enum

    Public Enum ViewAlign As Integer
        Top
        Middle
        Bottom
        [Default]
    End Enum

End Class
