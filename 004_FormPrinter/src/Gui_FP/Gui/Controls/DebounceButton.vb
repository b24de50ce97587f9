Namespace Gui_FP.Gui.Controls

   ''' <summary>
   ''' Button that drops clicks following the previous one within DebounceMs, so a double click on
   ''' "Weiter" does not skip a wizard page.
   ''' </summary>
   Public Class DebounceButton
      Inherits Button

      Private _lastClick As Date = Date.MinValue

      Public Property DebounceMs As Integer = 500

      Protected Overrides Sub OnClick(e As EventArgs)
         If (Date.Now - _lastClick).TotalMilliseconds < DebounceMs Then Return
         _lastClick = Date.Now
         MyBase.OnClick(e)
      End Sub
   End Class
End Namespace
