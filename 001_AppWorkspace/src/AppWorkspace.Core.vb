' Hosts a list of pages and shows only the selected one on a scrollable surface scaled by
' ScaleFactor. It routes mouse, keyboard and drag input to that page's objects and provides
' clipboard, context menu and thumbnail services. The page collection reports changes through
' ListChanged, which keeps a valid page selected and forwards PageListChanged. Geometry is built
' in two steps. CanvasRectScaled places the scaled canvas on the virtual surface, centred when the
' view is larger. CanvasTranslationVector subtracts the view point. Together they give
' CanvasOrigin, from which ToControlRect turns unscaled object rectangles into control pixels for
' repainting and scrolling. Painting and thumbnails share RenderCanvasInternal. When
' HandleVisualTasks is off, redraws are queued and thumbnail notices are collected.
Imports System.ComponentModel
Imports UndoRedo

''' <summary>
''' Kern des AppWorkspace: Seiten, Zoom, Sicht (Scrollen), Zeichnen, Maus-/Tastaturweiterleitung
''' an die Objekte, Zwischenablage und Miniaturbilder. Angezeigt wird immer nur die gewählte Seite.
''' Koordinaten: die virtuelle Fläche (skaliert, Ursprung links oben im Scrollbereich) enthält die
''' Leinwand der gewählten Seite mit ihrem CanvasMargin; ViewPointScaled ist die linke obere Ecke
''' der Sicht in dieser Fläche.
''' </summary>
Partial Public Class AppWorkspace
   Inherits ScrollableControl

#Region "Konstruktor"

   Public Sub New()
      SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
               ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
      ' Holds partial redraws requested while HandleVisualTasks is False.
      suspendRedrawQueue = New Queue(Of RedrawRect)
      _SharedMemoryBoard = New Hashtable
      _SelectedObjects = New SelectedSelectableObjectCollection(Me)
      _objectsCanSelect = True
      HandleVisualTasks = True
      AutoScroll = True
      ' Ziel für Drag&Drop (neue Elemente, Dateien, Inhalte der Objekte)
      AllowDrop = True
      ' SetOwner ties the initial collection back to this workspace, and ListChanged keeps
      ' SelectedPage valid as pages come and go.
      _Pages = New PageCollection()
      _Pages.SetOwner(Me)
      AddHandler _Pages.ListChanged, AddressOf Pages_ListChanged
   End Sub

#End Region

#Region "Events"

   Public Event SelectedPageChanged As EventHandler
   Public Event ScaleFactorChanged As EventHandler
   Public Event PageListChanged As EventHandler
   ''' <summary>Zeichnet den Hintergrund um die Leinwand (z.B. Schattenrahmen)</summary>
   Public Event DrawCanvasBackground As PaintEventHandler
   Public Event RenderError(sender As Object, e As RenderErrorEventArgs)
   Public Event CreateContextMenu(sender As Object, e As ContextMenuEventArgs)
   ''' <summary>Die Miniaturbilder der übergebenen Seiten sind ungültig geworden</summary>
   Public Event ThumbnailImageChanged(sender As Object, e As ThumbnailImageChangeEventArgs)

#End Region

#Region "Seiten"

   Private _Pages As PageCollection
   Private _SelectedPage As AppWorkspacePage

   <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property Pages As PageCollection
      Get
         Return _Pages
      End Get
      Set(value As PageCollection)
         If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
         If value Is _Pages Then Exit Property
         Dim old = _Pages
         ' Detaching the old collection first stops its later changes from reaching this
         ' workspace.
         RemoveHandler old.ListChanged, AddressOf Pages_ListChanged
         _Pages = value
         old.SetOwner(Nothing)
         ' Clears the page selection, and with it the object selection, before the new collection
         ' is hooked up.
         SetSelectedPage(Nothing, ViewAlign.Top, 0)
         AddHandler value.ListChanged, AddressOf Pages_ListChanged
         value.SetOwner(Me)
      End Set
   End Property

   Private Sub Pages_ListChanged(sender As Object, e As EventArgs)
      ' Eine entfernte gewählte Seite wird durch die erste ersetzt; ohne Auswahl wird die erste gewählt.
      If _SelectedPage Is Nothing OrElse Not Pages.Contains(_SelectedPage) Then
         ' With an empty collection FirstOrDefault is Nothing, so the selection is cleared.
         SetSelectedPage(Pages.FirstOrDefault, ViewAlign.Top, 0)
      End If
      RaiseEvent PageListChanged(Me, EventArgs.Empty)
   End Sub

   <Browsable(False)>
   Public Property SelectedPage As AppWorkspacePage
      Get
         Return _SelectedPage
      End Get
      Set(value As AppWorkspacePage)
         ' Passes on the vertical translation of the current page, which is -ViewPointScaled.Y, so
         ' a page switch keeps the scroll depth. With no page selected it is 0, which gives the
         ' top.
         SetSelectedPage(value, ViewAlign.Default, Me(_SelectedPage).Y)
      End Set
   End Property

   <Browsable(False)>
   Public Property SelectedPageIndex As Integer
      Get
         Return If(_SelectedPage Is Nothing, -1, Pages.IndexOf(_SelectedPage))
      End Get
      Set(value As Integer)
         ' Negative clears the selection. An index at or past the end is ignored.
         If value < 0 Then
            SelectedPage = Nothing
         ElseIf value < Pages.Count Then
            SelectedPage = Pages(value)
         End If
      End Set
   End Property

   ''' <summary>
   ''' Wählt die Seite und richtet die Sicht senkrecht aus. Bei ViewAlign.Default wird
   ''' verticalTranslation (siehe <see cref="CanvasTranslationVector"/>) übernommen.
   ''' </summary>
   Public Sub SetSelectedPage(page As AppWorkspacePage, align As ViewAlign, verticalTranslation As Single)
      If page IsNot Nothing AndAlso Not Pages.Contains(page) Then Throw New ArgumentException("Die Seite gehört nicht zu diesem Workspace")
      Dim oldPage = _SelectedPage
      ' Selected objects belong to one page, so they are cleared only when the page actually
      ' changes.
      If page IsNot oldPage Then
         SelectedObjects.Clear()
         _SelectedPage = page
      End If
      ' The scroll size must fit the new page before the view point is set, otherwise the scroll
      ' position would be clamped to the old page's range.
      UpdateScrollSize()
      If page IsNot Nothing Then
         Dim vp = ViewPointScaled
         Select Case align
            Case ViewAlign.Top : vp.Y = 0
            ' For example, scroll height 1200 with client height 400 gives vp.Y 400 for Middle and
            ' 800 for Bottom.
            Case ViewAlign.Middle : vp.Y = (AutoScrollMinSize.Height - ClientSize.Height) \ 2
            Case ViewAlign.Bottom : vp.Y = AutoScrollMinSize.Height - ClientSize.Height
            ' The translation is the negated view point, so negating it again gives vp.Y.
            Case Else : vp.Y = CInt(-verticalTranslation)
         End Select
         ViewPointScaled = vp
      End If
      ' Tells objects about the new origin on a page switch, including a switch to no page, where
      ' no view point is set.
      If page IsNot oldPage Then OnObjectCanvasPositionChanged()
      Invalidate()
      RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
   End Sub

   ''' <summary>Die Objekte der gewählten Seite</summary>
   <Browsable(False)>
   Public ReadOnly Property SelPageObjects As IEnumerable(Of ISelectableObject)
      Get
         ' An empty array spares callers a null check.
         If SelectedPage Is Nothing Then Return New ISelectableObject() {}
         Return SelectedPage.Objects
      End Get
   End Property

   ''' <summary>Verschiebung von der virtuellen Fläche zu Steuerelementkoordinaten (siehe <see cref="CanvasTranslationVector"/>)</summary>
   Default Public ReadOnly Property PageTranslation(page As AppWorkspacePage) As PointF
      Get
         If page Is Nothing Then Return PointF.Empty
         Return CanvasTranslationVector(page)
      End Get
   End Property

   Private URManager As UndoRedoManager

   Private Sub _SelectedObjects_SelectedObjectsChanged(sender As Object, e As EventArgs) Handles _SelectedObjects.SelectedObjectsChanged
      RaiseSelectedObjectsChanged()
   End Sub

   ''' <summary>Wird von der PageCollection beim Zuweisen gesetzt</summary>
   Friend Sub UpdateURManager(manager As UndoRedoManager)
      URManager = manager
   End Sub

