' Drives an AppWorkspace control hosted on a shown form. It raises the control's protected mouse
' handlers through reflection at control points converted from page coordinates, then checks
' selection, a drag and its undo, zoom scaling with its change event, XML round trips of a page
' and of a string, and the tool strip items of a menu group. Each test builds its own form, pages,
' objects and undo manager, so no state is shared between tests.
Imports System.Reflection
Imports AppWorkspace.AppWorkspace
Imports AppWorkspace.Objects

''' <summary>Der AppWorkspace auf einem Formular unter Xvfb, mit zwei Objekten auf einer Seite.</summary>
Public Class CanvasTests

   ''' <summary>
   ''' Finds the protected handler on Control and invokes it on the workspace; reflection dispatches
   ''' the virtual call, so the workspace's override runs. Moves get a click count of 0, downs and
   ''' ups a count of 1.
   ''' </summary>
   Private Shared Sub Mouse(ws As Global.AppWorkspace.AppWorkspace, handler As String, button As MouseButtons, p As Point)
      GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ws, {New MouseEventArgs(button, If(handler = "OnMouseMove", 0, 1), p.X, p.Y, 0)})
   End Sub

   ''' <summary>Steuerelementpunkt zu einem Punkt der Seite</summary>
   Private Shared Function ToControl(ws As Global.AppWorkspace.AppWorkspace, p As PointF) As Point
      ' Scales the page point by ScaleFactor and rounds it before the page-to-control conversion;
      ' at scale 2 the page point (200, 140) becomes (400, 280) first.
      Return ws.CanvasClientPointToControlPoint(ws.SelectedPage, Point.Round(New PointF(p.X * ws.ScaleFactor, p.Y * ws.ScaleFactor)))
   End Function

   <Fact>
   Public Sub ClickSelectsDragMovesUndoRestores()
      ' This same manager goes into the PageCollection, so its Undo(1) at the end reverses the
      ' drag done through the workspace.
      Dim manager As New UndoRedo.UndoRedoManager
      Using form As New Form With {.Size = New Size(900, 700)}
         Dim ws As New Global.AppWorkspace.AppWorkspace With {.Dock = DockStyle.Fill}
         form.Controls.Add(ws)
         Dim pages As New PageCollection(manager)
         Dim page As New AppWorkspacePage(New Size(827, 1169), New Padding(16)) With {.BackgroundImage = New Bitmap(100, 140)}
         pages.Add(page)
         Dim r1 As New SelRectangle(New RectangleF(100, 100, 200, 80), DrawPriority.Level2)
         Dim r2 As New SelRectangle(New RectangleF(400, 300, 150, 150), DrawPriority.Level2)
         page.Objects.Add(r1)
         page.Objects.Add(r2)
         ws.Pages = pages
         form.Show()
         Application.DoEvents()
         Assert.Same(page, ws.SelectedPage)

         ' (200, 140) is the middle of r1: 100 + 200/2 and 100 + 80/2.
         Dim center = ToControl(ws, New PointF(200, 140))
         Mouse(ws, "OnMouseDown", MouseButtons.Left, center)
         Mouse(ws, "OnMouseUp", MouseButtons.Left, center)
         Assert.True(r1.Selected)
         Assert.False(r2.Selected)

         ' 50 right of and 50 below the centre, so the drag should carry r1 from (100, 100) to
         ' (150, 150).
         Dim target = ToControl(ws, New PointF(250, 190))
         Mouse(ws, "OnMouseDown", MouseButtons.Left, center)
         ' The first move goes to the rounded midpoint, so the drag arrives in two steps rather
         ' than one jump.
         Mouse(ws, "OnMouseMove", MouseButtons.Left, New Point((center.X + target.X) \ 2, (center.Y + target.Y) \ 2))
         Mouse(ws, "OnMouseMove", MouseButtons.Left, target)
         Mouse(ws, "OnMouseUp", MouseButtons.Left, target)
         ' A precision of 0 decimal places absorbs the rounding done in ToControl.
         Assert.Equal(150.0F, r1.Location.X, 0)
         Assert.Equal(150.0F, r1.Location.Y, 0)
         ' r2 was not selected, so it must stay exactly where it was.
         Assert.Equal(New PointF(400, 300), r2.Location)

         manager.Undo(1)
         Assert.Equal(New PointF(100, 100), r1.Location)
      End Using
   End Sub

   <Fact>
   Public Sub ZoomScalesPageRect()
      Using form As New Form With {.Size = New Size(900, 700)}
         Dim ws As New Global.AppWorkspace.AppWorkspace With {.Dock = DockStyle.Fill}
         form.Controls.Add(ws)
         Dim page As New AppWorkspacePage(New Size(827, 1169), New Padding(16))
         ws.Pages.Add(page)
         form.Show()
         ' Set before the handler is attached, so this change is not counted.
         ws.ScaleFactor = 1
         Dim changed = 0
         AddHandler ws.ScaleFactorChanged, Sub() changed += 1
         Assert.Equal(New Size(827, 1169), ws.CanvasRectScaled(page).Size)
         ws.ScaleFactor = 2
         ' 827 × 2 = 1654 and 1169 × 2 = 2338.
         Assert.Equal(New Size(1654, 2338), ws.CanvasRectScaled(page).Size)
         ' Exactly one event for the one change made after the handler was attached.
         Assert.Equal(1, changed)
      End Using
   End Sub

   <Fact>
   Public Sub PageSavedAndLoadedKeepsObjects()
      Dim page As New AppWorkspacePage(New Size(827, 1169), New Padding(16)) With {.BackColor = Color.Beige}
      page.Objects.Add(New SelRectangle(New RectangleF(10, 20, 30, 40), DrawPriority.Level2))
      page.Objects.Add(New SelRectangle(New RectangleF(50, 60, 70, 80), DrawPriority.Level2))
      Dim xml As New SerXMLFileFormat("Test", "1.0", "Tests")
      page.SaveToXml(xml)

      Dim loaded As New AppWorkspacePage
      ' The page hands each saved object node to this factory, which rebuilds a SelRectangle from
      ' it.
      loaded.LoadFromXML(New SerXMLFileFormat(xml.GetData()),
                         Function(node)
                            Dim obj As New SelRectangle
                            obj.LoadFromXml(node)
                            Return obj
                         End Function)
      Assert.Equal(New Size(827, 1169), loaded.CanvasSize)
      ' Compared as ARGB because Color equality also compares the colour name, and a loaded colour
      ' need not keep it.
      Assert.Equal(Color.Beige.ToArgb, loaded.BackColor.ToArgb)
      ' The two rectangles must come back in the order in which they were added.
      Assert.Equal({New RectangleF(10, 20, 30, 40), New RectangleF(50, 60, 70, 80)},
                   loaded.Objects.Cast(Of SelRectangle).Select(Function(v) v.Rect).ToArray)
   End Sub

   <Fact>
   Public Sub TextInBracesSavedAndLoaded()
      Dim xml As New SerXMLFileFormat("Test", "1.0", "Tests")
      xml.SetString("Text", "{1.5}")
      Assert.Equal("{1.5}", New SerXMLFileFormat(xml.GetData()).GetString("Text"))
   End Sub

   <Fact>
   Public Sub MenuGroupMadeOfToolStripItems_GivesThemToTheContextMenu()
      Dim data As New MenuData
      Dim item As New ToolStripMenuItem("Drucken") With {.Name = "Print"}
      data.MenuGroups.Add(New MenuData.MenuDataGroup("Output", {item}))
      ' The array holds the same item instance that was passed into the group.
      Assert.Equal({item}, data.GetToolStripItems())
   End Sub

End Class
