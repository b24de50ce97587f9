' Shows the pages of a workspace as a vertical, scrollable column of thumbnails with page numbers.
' It keeps a multi-page selection in step with the workspace's selected page. Item positions are
' not stored: painting, hit-testing and scrolling all derive them from the index, ItemHeight and
' the scroll offset. Thumbnails are rendered by the workspace on demand during painting and cached
' per page, and the workspace's page-list and thumbnail events evict stale images. A vertical drag
' past a threshold shows an insertion line and moves the selected pages on release. The clipboard
' commands serialize pages in page order under the workspace's page format.
Namespace AdditionalControls

''' <summary>
''' Senkrechte Leiste mit den Miniaturbildern der Seiten eines AppWorkspace. Ein Klick wählt die
''' Seite im Workspace (Strg: hinzufügen/entfernen, Umschalt: Bereich); gewählte Seiten lassen sich
''' ausschneiden, kopieren, einfügen, löschen und bei AllowDrop mit der Maus verschieben.
''' </summary>
Public Class PageSlider
   Inherits ScrollableControl

   Private Const ItemMargin As Integer = 8
   Private Const NumberHeight As Integer = 16
   ''' <summary>
   ''' Vertical pixels the mouse must travel with the left button down before a drag move begins.
   ''' </summary>
   Private Const DragThreshold As Integer = 5

   Private WithEvents Workspace As Global.AppWorkspace.AppWorkspace
   Private ReadOnly MaxPictWidth As Integer
   ''' <summary>
   ''' This control owns the cached images. It disposes them when the page leaves, when the
   ''' workspace reports them stale, when the width no longer matches, or on Dispose.
   ''' </summary>
   Private ReadOnly Thumbnails As New Dictionary(Of AppWorkspacePage, Image)

   Public Event CreateContextMenu(sender As Object, e As ContextMenuEventArgs)
   ''' <summary>Zeichnet den Hintergrund der Leiste</summary>
   Public Event DrawCanvasBackground As PaintEventHandler

   Public Sub New(workspace As Global.AppWorkspace.AppWorkspace, maxWidth As Integer)
      If workspace Is Nothing Then Throw New ArgumentNullException(NameOf(workspace))
      SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
               ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
      Me.Workspace = workspace
      MaxPictWidth = maxWidth
      ' The collection keeps a back reference so that LastSelectedIndex and RemoveMissing can look
      ' pages up in the workspace's current list.
      _SelectedItems = New SelectedPageCollection(Me)
      AutoScroll = True
      UpdateLayout()
   End Sub

#Region "Eigenschaften"

   Private ReadOnly _SelectedItems As SelectedPageCollection
   Public ReadOnly Property SelectedItems As SelectedPageCollection
      Get
         Return _SelectedItems
      End Get
   End Property

   Private _PagePictAspectRatio As Single = 1.414F
   ''' <summary>Höhe / Breite der Miniaturbilder</summary>
   Public Property PagePictAspectRatio As Single
      Get
         Return _PagePictAspectRatio
      End Get
      Set(value As Single)
         ' Zero or negative ratios are ignored, because every picture height is PictWidth times
         ' this value.
         If value <= 0 OrElse value = _PagePictAspectRatio Then Exit Property
         _PagePictAspectRatio = value
         UpdateLayout()
      End Set
   End Property

   Public Property EnableContextMenu As Boolean = True

   Private _PageNumberInactiveColor As Color = Color.Black
   ''' <summary>Farbe der Seitennummer nicht gewählter Seiten</summary>
   Public Property PageNumberInactiveColor As Color
      Get
         Return _PageNumberInactiveColor
      End Get
      Set(value As Color)
         _PageNumberInactiveColor = value
         Invalidate()
      End Set
   End Property

   Private ReadOnly Property Pages As PageCollection
      Get
         Return Workspace.Pages
      End Get
   End Property

#End Region

#Region "Layout"

   Private ReadOnly Property PictWidth As Integer
      Get
         ' Client width less a margin on each side, capped at MaxPictWidth and kept at least 1.
         ' For example, client 150 with max 120 gives 120, and client 100 gives 84.
         Return Math.Max(1, Math.Min(MaxPictWidth, ClientSize.Width - 2 * ItemMargin))
      End Get
   End Property

   Private ReadOnly Property ItemHeight As Integer
      Get
         ' With the default ratio and a 120-pixel picture: CInt(120*1.414)=170, plus 16 for the
         ' number and 8 for the margin, gives 194 pixels per item.
         Return CInt(PictWidth * PagePictAspectRatio) + NumberHeight + ItemMargin
      End Get
   End Property

   ''' <summary>Das Miniaturbild der Seite mit dem Index in Steuerelementkoordinaten</summary>
   Private Function PictRect(index As Integer) As Rectangle
      ' AutoScrollPosition.Y is zero or negative, so scrolling down moves every picture up by the
      ' scrolled amount.
      Return New Rectangle((ClientSize.Width - PictWidth) \ 2, ItemMargin + index * ItemHeight + AutoScrollPosition.Y,
                           PictWidth, CInt(PictWidth * PagePictAspectRatio))
   End Function

   ''' <summary>Index der Seite unter dem Punkt, -1 wenn keine</summary>
   Private Function IndexAt(p As Point) As Integer
      ' Integer division assigns the number strip and the margin below a picture to that picture's
      ' page. Results past the last page give -1.
      Dim index = (p.Y - AutoScrollPosition.Y - ItemMargin) \ ItemHeight
      If index < 0 OrElse index >= Pages.Count Then Return -1
      Return index
   End Function

   Private Sub UpdateLayout()
      ' Width 0 leaves only vertical scrolling. The height is the top margin plus one ItemHeight
      ' per page.
      AutoScrollMinSize = New Size(0, ItemMargin + Pages.Count * ItemHeight)
      Invalidate()
   End Sub

   Protected Overrides Sub OnClientSizeChanged(e As EventArgs)
      MyBase.OnClientSizeChanged(e)
      ' The guard covers size changes that arrive before the constructor has assigned Workspace,
      ' which Pages reads through.
      If Workspace IsNot Nothing Then UpdateLayout()
   End Sub

   Protected Overrides Sub OnScroll(se As ScrollEventArgs)
      MyBase.OnScroll(se)
      Invalidate()
   End Sub

   Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
      MyBase.OnMouseWheel(e)
      Invalidate()
   End Sub

   Private Sub ScrollToPage(page As AppWorkspacePage)
      Dim r = PictRect(Pages.IndexOf(page))
      ' Scrolls only when the picture or its number lies partly outside the client area. The new
      ' position is index*ItemHeight, which puts the picture ItemMargin below the top edge.
      If r.Top < 0 OrElse r.Bottom + NumberHeight > ClientSize.Height Then
         AutoScrollPosition = New Point(0, r.Top - AutoScrollPosition.Y - ItemMargin)
         Invalidate()
      End If
   End Sub

#End Region

#Region "Workspace-Ereignisse"

   Private Sub Workspace_PageListChanged(sender As Object, e As EventArgs) Handles Workspace.PageListChanged
      ' Snapshot with ToArray so that entries can be removed from the dictionary during the loop.
      For Each page In Thumbnails.Keys.Where(Function(v) Not Pages.Contains(v)).ToArray
         Thumbnails(page).Dispose()
         Thumbnails.Remove(page)
      Next
      SelectedItems.RemoveMissing()
      UpdateLayout()
   End Sub

   Private Sub Workspace_SelectedPageChanged(sender As Object, e As EventArgs) Handles Workspace.SelectedPageChanged
      Dim page = Workspace.SelectedPage
      ' A page chosen elsewhere replaces the selection only if it is not already selected. A
      ' multi-selection therefore survives when the workspace reports a page from inside it.
      If page IsNot Nothing AndAlso Not SelectedItems.Contains(page) Then SelectedItems.SetPages({page})
      If page IsNot Nothing Then ScrollToPage(page)
      Invalidate()
   End Sub

   Private Sub Workspace_ThumbnailImageChanged(sender As Object, e As ThumbnailImageChangeEventArgs) Handles Workspace.ThumbnailImageChanged
      For Each page In e.Pages
         Dim img As Image = Nothing
         ' Only evicts the cached image; the next paint of that item renders it again.
         If Thumbnails.TryGetValue(page, img) Then
            img.Dispose()
            Thumbnails.Remove(page)
         End If
      Next
      Invalidate()
   End Sub

#End Region

#Region "Zeichnen"

   Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
      MyBase.OnPaintBackground(e)
      RaiseEvent DrawCanvasBackground(Me, e)
   End Sub

   Protected Overrides Sub OnPaint(e As PaintEventArgs)
      MyBase.OnPaint(e)
      For i = 0 To Pages.Count - 1
         Dim page = Pages(i)
         Dim r = PictRect(i)
         ' Items lying wholly outside the clip rectangle, number strip included, are skipped and
         ' get no thumbnail rendered.
         If r.Bottom + NumberHeight < e.ClipRectangle.Top OrElse r.Top > e.ClipRectangle.Bottom Then Continue For
         Dim img As Image = Nothing
         ' A cached image whose width differs from the current PictWidth was made before a resize
         ' and is replaced.
         If Not Thumbnails.TryGetValue(page, img) OrElse img.Width <> r.Width Then
            If img IsNot Nothing Then img.Dispose()
            img = Workspace.RenderThumbnail(page, r.Width)
            Thumbnails(page) = img
         End If
         e.Graphics.DrawImage(img, r)
         Dim selected = SelectedItems.Contains(page)
         If selected Then
            Using p As New Pen(SystemColors.Highlight, 3)
               e.Graphics.DrawRectangle(p, Rectangle.Inflate(r, 1, 1))
            End Using
         Else
            e.Graphics.DrawRectangle(Pens.Gray, r)
         End If
         Dim numberRect As New Rectangle(r.Left, r.Bottom + 2, r.Width, NumberHeight - 2)
         ' Numbers are one-based positions in the workspace page list.
         TextRenderer.DrawText(e.Graphics, CStr(i + 1), Font, numberRect, If(selected, SystemColors.Highlight, PageNumberInactiveColor),
                               TextFormatFlags.HorizontalCenter Or TextFormatFlags.Top)
      Next
      If dragTargetIndex >= 0 Then
         ' The line sits halfway into the margin above the target page. A target equal to
         ' Pages.Count means after the last page, so the line goes below that page's number.
         Dim y = If(dragTargetIndex < Pages.Count, PictRect(dragTargetIndex).Top - ItemMargin \ 2, PictRect(Pages.Count - 1).Bottom + NumberHeight + ItemMargin \ 2)
         e.Graphics.FillRectangle(SystemBrushes.Highlight, ItemMargin, y - 1, ClientSize.Width - 2 * ItemMargin, 3)
      End If
   End Sub

#End Region

#Region "Maus und Tastatur"

   Private mouseDownIndex As Integer = -1
   Private mouseDownLocation As Point
   Private dragTargetIndex As Integer = -1

   Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
      MyBase.OnMouseDown(e)
      Focus()
      Dim index = IndexAt(e.Location)
      mouseDownIndex = index
      mouseDownLocation = e.Location
      If index < 0 Then Exit Sub
      Dim page = Pages(index)
      If ModifierKeys = Keys.Control AndAlso e.Button = MouseButtons.Left Then
         ' Ctrl+left toggles the page, but the only selected page cannot be removed. Adding moves
         ' the page to the end of the selection, which makes it the last selected.
         If SelectedItems.Contains(page) AndAlso SelectedItems.Count > 1 Then SelectedItems.Remove(page) Else SelectedItems.Add(page)
      ElseIf ModifierKeys = Keys.Shift AndAlso e.Button = MouseButtons.Left AndAlso SelectedItems.LastSelectedIndex >= 0 Then
         Dim first = Math.Min(index, SelectedItems.LastSelectedIndex)
         Dim last = Math.Max(index, SelectedItems.LastSelectedIndex)
         ' Selects the index range between the click and the last selected page, with the clicked
         ' page moved to the end. For example, last selected 4 and a click on 1 gives 2,3,4,1.
         SelectedItems.SetPages(Enumerable.Range(first, last - first + 1).Select(Function(v) Pages(v)).Where(Function(v) v IsNot page).Concat({page}))
      ElseIf Not SelectedItems.Contains(page) OrElse e.Button = MouseButtons.Left AndAlso SelectedItems.Count = 1 Then
         SelectedItems.SetPages({page})
      End If
      ' The workspace's SelectedPageChanged comes back here but leaves the selection alone,
      ' because this page is already in it.
      Workspace.SelectedPage = SelectedItems.LastSelectedPage
      Invalidate()
   End Sub

   Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
      MyBase.OnMouseMove(e)
      If e.Button <> MouseButtons.Left OrElse mouseDownIndex < 0 OrElse Not AllowDrop Then Exit Sub
      ' The threshold applies only to starting a drag. Once the insertion line shows, every move
      ' updates it.
      If dragTargetIndex < 0 AndAlso Math.Abs(e.Y - mouseDownLocation.Y) < DragThreshold Then Exit Sub
      ' Einfügeposition: vor der Seite, über deren oberer Hälfte die Maus steht
      Dim index = (e.Y - AutoScrollPosition.Y - ItemMargin + ItemHeight \ 2) \ ItemHeight
      ' Adding half an item height before dividing rounds to the nearest item boundary. With
      ' ItemHeight 194 and no scroll, y=100 gives 0 and y=200 gives 1. The clamp keeps the index
      ' within 0..Pages.Count.
      dragTargetIndex = Math.Max(0, Math.Min(Pages.Count, index))
      Invalidate()
   End Sub

   Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
      MyBase.OnMouseUp(e)
      If dragTargetIndex >= 0 Then
         ' Taken in current page order so that MoveItems keeps the pages' relative order.
         Dim moved = SelectedItems.Pages.OrderBy(Function(v) Pages.IndexOf(v)).ToArray
         ' Der Index zählt nach dem Herausnehmen der verschobenen Seiten.
         Dim newIndex = dragTargetIndex - moved.Count(Function(v) Pages.IndexOf(v) < dragTargetIndex)
         ' For example, with pages 0..5, moving pages 1 and 2 to target 4 gives newIndex 2,
         ' because both lie before the target.
         dragTargetIndex = -1
         Pages.MoveItems(moved, newIndex)
         Invalidate()
      ElseIf e.Button = MouseButtons.Right AndAlso EnableContextMenu Then
         ShowContextMenu(e)
      End If
      mouseDownIndex = -1
   End Sub

   Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
      ' Claiming Up and Down as input keys makes them reach OnKeyDown instead of being used for
      ' navigation between controls.
      If keyData = Keys.Up OrElse keyData = Keys.Down Then Return True
      Return MyBase.IsInputKey(keyData)
   End Function

   Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
      MyBase.OnKeyDown(e)
      If e.Modifiers <> Keys.None OrElse Pages.Count = 0 Then Exit Sub
      ' With nothing selected the index is -1, so both Up and Down select page 0.
      Dim index = SelectedItems.LastSelectedIndex
      Select Case e.KeyCode
         Case Keys.Up : index = Math.Max(0, index - 1)
         Case Keys.Down : index = Math.Min(Pages.Count - 1, index + 1)
         Case Else : Exit Sub
      End Select
      SelectedItems.SetPages({Pages(index)})
      Workspace.SelectedPage = Pages(index)
      e.Handled = True
   End Sub

   Private Sub ShowContextMenu(e As MouseEventArgs)
      Dim data As New MenuData
      ' Each entry is enabled from the current state. Each passes a callback that attaches the
      ' matching page operation to the item's Click.
      data.ConfirmItems(Global.AppWorkspace.AppWorkspace.ClipboardMenuGroup, New MenuData.MenuDataItem() {
         New MenuData.MenuDataItem("Cut", New ToolStripMenuItem("Ausschneiden") With {.Enabled = CanCutPages}, Sub(itm) AddHandler itm.Click, Sub() CutSelectedPages()),
         New MenuData.MenuDataItem("Copy", New ToolStripMenuItem("Kopieren") With {.Enabled = CanCopyPages}, Sub(itm) AddHandler itm.Click, Sub() CopySelectedPages()),
         New MenuData.MenuDataItem("Paste", New ToolStripMenuItem("Einfügen") With {.Enabled = CanPastePages}, Sub(itm) AddHandler itm.Click, Sub() PasteClipboardPages())})
      ' Handlers can add to or change data before the menu is built from it.
      RaiseEvent CreateContextMenu(Me, New ContextMenuEventArgs(e, data))
      Global.AppWorkspace.AppWorkspace.ShowMenuData(Me, data, e.Location)
   End Sub

#End Region

#Region "Seiten bearbeiten"

   Public ReadOnly Property CanCopyPages As Boolean
      Get
         Return SelectedItems.Count > 0
      End Get
   End Property

   ''' <summary>Es muss mindestens eine Seite übrig bleiben</summary>
   Public ReadOnly Property CanDeletePages As Boolean
      Get
         Return SelectedItems.Count > 0 AndAlso SelectedItems.Count < Pages.Count
      End Get
   End Property

   Public ReadOnly Property CanCutPages As Boolean
      Get
         Return CanDeletePages
      End Get
   End Property

   Public ReadOnly Property CanPastePages As Boolean
      Get
         Try
            ' The clipboard can be held by another process, in which case the call throws
            ' ExternalException and pasting is reported as unavailable.
            Return Clipboard.ContainsData(Workspace.ClipboardType_Pages)
         Catch ex As Runtime.InteropServices.ExternalException
            Return False
         End Try
      End Get
   End Property

   Public Sub CopySelectedPages()
      If Not CanCopyPages Then Exit Sub
      Dim xml As New SerXMLFileFormat(Workspace.ClipboardType_Pages, "1.5", "AppWorkspace")
      Dim i = 0
      For Each page In SelectedItems.Pages.OrderBy(Function(v) Pages.IndexOf(v))
         page.SaveToXml(xml.GetOrAddElementAt("Page", i))
         i += 1
      Next
      ' True keeps the data on the clipboard after the application exits.
      Clipboard.SetDataObject(New DataObject(Workspace.ClipboardType_Pages, xml.GetData), True)
   End Sub

   Public Sub CutSelectedPages()
      If Not CanCutPages Then Exit Sub
      CopySelectedPages()
      ' Copying first puts the data on the clipboard before the pages leave the list.
      Pages.RemoveCutItems(SelectedItems.Pages.ToArray)
   End Sub

   ''' <summary>Fügt die Seiten der Zwischenablage hinter der zuletzt gewählten Seite ein</summary>
   Public Sub PasteClipboardPages()
      If Not CanPastePages Then Exit Sub
      ' Reads back the DataNode array stored by CopySelectedPages. Objects inside each page are
      ' created through the workspace's LoadClipboardObject, which applies its accepted type list.
      Dim xml As New SerXMLFileFormat(DirectCast(Clipboard.GetData(Workspace.ClipboardType_Pages), DataNode()))
      Dim newPages As New List(Of AppWorkspacePage)
      For Each node In xml.Elements("Page")
         Dim page As New AppWorkspacePage
         page.LoadFromXML(node, AddressOf Workspace.LoadClipboardObject)
         newPages.Add(page)
      Next
      ' LastSelectedIndex + 1 is right after the last selected page, or position 0 when nothing is
      ' selected.
      Pages.InsertPastedItems(SelectedItems.LastSelectedIndex + 1, newPages)
      SelectedItems.SetPages(newPages)
      If newPages.Count > 0 Then Workspace.SelectedPage = newPages.Last
   End Sub

   Public Sub DeleteSelectedPages()
      If Not CanDeletePages Then Exit Sub
      Pages.RemoveRange(SelectedItems.Pages.ToArray)
   End Sub

#End Region

   Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing Then
         For Each img In Thumbnails.Values
            img.Dispose()
         Next
         Thumbnails.Clear()
         ' Setting the WithEvents field to Nothing also detaches the workspace event handlers.
         Workspace = Nothing
      End If
      MyBase.Dispose(disposing)
   End Sub

   ''' <summary>Die gewählten Seiten; die zuletzt gewählte ist die im Workspace gezeigte</summary>
   Public Class SelectedPageCollection
      Private ReadOnly owner As PageSlider
      Private ReadOnly items As New List(Of AppWorkspacePage)

      Friend Sub New(owner As PageSlider)
         Me.owner = owner
      End Sub

      Public ReadOnly Property Count As Integer
         Get
            Return items.Count
         End Get
      End Property

      Public ReadOnly Property Pages As IEnumerable(Of AppWorkspacePage)
         Get
            ' Returns a copy, so callers can enumerate it while the selection changes.
            Return items.ToArray
         End Get
      End Property

      Public ReadOnly Property LastSelectedPage As AppWorkspacePage
         Get
            Return items.LastOrDefault
         End Get
      End Property

      ''' <summary>Index der zuletzt gewählten Seite in den Seiten des Workspace, -1 wenn keine</summary>
      Public ReadOnly Property LastSelectedIndex As Integer
         Get
            Return If(items.Count = 0, -1, owner.Pages.IndexOf(items.Last))
         End Get
      End Property

      Public Function Contains(page As AppWorkspacePage) As Boolean
         Return items.Contains(page)
      End Function

      Friend Sub Add(page As AppWorkspacePage)
         ' Removing first moves an already selected page to the end instead of adding it twice.
         items.Remove(page)
         items.Add(page)
      End Sub

      Friend Sub Remove(page As AppWorkspacePage)
         items.Remove(page)
      End Sub

      Friend Sub SetPages(pages As IEnumerable(Of AppWorkspacePage))
         ' Materialized before Clear, because the argument may be a query over the current
         ' selection.
         Dim newItems = pages.ToArray
         items.Clear()
         items.AddRange(newItems)
      End Sub

      Friend Sub RemoveMissing()
         items.RemoveAll(Function(v) Not owner.Pages.Contains(v))
      End Sub
   End Class

End Class

End Namespace
