' Fills the panel background with a vertical linear gradient whose two colours come from the
' renderer's colour table when one is set, and from Color1 and Color2 otherwise. Assigning a new
' renderer triggers a repaint at once.
Imports System.Drawing.Drawing2D

Namespace Gui_FP.Gui.Controls

   ''' <summary>
   ''' Panel painted like the tool bars: with MenuAndToolbarRenderere set it takes the renderer's
   ''' tool strip gradient, else a vertical gradient from Color1 to Color2.
   ''' </summary>
   Public Class StylePanel
      Inherits Panel

      Private _renderer As ToolStripProfessionalRenderer

      Public Sub New()
         ' ResizeRedraw repaints the whole panel on every resize, so the gradient always spans the
         ' current height, and double buffering keeps that repaint from flickering.
         SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
      End Sub

      Public Property Color1 As Color = SystemColors.Control
      Public Property Color2 As Color = SystemColors.Control

      Public Property MenuAndToolbarRenderere As ToolStripProfessionalRenderer
         Get
            Return _renderer
         End Get
         Set(value As ToolStripProfessionalRenderer)
            _renderer = value
            Invalidate()
         End Set
      End Property

      Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
         ' A LinearGradientBrush cannot be built on an empty rectangle, so a panel with no area is
         ' left unpainted.
         If Width <= 0 OrElse Height <= 0 Then Return
         Dim c1 = Color1, c2 = Color2
         If _renderer IsNot Nothing Then
            c1 = _renderer.ColorTable.ToolStripGradientBegin
            c2 = _renderer.ColorTable.ToolStripGradientEnd
         End If
         Using b As New LinearGradientBrush(ClientRectangle, c1, c2, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(b, ClientRectangle)
         End Using
      End Sub
   End Class
End Namespace
