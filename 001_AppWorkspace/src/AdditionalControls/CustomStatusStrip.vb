' Paints a status bar itself and can hold other controls. The background comes from a
' caller-supplied function that returns a brush for the client rectangle, or from BackColor if
' there is none. A top line and an optional size grip follow. Painting and the mouse handlers
' share GripRect: a left press inside it records the screen position and form size, each move
' resizes the parent form by the screen delta, and a release ends the resize.
Namespace AdditionalControls

''' <summary>
''' Statusleiste, die beliebige Steuerelemente aufnimmt. Der Hintergrund kommt aus BackRenderBrush,
''' oben wird eine Linie mit TopLineBrush gezogen, unten rechts optional ein Größengriff.
''' </summary>
Public Class CustomStatusStrip
   Inherits Control

   Private Const TopLineHeight As Integer = 1

   ''' <summary>
   ''' Called at each paint with the current client rectangle, so the brush can follow the strip's
   ''' size. A Nothing result also falls back to BackColor.
   ''' </summary>
   Private _BackRenderBrush As Func(Of Rectangle, Brush) 'Ermöglicht spezielle Malroutinen
   Private _TopLineBrush As Brush
   Private _SizingGrip As Boolean

   Public Property BackRenderBrush() As Func(Of Rectangle, Brush)
      Get
         Return _BackRenderBrush
      End Get
      Set(value As Func(Of Rectangle, Brush))
         If value Is BackRenderBrush Then Exit Property
         _BackRenderBrush = value
         Invalidate()
      End Set
   End Property

   Public Property TopLineBrush() As Brush
      Get
         Return _TopLineBrush
      End Get
      Set(value As Brush)
         If value Is TopLineBrush Then Exit Property
         _TopLineBrush = value
         Invalidate()
      End Set
   End Property

   ''' <summary>Zeigt unten rechts einen Griff, mit dem das Fenster in der Größe geändert wird</summary>
   Public Property SizingGrip As Boolean
      Get
         Return _SizingGrip
      End Get
      Set(value As Boolean)
         If value = SizingGrip Then Exit Property
         _SizingGrip = value
         Invalidate()
      End Set
   End Property

   Public Sub New()
      ' ResizeRedraw repaints the whole strip on every resize, so the background brush and the
      ' grip follow the new size.
      SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
      BackColor = Color.FromArgb(163, 193, 234)
   End Sub

   Private ReadOnly Property GripRect As Rectangle
      Get
         ' A square whose side is the scroll bar width, limited by the strip height. For example,
         ' height 12 with a 17-pixel scroll bar gives a 12x12 square at (Width-12, 0).
         Dim size = Math.Min(ClientSize.Height, SystemInformation.VerticalScrollBarWidth)
         Return New Rectangle(ClientSize.Width - size, ClientSize.Height - size, size, size)
      End Get
   End Property

   Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
      ' OnPaint füllt die ganze Fläche
   End Sub

   Protected Overrides Sub OnPaint(e As PaintEventArgs)
      If ClientRectangle.Width = 0 OrElse ClientRectangle.Height = 0 Then Exit Sub
      Dim back = If(BackRenderBrush Is Nothing, Nothing, BackRenderBrush.Invoke(ClientRectangle))
      e.Graphics.FillRectangle(If(back, New SolidBrush(BackColor)), ClientRectangle)
      If TopLineBrush IsNot Nothing Then e.Graphics.FillRectangle(TopLineBrush, 0, 0, ClientSize.Width, TopLineHeight)
      If SizingGrip Then ControlPaint.DrawSizeGrip(e.Graphics, BackColor, GripRect)
   End Sub

#Region "Größengriff"

   Private gripStart As Point
   Private gripFormSize As Size
   Private gripActive As Boolean

   Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
      MyBase.OnMouseDown(e)
      Dim form = FindForm()
      ' A resize starts only if the form is in Normal state, because a maximized or minimized form
      ' cannot be sized by dragging.
      If SizingGrip AndAlso e.Button = MouseButtons.Left AndAlso form IsNot Nothing AndAlso form.WindowState = FormWindowState.Normal AndAlso GripRect.Contains(e.Location) Then
         gripActive = True
         gripStart = MousePosition
         gripFormSize = form.Size
      End If
   End Sub

   Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
      MyBase.OnMouseMove(e)
      If gripActive Then
         ' New size is the start size plus the screen movement since the press. For example,
         ' 800x600 pressed at (900,700) with the mouse now at (950,720) gives 850x620.
         FindForm().Size = New Size(gripFormSize.Width + MousePosition.X - gripStart.X, gripFormSize.Height + MousePosition.Y - gripStart.Y)
      Else
         Cursor = If(SizingGrip AndAlso GripRect.Contains(e.Location), Cursors.SizeNWSE, Cursors.Default)
      End If
   End Sub

   Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
      MyBase.OnMouseUp(e)
      gripActive = False
   End Sub

#End Region

End Class

End Namespace
