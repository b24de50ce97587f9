Namespace Gui_FP.Gui.Controls

   ''' <summary>
   ''' Panel that can take the focus (tab stop, click), so a group of panels can be used like
   ''' radio buttons with the keyboard.
   ''' </summary>
   Public Class SelectablePanel
      Inherits Panel

      Public Sub New()
         SetStyle(ControlStyles.Selectable, True)
         TabStop = True
      End Sub

      Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
         Focus()
         MyBase.OnMouseDown(e)
      End Sub

      Protected Overrides Sub OnEnter(e As EventArgs)
         Invalidate()
         MyBase.OnEnter(e)
      End Sub

      Protected Overrides Sub OnLeave(e As EventArgs)
         Invalidate()
         MyBase.OnLeave(e)
      End Sub
   End Class
End Namespace