#End Region

#Region "Zoom"

   Private _ScaleFactor As Single = 1

   ''' <summary>Bildschirmpixel je Seiteneinheit (1/100 Zoll)</summary>
   <DefaultValue(1.0F)>
   Public Property ScaleFactor As Single
      Get
         Return _ScaleFactor
      End Get
      Set(value As Single)
         If value <= 0 OrElse value = _ScaleFactor Then Exit Property
         ' The view point is scaled by the zoom ratio. For example, going from 1 to 2 turns
         ' (100,50) into (200,100).
         Dim ratio = value / _ScaleFactor
         Dim vp = ViewPointScaled
         _ScaleFactor = value
         ' The scroll range grows before the larger view point is set, so that the view point is
         ' not clamped to the old range.
         UpdateScrollSize()
         ViewPointScaled = New Point(CInt(vp.X * ratio), CInt(vp.Y * ratio))
         OnObjectScaleFactorChanged()
         OnObjectCanvasPositionChanged()
         Invalidate()
         RaiseEvent ScaleFactorChanged(Me, EventArgs.Empty)
      End Set
   End Property

   ''' <summary>Der Zoom, wie ihn der Benutzer sieht: 1 = Originalgröße bei der Bildschirmauflösung</summary>
   <DefaultValue(1.0F)>
   Public Property LogicScaleFactor As Single
      Get
         ' On a 144 dpi screen DpiFactor is 1.5, so ScaleFactor 1.5 shows as 1.
         Return ScaleFactor / DpiFactor
      End Get
      Set(value As Single)
         ScaleFactor = value * DpiFactor
      End Set
   End Property

   Private Shared _DpiFactor As Single = 0
   ''' <summary>Bildschirm-DPI / 96</summary>
   Private Shared ReadOnly Property DpiFactor As Single
      Get
         ' Zero means not yet measured. The value is measured once from the screen's device
         ' context and shared by every instance; if the measurement throws, 1 is used.
         If _DpiFactor = 0 Then
            Try
               Using g = Graphics.FromHwnd(IntPtr.Zero)
                  _DpiFactor = g.DpiX / 96
               End Using
            Catch ex As Exception
               _DpiFactor = 1
            End Try
         End If
         Return _DpiFactor
      End Get
   End Property

   ''' <summary>Der LogicScaleFactor, bei dem die gewählte Seite ganz in den Client-Bereich passt</summary>
   Public Function CalculateOptimalScaleFactor() As Single
      If SelectedPage Is Nothing OrElse SelectedPage.CanvasSize.Width <= 0 OrElse SelectedPage.CanvasSize.Height <= 0 Then Return LogicScaleFactor
      Dim m = SelectedPage.CanvasMargin
      ' Fits canvas plus margins on the tighter axis. For example, client 800x600, margin totals
      ' 40 each way and canvas 850x1100 give min(760/850, 560/1100) ≈ 0.509, before dividing by
      ' DpiFactor.
      Dim factor = Math.Min((ClientSize.Width - m.Horizontal) / SelectedPage.CanvasSize.Width,
                            (ClientSize.Height - m.Vertical) / SelectedPage.CanvasSize.Height)
      ' The floor of 0.01 keeps the zoom positive when the client area is smaller than the
      ' margins.
      Return CSng(Math.Max(factor, 0.01) / DpiFactor)
   End Function

