' Paints a ribbon-style button itself: a rounded base whose colours follow the mouse and press
' state, then the image and centred text. The mouse handlers only set _hover and _mouseDown and
' invalidate; OnPaint reads them together with IsPressed and ShowBase to choose the fill. OnClick
' adds an optional debounce, the sticky pressed state for KeepPress, and the opening of the
' attached ContextMenuStrip after the click handlers have run.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Gui_FP.Gui.Controls

   ''' <summary>
   ''' Flat button of the ribbon bars: draws a rounded base that lights up (ColorOn) under the mouse
   ''' and while pressed (ColorPress). With KeepPress the pressed look stays after a click until
   ''' IsPressed is reset; an attached ContextMenuStrip opens at MenuPos (or below the button).
   ''' </summary>
   Public Class RibbonMenuButton
      Inherits Button

      Public Enum E_Arrow
         None
         ToRight
         ToDown
      End Enum

      Public Enum E_GroupPos
         None
         Left
         Center
         Right
         Top
         Bottom
      End Enum

      Public Enum E_Imagelocation
         None
         Left
         Right
         Top
         Bottom
      End Enum

      Public Enum E_Showbase
         Yes
         No
      End Enum

      Public Enum E_Splitbutton
         Yes
         No
      End Enum

      Private _isPressed As Boolean
      Private _hover As Boolean
      Private _mouseDown As Boolean
      ''' <summary>
      ''' Starts at Date.MinValue so the first click always passes the debounce.
      ''' </summary>
      Private _lastClick As Date = Date.MinValue

      Public Sub New()
         SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
         FlatStyle = FlatStyle.Flat
         FlatAppearance.BorderSize = 0
      End Sub

      Public Property Arrow As E_Arrow = E_Arrow.None
      Public Property GroupPos As E_GroupPos = E_GroupPos.None
      Public Property ImageLocation As E_Imagelocation = E_Imagelocation.Left
      ''' <summary>
      ''' With the default No and the transparent ColorBase, an idle button paints no base at all,
      ''' only image and text.
      ''' </summary>
      Public Property ShowBase As E_Showbase = E_Showbase.No
      Public Property SplitButton As E_Splitbutton = E_Splitbutton.No
      Public Property SplitDistance As Integer
      Public Property ColorBase As Color = Color.Transparent
      Public Property ColorBaseStroke As Color = Color.Transparent
      Public Property ColorOn As Color = Color.FromArgb(255, 214, 78)
      Public Property ColorOnStroke As Color = Color.FromArgb(194, 148, 60)
      Public Property ColorPress As Color = Color.FromArgb(255, 128, 0)
      Public Property ColorPressStroke As Color = Color.FromArgb(128, 64, 0)
      ''' <summary> Kept for the designer; the colours switch at once. </summary>
      Public Property FadingSpeed As Integer
      Public Property ImageOffset As Point
      ''' <summary>
      ''' Clamps the image only when both coordinates are above 0; each side is clamped on its own,
      ''' so a 48x32 image with 24x24 is drawn as 24x24.
      ''' </summary>
      Public Property MaxImageSize As Point = New Point(0, 0)
      Public Property MenuPos As Point
      ''' <summary>
      ''' Fraction of the shorter side used as the corner radius: a 60x24 button with 0.1 gets 2.4,
      ''' which CInt turns into 2, and never less than 1.
      ''' </summary>
      Public Property Radius As Single = 0.1!
      Public Property Title As String = ""
      Public Property KeepPress As Boolean
      ''' <summary> Clicks following the previous one within this time are dropped. </summary>
      Public Property DebounceMs As Integer

      <DefaultValue(False)>
      Public Property IsPressed As Boolean
         Get
            Return _isPressed
         End Get
         Set(value As Boolean)
            If _isPressed <> value Then
               _isPressed = value
               Invalidate()
            End If
         End Set
      End Property

      Protected Overrides Sub OnMouseEnter(e As EventArgs)
         _hover = True
         Invalidate()
         MyBase.OnMouseEnter(e)
      End Sub

      Protected Overrides Sub OnMouseLeave(e As EventArgs)
         _hover = False
         ' Leaving while the button is held drops the pressed look at once.
         _mouseDown = False
         Invalidate()
         MyBase.OnMouseLeave(e)
      End Sub

      Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
         If e.Button = MouseButtons.Left Then
            _mouseDown = True
            Invalidate()
         End If
         MyBase.OnMouseDown(e)
      End Sub

      Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
         _mouseDown = False
         Invalidate()
         MyBase.OnMouseUp(e)
      End Sub

      Protected Overrides Sub OnClick(e As EventArgs)
         ' A DebounceMs of 0 or less turns the check off; a dropped click neither updates
         ' _lastClick nor runs the handlers or the menu.
         If DebounceMs > 0 AndAlso (Date.Now - _lastClick).TotalMilliseconds < DebounceMs Then Return
         _lastClick = Date.Now
         ' Set before the base call so Click handlers already see IsPressed True; it stays until
         ' something sets it back to False.
         If KeepPress Then IsPressed = True
         MyBase.OnClick(e)
         If ContextMenuStrip IsNot Nothing Then
            ' A MenuPos of (0, 0) counts as unset, so the menu then opens at the button's lower
            ' left edge.
            Dim pos = If(MenuPos.IsEmpty, New Point(0, Height), MenuPos)
            ContextMenuStrip.Show(Me, pos)
         End If
      End Sub

      Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
         Dim g = pevent.Graphics
         g.SmoothingMode = SmoothingMode.AntiAlias
         If Parent IsNot Nothing AndAlso BackColor = Color.Transparent Then
            ' With a transparent BackColor the control's own background painting draws what lies
            ' behind it; otherwise a plain clear is enough.
            InvokePaintBackground(Me, pevent)
         Else
            g.Clear(BackColor)
         End If

         Dim fill As Color = Color.Empty
         Dim stroke As Color = Color.Empty
         ' Held or IsPressed beats hover, hover counts only when enabled, and the base colours
         ' apply only with ShowBase Yes; otherwise fill stays Empty and no shape is drawn.
         If _mouseDown OrElse IsPressed Then
            fill = ColorPress : stroke = ColorPressStroke
         ElseIf _hover AndAlso Enabled Then
            fill = ColorOn : stroke = ColorOnStroke
         ElseIf ShowBase = E_Showbase.Yes Then
            fill = ColorBase : stroke = ColorBaseStroke
         End If

         ' One pixel narrower and lower than the control so the stroke of the path stays inside
         ' the client area.
         Dim r = New Rectangle(0, 0, Width - 1, Height - 1)
         If Not fill.IsEmpty AndAlso fill.A > 0 Then
            Using path = RoundRect(r, CInt(Math.Max(1, Math.Min(Width, Height) * Radius)))
               Using b As New SolidBrush(fill)
                  g.FillPath(b, path)
               End Using
               If stroke.A > 0 Then
                  Using p As New Pen(stroke)
                     g.DrawPath(p, path)
                  End Using
               End If
            End Using
         End If

         ' Bild und Text
         Dim imgRect = Rectangle.Empty
         Dim textRect = r
         If Image IsNot Nothing Then
            Dim sz = Image.Size
            If MaxImageSize.X > 0 AndAlso MaxImageSize.Y > 0 Then
               sz = New Size(Math.Min(sz.Width, MaxImageSize.X), Math.Min(sz.Height, MaxImageSize.Y))
            End If
            ' ImageAboveText in TextImageRelation overrides ImageLocation and forces the top
            ' layout.
            Select Case If(TextImageRelation = TextImageRelation.ImageAboveText, E_Imagelocation.Top, ImageLocation)
               Case E_Imagelocation.Top
                  imgRect = New Rectangle((Width - sz.Width) \ 2 + ImageOffset.X, 3 + ImageOffset.Y, sz.Width, sz.Height)
                  textRect = New Rectangle(0, imgRect.Bottom, Width, Height - imgRect.Bottom)
               Case E_Imagelocation.Right
                  imgRect = New Rectangle(Width - sz.Width - 3 + ImageOffset.X, (Height - sz.Height) \ 2 + ImageOffset.Y, sz.Width, sz.Height)
                  textRect = New Rectangle(0, 0, imgRect.Left, Height)
               Case E_Imagelocation.Bottom
                  imgRect = New Rectangle((Width - sz.Width) \ 2 + ImageOffset.X, Height - sz.Height - 3 + ImageOffset.Y, sz.Width, sz.Height)
                  textRect = New Rectangle(0, 0, Width, imgRect.Top)
               ' None leaves imgRect empty, so the image is skipped and the text keeps the whole
               ' rectangle r.
               Case E_Imagelocation.None
               Case Else
                  ' Left and any other value place the image 3 pixels from the left, vertically
                  ' centred, with the text right of it after a 2-pixel gap.
                  imgRect = New Rectangle(3 + ImageOffset.X, (Height - sz.Height) \ 2 + ImageOffset.Y, sz.Width, sz.Height)
                  textRect = New Rectangle(imgRect.Right + 2, 0, Width - imgRect.Right - 2, Height)
            End Select
            If Not imgRect.IsEmpty Then
               If Enabled Then
                  g.DrawImage(Image, imgRect)
               Else
                  ' Disabled images are drawn greyed against BackColor at the image's own size,
                  ' not the clamped size of imgRect.
                  ControlPaint.DrawImageDisabled(g, Image, imgRect.X, imgRect.Y, BackColor)
               End If
            End If
         End If
         TextRenderer.DrawText(g, Text, Font, textRect, If(Enabled, ForeColor, SystemColors.GrayText),
                               TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
      End Sub

      Private Shared Function RoundRect(r As Rectangle, radius As Integer) As GraphicsPath
         Dim path As New GraphicsPath
         ' Arc diameter is twice the radius, capped by the shorter side and at least 2: radius 2
         ' on a 59x23 rectangle gives d = 4.
         Dim d = Math.Max(2, Math.Min(radius * 2, Math.Min(r.Width, r.Height)))
         ' Arcs run clockwise from the top-left corner; CloseFigure joins the last arc back to the
         ' first.
         path.AddArc(r.X, r.Y, d, d, 180, 90)
         path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
         path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
         path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
         path.CloseFigure()
         Return path
      End Function
   End Class
End Namespace
