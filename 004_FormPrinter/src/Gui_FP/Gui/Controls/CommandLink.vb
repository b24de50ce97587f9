' Draws a command-link button entirely by itself: an optional image at the top left, a bold title
' and a wrapped description under it. The Title and Description setters and the mouse enter/leave
' handlers only change state and invalidate. OnPaint then reads _hover, Focused and Enabled to
' pick the border and colours.
Namespace Gui_FP.Gui.Controls

   ''' <summary>
   ''' Vista-style command link: an image, a bold title and a description below it. The title
   ''' takes HoverForeColor under the mouse.
   ''' </summary>
   Public Class CommandLink
      Inherits Button

      Private _hover As Boolean
      Private _description As String = ""
      Private _title As String = ""

      Public Sub New()
         SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
         FlatStyle = FlatStyle.Flat
         FlatAppearance.BorderSize = 0
         Cursor = Cursors.Hand
      End Sub

      Public Property HoverForeColor As Color = Color.FromArgb(12, 57, 175)

      Public Property Title As String
         Get
            Return _title
         End Get
         Set(value As String)
            ' Nothing is stored as an empty string, so OnPaint can test and measure it without
            ' null checks.
            _title = If(value, "")
            Invalidate()
         End Set
      End Property

      Public Property Description As String
         Get
            Return _description
         End Get
         Set(value As String)
            _description = If(value, "")
            Invalidate()
         End Set
      End Property

      Protected Overrides Sub OnMouseEnter(e As EventArgs)
         _hover = True
         Invalidate()
         MyBase.OnMouseEnter(e)
      End Sub

      Protected Overrides Sub OnMouseLeave(e As EventArgs)
         _hover = False
         Invalidate()
         MyBase.OnMouseLeave(e)
      End Sub

      Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
         Dim g = pevent.Graphics
         ' Clear cannot let the parent show through, so a fully transparent BackColor is replaced
         ' by the parent's colour.
         g.Clear(If(BackColor.A = 0 AndAlso Parent IsNot Nothing, Parent.BackColor, BackColor))
         If _hover OrElse Focused Then
            Using p As New Pen(Color.FromArgb(198, 198, 198))
               g.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
            End Using
         End If

         Dim x = 8
         If Image IsNot Nothing Then
            g.DrawImage(Image, New Rectangle(8, 10, Image.Width, Image.Height))
            ' Text starts 8 pixels from the left, or after the image plus a 6-pixel gap: a
            ' 32-pixel image gives x = 46 and a text width of Width - 54.
            x += Image.Width + 6
         End If
         ' An empty Title falls back to the button's Text.
         Dim caption = If(String.IsNullOrEmpty(Title), Text, Title)
         Using titleFont As New Font(Font.FontFamily, Font.Size * 1.2!, FontStyle.Bold)
            Dim titleSize = TextRenderer.MeasureText(g, caption, titleFont, New Size(Width - x - 8, Height), TextFormatFlags.WordBreak)
            TextRenderer.DrawText(g, caption, titleFont, New Rectangle(x, 8, Width - x - 8, titleSize.Height),
                                  If(_hover, HoverForeColor, ForeColor), TextFormatFlags.WordBreak)
            ' The title starts at 8 and the description at 10 plus the measured title height,
            ' leaving a 2-pixel gap that moves down when the title wraps. Only the description
            ' turns grey when the control is disabled.
            TextRenderer.DrawText(g, Description, Font, New Rectangle(x, 10 + titleSize.Height, Width - x - 8, Height - titleSize.Height - 12),
                                  If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.WordBreak)
         End Using
      End Sub
   End Class
End Namespace