#End Region

#Region "Geometrie und Sicht"

   Private _ViewPoint As Point

   ''' <summary>Linke obere Ecke der Sicht auf der virtuellen Fläche</summary>
   Public Property ViewPointScaled As Point
      Get
         ' AutoScrollPosition reads back negative when scrolled, hence the sign flip. Without
         ' AutoScroll the point is kept in a private field.
         If AutoScroll Then Return New Point(-AutoScrollPosition.X, -AutoScrollPosition.Y)
         Return _ViewPoint
      End Get
      Set(value As Point)
         If AutoScroll Then
            ' AutoScrollPosition takes positive values when set.
            AutoScrollPosition = value
         Else
            _ViewPoint = value
         End If
         OnObjectCanvasPositionChanged()
         Invalidate()
      End Set
   End Property

   ''' <summary>Gibt an, ob die Sicht einem Objekt folgt (<see cref="ScrollIntoView"/>)</summary>
   <DefaultValue(True)>
   Public Property AutoMoveViewPoint As Boolean = True

   ''' <summary>Der Nullpunkt der Objektkoordinaten relativ zur linken oberen Ecke der Leinwand</summary>
   <Browsable(False)>
   Public ReadOnly Property ZeroPoint As Point
      Get
         ' Every conversion adds ZeroPoint times the scale, so object coordinates are measured
         ' from this point.
         Return Point.Empty
      End Get
   End Property

   ''' <summary>Die Leinwand der Seite auf der virtuellen Fläche</summary>
   Public Function CanvasRectScaled(page As AppWorkspacePage) As Rectangle
      If page Is Nothing Then Return Rectangle.Empty
      Dim m = page.CanvasMargin
      Dim w = CInt(page.CanvasSize.Width * ScaleFactor)
      ' For example, canvas 827x1169 at ScaleFactor 1.5 gives 1240x1754. For centring, client
      ' width 1000, scaled width 600 and margins 20+20 put the canvas at x = 20 + 180 = 200. A
      ' wider page sits at just the left margin.
      Dim h = CInt(page.CanvasSize.Height * ScaleFactor)
      ' Ist die Sicht größer als die Seite samt Rand, wird die Seite mittig angezeigt.
      Return New Rectangle(m.Left + Math.Max(0, (ClientSize.Width - w - m.Horizontal) \ 2),
                           m.Top + Math.Max(0, (ClientSize.Height - h - m.Vertical) \ 2), w, h)
   End Function

   ''' <summary>Der sichtbare Teil der virtuellen Fläche</summary>
   Public Function PageViewRect(page As AppWorkspacePage) As Rectangle
      Return New Rectangle(ViewPointScaled, ClientSize)
   End Function

   ''' <summary>
   ''' Verschiebung von der virtuellen Fläche zu Steuerelementkoordinaten. Nicht gewählte Seiten
   ''' liegen außerhalb der Sicht, so dass ihre Steuerelemente nicht zu sehen sind.
   ''' </summary>
   Public Function CanvasTranslationVector(page As AppWorkspacePage) As PointF
      ' Pages other than the selected one are pushed 100000 pixels up and left of the view.
      If page IsNot SelectedPage Then Return New PointF(-OffViewDistance, -OffViewDistance)
      Dim vp = ViewPointScaled
      Return New PointF(-vp.X, -vp.Y)
   End Function
   Private Const OffViewDistance As Single = 100000

   ''' <summary>Bildschirmpunkt in unskalierte Objektkoordinaten der gewählten Seite</summary>
   Public Function PointToCanvasClient(screenPoint As Point) As Point
      Return Point.Round(TralatedMousePosition(PointToClient(screenPoint)))
   End Function

   ''' <summary>Skalierter Punkt auf der Leinwand der Seite in Steuerelementkoordinaten</summary>
   Public Function CanvasClientPointToControlPoint(page As AppWorkspacePage, p As Point) As Point
      Dim origin = CanvasOrigin(page)
      ' Only adds the canvas origin, so p must already be scaled.
      Return New Point(CInt(p.X + origin.X), CInt(p.Y + origin.Y))
   End Function

   ''' <summary>Lage des Objektnullpunkts der Seite in Steuerelementkoordinaten</summary>
   Private Function CanvasOrigin(page As AppWorkspacePage) As PointF
      Dim rc = CanvasRectScaled(page)
      Dim t = CanvasTranslationVector(page)
      ' For example, a canvas at (200,20) on the virtual surface with view point (0,50) has its
      ' origin at (200,-30) in control pixels.
      Return New PointF(rc.X + t.X + ZeroPoint.X * ScaleFactor, rc.Y + t.Y + ZeroPoint.Y * ScaleFactor)
   End Function

   Private Function ToControlRect(rc As RedrawRect) As Rectangle
      ' Scales the unscaled object rectangle and shifts it by the selected page's canvas origin.
      ' The result is used for Invalidate and ScrollIntoView.
      Dim r = rc.GetScaledRect(ScaleFactor)
      Dim origin = CanvasOrigin(SelectedPage)
      r.Offset(origin)
      Return Rectangle.Round(r)
   End Function

   Private Sub UpdateScrollSize()
      If SelectedPage Is Nothing Then
         AutoScrollMinSize = Size.Empty
      Else
         Dim rc = CanvasRectScaled(SelectedPage)
         ' The centring offset is not part of the extent, so when the client is larger than canvas
         ' plus margins, no scroll bars appear.
         AutoScrollMinSize = New Size(rc.Width + SelectedPage.CanvasMargin.Horizontal, rc.Height + SelectedPage.CanvasMargin.Vertical)
      End If
   End Sub

   ''' <summary>Größe oder Rand der gewählten Seite haben sich geändert</summary>
   Public Sub HandleCanvasSizeChanged()
      UpdateScrollSize()
      OnObjectCanvasPositionChanged()
      Invalidate()
   End Sub

   Public Property CollisionBehavior As CollisionBehaviors = CollisionBehaviors.Demarcation

   ''' <summary>Vergrößert bei CollisionBehaviors.AutoExpand die Leinwand der gewählten Seite, bis sie den Bereich enthält</summary>
   Public Sub CheckForAutoExpand(rect As RedrawRect)
      ' Only grows the canvas, never shrinks it.
      If SelectedPage Is Nothing OrElse CollisionBehavior <> CollisionBehaviors.AutoExpand Then Exit Sub
      Dim r = rect.ScaleableRect
      Dim cs = SelectedPage.CanvasSize
      ' Sizes are rounded up. For example, an 800x600 canvas and an object reaching x 812.3 give
      ' width 813, and the height stays 600.
      Dim needed As New Size(Math.Max(cs.Width, CInt(Math.Ceiling(r.Right + ZeroPoint.X))), Math.Max(cs.Height, CInt(Math.Ceiling(r.Bottom + ZeroPoint.Y))))
      If needed <> cs Then SelectedPage.CanvasSize = needed
   End Sub

   ''' <summary>Verschiebt die Sicht, bis der Bereich (samt Rand in Pixeln) sichtbar ist</summary>
   Public Sub ScrollIntoView(rect As RedrawRect, Optional margin As Single = 0)
      If Not AutoMoveViewPoint OrElse SelectedPage Is Nothing Then Exit Sub
      ' Working in control pixels lets the edges be compared with 0 and ClientSize directly.
      Dim r = ToControlRect(rect)
      r.Inflate(CInt(margin), CInt(margin))
      Dim vp = ViewPointScaled
      ' Each edge moves the view by how far it lies outside. For example, Right 1050 in a
      ' 1000-wide client moves the view 50 pixels right.
      If r.Right > ClientSize.Width Then vp.X += r.Right - ClientSize.Width
      If r.Left < 0 Then vp.X += r.Left
      If r.Bottom > ClientSize.Height Then vp.Y += r.Bottom - ClientSize.Height
      If r.Top < 0 Then vp.Y += r.Top
      ' Assigning only on change avoids a repaint and an object notification when the area is
      ' already visible.
      If vp <> ViewPointScaled Then ViewPointScaled = vp
   End Sub

   Protected Overrides Sub OnScroll(se As ScrollEventArgs)
      MyBase.OnScroll(se)
      OnObjectCanvasPositionChanged()
      Invalidate()
   End Sub

   Protected Overrides Sub OnClientSizeChanged(e As EventArgs)
      MyBase.OnClientSizeChanged(e)
      ' The guard covers size changes that arrive before the constructor has created the page
      ' collection.
      If _Pages IsNot Nothing Then HandleCanvasSizeChanged()
   End Sub

#End Region

#Region "Zeichnen"

   ''' <summary>Zeichnet die ganze gewählte Seite neu</summary>
   Public Sub Redraw()
      ' While visual tasks are suspended, a full redraw is remembered in resumeRedrawAll instead.
      If HandleVisualTasks Then Invalidate() Else resumeRedrawAll = True
   End Sub

   ''' <summary>Zeichnet den Bereich der gewählten Seite neu</summary>
   Public Sub Redraw(rc As RedrawRect)
      If SelectedPage Is Nothing Then Exit Sub
      ' Suspended partial redraws are queued in unscaled form rather than as control pixels.
      If HandleVisualTasks Then Invalidate(ToControlRect(rc)) Else suspendRedrawQueue.Enqueue(rc)
   End Sub

   Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
      MyBase.OnPaintBackground(e)
      RaiseEvent DrawCanvasBackground(Me, e)
   End Sub

   Protected Overrides Sub OnPaint(e As PaintEventArgs)
      MyBase.OnPaint(e)
      Try
         If SelectedPage IsNot Nothing Then
            Dim rc = CanvasRectScaled(SelectedPage)
            Dim t = CanvasTranslationVector(SelectedPage)
            Dim page = SelectedPage
            ' The translation passed is the canvas corner in control pixels. Only selected objects
            ' that belong to this page get handles.
            RenderCanvasInternal(e.Graphics, page, New PointF(ScaleFactor, ScaleFactor), New PointF(rc.X + t.X, rc.Y + t.Y),
                                 e.ClipRectangle, False, SelectedObjects.Where(Function(v) v.Owner Is page).ToArray)
         End If
         If RubberBandActive Then
            ' The rubber band is drawn last, with transform and clip reset, so it lies in plain
            ' control coordinates over the page. Its fill is Highlight at alpha 40.
            e.Graphics.ResetTransform()
            e.Graphics.ResetClip()
            Dim r = RubberBandControlRect
            Using b As New SolidBrush(Color.FromArgb(40, SystemColors.Highlight))
               e.Graphics.FillRectangle(b, r)
            End Using
            Using p As New Pen(SystemColors.Highlight)
               e.Graphics.DrawRectangle(p, r)
            End Using
         End If
      Catch ex As Exception
         ' A painting error is raised as RenderError together with the Graphics instead of leaving
         ' OnPaint.
         RaiseEvent RenderError(Me, New RenderErrorEventArgs(ex, e.Graphics))
      End Try
   End Sub

   ''' <summary>
   ''' Zeichnet die Leinwand einer Seite: Hintergrundfarbe, Hintergrundbild, die Objekte nach
   ''' DrawPriority und für selObjects die Anfasser.
   ''' </summary>
   ''' <param name="ScaledTranslatation">Lage der linken oberen Leinwandecke im Zielgerät</param>
   Protected Overridable Sub RenderCanvasInternal(g As Graphics, Page As AppWorkspacePage, ScaleXY As PointF, ScaledTranslatation As PointF,
                                                  ClipRect As RectangleF, IsThumbnail As Boolean, selObjects As IEnumerable(Of ISelectableObject))
      Dim canvasRect As New RectangleF(ScaledTranslatation.X, ScaledTranslatation.Y, Page.CanvasSize.Width * ScaleXY.X, Page.CanvasSize.Height * ScaleXY.Y)
      ' A transparent page keeps what was drawn before, such as the DrawCanvasBackground output or
      ' a thumbnail's white fill.
      If Page.BackColor <> Color.Transparent Then
         Using b As New SolidBrush(Page.BackColor)
            g.FillRectangle(b, canvasRect)
         End Using
      End If
      Page.RenderBackgroundImage(g, canvasRect)

      Dim objOrigin As New PointF(ScaledTranslatation.X + ZeroPoint.X * ScaleXY.X, ScaledTranslatation.Y + ZeroPoint.Y * ScaleXY.Y)
      ' Die Objekte liegen nach DrawLevel sortiert in der Seite, das letzte zuoberst.
      For Each obj In Page.Objects.ToArray
         ' Saving and restoring per object keeps one object's transforms and clip from reaching
         ' the next.
         Dim state = g.Save()
         obj.RenderObject(New RenderEventArgs(g, ScaleXY, objOrigin, obj.Angle, obj.RotatePoint, canvasRect, IsThumbnail, True, False, True))
         g.Restore(state)
      Next
      If IsThumbnail Then Exit Sub
      ' Handles are drawn after all objects, so they lie above them.
      For Each obj In selObjects
         Dim state = g.Save()
         obj.RenderSurroundingGrabStrip(New RenderEventArgs(g, ScaleXY, objOrigin, obj.Angle, obj.RotatePoint, canvasRect, False, False, True, False))
         g.Restore(state)
         state = g.Save()
         obj.RenderGrabBox(New RenderEventArgs(g, ScaleXY, objOrigin, obj.Angle, obj.RotatePoint, canvasRect, False, False, True, False))
         g.Restore(state)
      Next
   End Sub

