Namespace Gui_FP.Gui.Controls

   ''' <summary>
   ''' Narrow strip docked beside the left bar that paints the bar's shadow onto the workspace
   ''' (ShadowFrameRenderer.GetLeftShadowStrip).
   ''' </summary>
   Public Class LeftShadow
      Inherits Control

      Private Shared ReadOnly renderer As New Gui_FP.Gui.Theme.ShadowFrameRenderer

      Public Sub New()
         SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
      End Sub

      Protected Overrides Sub OnPaint(e As PaintEventArgs)
         MyBase.OnPaint(e)
         If Height <= 0 Then Return
         Using strip = renderer.GetLeftShadowStrip(Height)
            If strip IsNot Nothing Then e.Graphics.DrawImage(strip, 0, 0, Width, Height)
         End Using
      End Sub
   End Class
End Namespace