#End Region

#Region "Miniaturbilder"

   ''' <summary>
   ''' Pages with changed thumbnails, without duplicates, kept until they are reported.
   ''' </summary>
   Private ReadOnly invalidThumbnailPages As New List(Of AppWorkspacePage)

   Public Sub InvalidateThumbnailImage(ParamArray pages As AppWorkspacePage())
      For Each page In pages
         If Not invalidThumbnailPages.Contains(page) Then invalidThumbnailPages.Add(page)
      Next
      ' While suspended, the notice waits for an explicit CheckRaiseInvalidateThumbnailImage.
      If HandleVisualTasks Then CheckRaiseInvalidateThumbnailImage()
   End Sub

   ''' <summary>Meldet die gesammelten ungültigen Miniaturbilder</summary>
   Public Sub CheckRaiseInvalidateThumbnailImage()
      If invalidThumbnailPages.Count = 0 Then Exit Sub
      ' Copying and clearing before raising means a handler that invalidates again starts a new
      ' batch.
      Dim pages = invalidThumbnailPages.ToArray
      invalidThumbnailPages.Clear()
      RaiseEvent ThumbnailImageChanged(Me, New ThumbnailImageChangeEventArgs(pages))
   End Sub

   ''' <summary>Zeichnet die Seite ohne Anfasser in ein Bild der angegebenen Breite</summary>
   Public Function RenderThumbnail(page As AppWorkspacePage, width As Integer) As Image
      ' For example, width 120 for an 827x1169 canvas gives scale ≈ 0.145 and a 120x170 bitmap.
      ' Max(1, …) avoids division by zero and zero-sized bitmaps. The caller owns the returned
      ' image.
      Dim scale = CSng(width / Math.Max(1, page.CanvasSize.Width))
      Dim img As New Bitmap(Math.Max(1, width), Math.Max(1, CInt(page.CanvasSize.Height * scale)))
      Using g = Graphics.FromImage(img)
         ' The white base shows behind transparent page backgrounds in thumbnails.
         g.Clear(Color.White)
         RenderCanvasInternal(g, page, New PointF(scale, scale), PointF.Empty, New RectangleF(0, 0, img.Width, img.Height), True, New ISelectableObject() {})
      End Using
      Return img
   End Function

#End Region

#Region "Maus und Tastatur"

   ''' <summary>Hat Vorrang vor den Mauszeigern der Objekte, solange er nicht Cursors.Default ist</summary>
   <Browsable(False)>
   Public Property ImportantCursor As Cursor
      Get
         Return _ImportantCursor
      End Get
      Set(value As Cursor)
         ' Nothing is stored as Cursors.Default, which means no override.
         _ImportantCursor = If(value, Cursors.Default)
         If HandleVisualTasks AndAlso IsHandleCreated Then UpdateMouseCursor()
      End Set
   End Property
   Private _ImportantCursor As Cursor = Cursors.Default

   <Browsable(False)>
   Public ReadOnly Property ContextMenuShown As Boolean
      Get
         Return _ContextMenuShown
      End Get
   End Property
   Private _ContextMenuShown As Boolean

   Public Property RubberBandModus As RubberBandModie = RubberBandModie.Intersect

   ''' <summary>Gibt an, ob mit der Maus auf freier Fläche ein Auswahlrechteck aufgezogen werden kann</summary>
   <DefaultValue(True)>
   Public Property ShowRubberband As Boolean = True

   Private RubberBandActive As Boolean
   Private RubberBandStart As Point
   Private RubberBandEnd As Point

   Private ReadOnly Property RubberBandControlRect As Rectangle
      Get
         ' Normalized, so dragging up or left still gives a positive size.
         Return Rectangle.FromLTRB(Math.Min(RubberBandStart.X, RubberBandEnd.X), Math.Min(RubberBandStart.Y, RubberBandEnd.Y),
                                   Math.Max(RubberBandStart.X, RubberBandEnd.X), Math.Max(RubberBandStart.Y, RubberBandEnd.Y))
      End Get
   End Property

   Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
      MyBase.OnMouseDown(e)
      If Not Focused Then Focus()
      If SelectedPage Is Nothing Then Exit Sub
      Dim objArgs = GetObjMouseEventArgs(e)
      ' Das Objekt mit dem wichtigsten Mauszeiger unter der Maus führt die Aktion an.
      AktAction = TryCast(GetObjektCursor(objArgs), SelObjAction)
      ' With no object action under the mouse, a neutral action without an owner stands in. That
      ' owner-less action is what allows the rubber band below.
      If AktAction Is Nothing Then AktAction = New SelObjAction(Nothing, Action.None, Cursors.Default, CursorPriority.Lowest, False, True)
      OnObjectMouseDown(New CooperatedObjMouseEventArgs(objArgs, AktAction))
      If AktAction.OwnerObj Is Nothing AndAlso e.Button = MouseButtons.Left AndAlso ShowRubberband AndAlso ObjectsCanSelect Then
         RubberBandActive = True
         RubberBandStart = e.Location
         RubberBandEnd = e.Location
      End If
   End Sub

   Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
      MyBase.OnMouseMove(e)
      If SelectedPage Is Nothing Then Exit Sub
      If RubberBandActive Then
         ' The old area is invalidated before the end moves and the new one after, so both frames
         ' are repainted. While the band is active, objects receive no move events.
         Invalidate(Rectangle.Inflate(RubberBandControlRect, 1, 1))
         RubberBandEnd = e.Location
         Invalidate(Rectangle.Inflate(RubberBandControlRect, 1, 1))
         Exit Sub
      End If
      Dim objArgs = GetObjMouseEventArgs(e)
      OnObjectMouseMove(objArgs)
      If e.Button = MouseButtons.None Then SetMouseCursor(objArgs)
   End Sub

   Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
      MyBase.OnMouseUp(e)
      If SelectedPage Is Nothing Then Exit Sub
      If RubberBandActive Then
         RubberBandActive = False
         Dim r = RubberBandControlRect
         ' The band corners are converted from control pixels to object coordinates before the
         ' objects see them.
         Dim p1 = TralatedMousePosition(r.Location)
         Dim p2 = TralatedMousePosition(New Point(r.Right, r.Bottom))
         OnObjectRubberBand(RectangleF.FromLTRB(p1.X, p1.Y, p2.X, p2.Y))
         Invalidate()
      End If
      Dim objArgs = GetObjMouseEventArgs(e)
      ' The action is taken before the objects handle the mouse-up and is passed on to the context
      ' menu.
      Dim action = GetCooperatedObjMouseEventArgs(objArgs).ObjAction
      OnObjectMouseUp(objArgs)
      If e.Button = MouseButtons.Right Then ShowContextMenu(e, action)
      SetMouseCursor(objArgs)
   End Sub

   Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
      MyBase.OnMouseDoubleClick(e)
      If SelectedPage IsNot Nothing Then OnObjectDoubleClick(e)
   End Sub

   Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
      MyBase.OnMouseWheel(e)
      ' The base class scrolls on the wheel, so objects are told their positions changed before
      ' the objects receive the wheel event.
      OnObjectCanvasPositionChanged()
      Invalidate()
      If SelectedPage IsNot Nothing Then OnObjectMouseWheel(GetObjMouseEventArgs(e))
   End Sub

   Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
      ' Masking with KeyCode makes arrows and Tab input keys even with Shift or Ctrl held.
      Select Case keyData And Keys.KeyCode
         Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Tab
            Return True
      End Select
      Return MyBase.IsInputKey(keyData)
   End Function

   Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
      MyBase.OnKeyDown(e)
      OnObjectKeyDown(e)
   End Sub

   Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
      MyBase.OnKeyUp(e)
      OnObjectKeyUp(e)
   End Sub

   Protected Overrides Sub OnDragOver(e As DragEventArgs)
      MyBase.OnDragOver(e)
      Dim args = GetObjDragEventArgs(e)
      OnObjectDragOver(args)
      ' The effect chosen by the objects is returned to the drag source.
      e.Effect = args.Effect
   End Sub

   Protected Overrides Sub OnDragDrop(e As DragEventArgs)
      MyBase.OnDragDrop(e)
      Dim args = GetObjDragEventArgs(e)
      OnObjectDragDrop(args)
      e.Effect = args.Effect
   End Sub

   Private Function GetObjDragEventArgs(e As DragEventArgs) As ObjDragEventArgs
      Return New ObjDragEventArgs(PointToClient(New Point(e.X, e.Y)), ScaleFactor, Translatation, e.Data, e.KeyState, e.AllowedEffect, e.Effect)
   End Function

   Private Sub ShowContextMenu(e As MouseEventArgs, action As SelObjAction)
      Dim args As New CooperatedContextMenuEventArgs(e, ScaleFactor, Translatation, action)
      ' The clipboard entries go in first, under the shared group. Objects and CreateContextMenu
      ' handlers can then add to them.
      If ClipboardObjectEnable Then
         args.ContextMenuData.ConfirmItems(ClipboardMenuGroup, New MenuData.MenuDataItem() {
            New MenuData.MenuDataItem("Cut", New ToolStripMenuItem("Ausschneiden") With {.Enabled = CanCutObjects}, Sub(itm) AddHandler itm.Click, Sub() CutObjects(SelectedObjects)),
            New MenuData.MenuDataItem("Copy", New ToolStripMenuItem("Kopieren") With {.Enabled = CanCopyObjects}, Sub(itm) AddHandler itm.Click, Sub() CopyObjectsIntoClipboard(SelectedObjects)),
            New MenuData.MenuDataItem("Paste", New ToolStripMenuItem("Einfügen") With {.Enabled = CanPasteObjects}, Sub(itm) AddHandler itm.Click, Sub() PasteClipboardObjects())})
      End If
      OnObjectContexMenu(args)
      RaiseEvent CreateContextMenu(Me, New ContextMenuEventArgs(e, args.ContextMenuData))
      ' The callback keeps ContextMenuShown True while the menu is open.
      ShowMenuData(Me, args.ContextMenuData, e.Location, Sub(shown) _ContextMenuShown = shown)
   End Sub

   ''' <summary>Zeigt die Einträge als Kontextmenü; setShown erfährt, ob es offen ist</summary>
   Friend Shared Sub ShowMenuData(owner As Control, data As MenuData, location As Point, Optional setShown As Action(Of Boolean) = Nothing)
      Dim items = data.GetToolStripItems
      ' With no entries, no menu opens and setShown is not called.
      If items.Length = 0 Then Exit Sub
      Dim menu As New ContextMenuStrip
      menu.Items.AddRange(items)
      ' The Closed handler is attached before Show, so the flag is reset when the menu closes.
      AddHandler menu.Closed, Sub()
                                 If setShown IsNot Nothing Then setShown(False)
                              End Sub
      If setShown IsNot Nothing Then setShown(True)
      menu.Show(owner, location)
   End Sub

   Friend Const ClipboardMenuGroup As String = "Clipboard"

#End Region

#Region "Zwischenablage"

   <DefaultValue(True)>
   Public Property ClipboardObjectEnable As Boolean = True
   <DefaultValue("AppWorkspace.Objects")>
   Public Property ClipboardType_Obj As String = "AppWorkspace.Objects"
   <DefaultValue("AppWorkspace.Pages")>
   Public Property ClipboardType_Pages As String = "AppWorkspace.Pages"

   ''' <summary>Die Objekttypen, die aus der Zwischenablage eingefügt werden (nach Type.Name)</summary>
   <Browsable(False)>
   Public ReadOnly Property AcceptedClipboardTypes As New ClipboardTypeCollection

   <Browsable(False)>
   Public ReadOnly Property CanCutObjects As Boolean
      Get
         Return CanCopyObjects
      End Get
   End Property

   <Browsable(False)>
   Public ReadOnly Property CanCopyObjects As Boolean
      Get
         ' Only ILoadSaveableItem objects can be written to XML, so copying needs at least one of
         ' them.
         Return ClipboardObjectEnable AndAlso SelectedObjects.OfType(Of ILoadSaveableItem).Any
      End Get
   End Property

   <Browsable(False)>
   Public ReadOnly Property CanPasteObjects As Boolean
      Get
         Try
            ' As with pages, a clipboard held by another process reports no paste.
            Return ClipboardObjectEnable AndAlso SelectedPage IsNot Nothing AndAlso Clipboard.ContainsData(ClipboardType_Obj)
         Catch ex As Runtime.InteropServices.ExternalException
            Return False
         End Try
      End Get
   End Property

   Public Sub CopyObjectsIntoClipboard(objects As IEnumerable(Of ISelectableObject))
      Dim xml As New SerXMLFileFormat(ClipboardType_Obj, "1.5", "AppWorkspace")
      Dim i = 0
      For Each obj In objects.OfType(Of ILoadSaveableItem)
         ' Each object is written as an indexed Object element, in the order given.
         obj.SaveToXml(xml.GetOrAddElementAt("Object", i))
         i += 1
      Next
      Clipboard.SetDataObject(New DataObject(ClipboardType_Obj, xml.GetData), True)
   End Sub

   Public Sub CutObjects(objects As IEnumerable(Of ISelectableObject))
      If SelectedPage Is Nothing Then Exit Sub
      ' Only saveable objects are cut; other selected objects stay on the page.
      Dim items = objects.OfType(Of ILoadSaveableItem).Cast(Of ISelectableObject).ToArray
      CopyObjectsIntoClipboard(items)
      SelectedPage.Objects.RemoveCutItems(items)
   End Sub

   Public Sub PasteClipboardObjects()
      If Not CanPasteObjects Then Exit Sub
      Dim xml As New SerXMLFileFormat(DirectCast(Clipboard.GetData(ClipboardType_Obj), DataNode()))
      ' Nodes whose type is not accepted give Nothing and are dropped before anything is added.
      Dim items = xml.Elements("Object").Select(Function(node) LoadClipboardObject(node)).Where(Function(v) v IsNot Nothing).ToArray
      AddAndSelect(items)
   End Sub

   ''' <summary>Legt das Objekt eines Zwischenablage-Knotens an; Nothing, wenn sein Typ nicht angenommen wird</summary>
   Friend Function LoadClipboardObject(node As SerXMLFileFormat) As ISelectableObject
      ' Looked up by the stored type name, so an unknown name is rejected before any instance is
      ' created.
      Dim type = AcceptedClipboardTypes(node.GetString("Type"))
      If type Is Nothing Then Return Nothing
      ' Activator.CreateInstance needs a public parameterless constructor on the accepted type.
      Dim obj = DirectCast(Activator.CreateInstance(type), ILoadSaveableItem)
      obj.LoadFromXml(node)
      Return obj
   End Function

   Public Sub DuplicateObjects(objects As IEnumerable(Of ILoadSaveableItem))
      ' Clones are added and selected in the same way as pasted objects.
      AddAndSelect(objects.Select(Function(v) DirectCast(Extensions.Clone(v), ISelectableObject)).ToArray)
   End Sub

   Private Sub AddAndSelect(items As ISelectableObject())
      ' Without a page or items, nothing changes and the selection stays as it was.
      If SelectedPage Is Nothing OrElse items.Length = 0 Then Exit Sub
      SelectedPage.Objects.AddPastedItems(items)
      SelectedObjects.SetSelectedElements(items)
      ' Focus returns to the workspace, so keyboard input reaches the new selection.
      Focus()
   End Sub

#End Region

End Class
