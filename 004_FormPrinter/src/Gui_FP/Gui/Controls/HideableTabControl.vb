Namespace Gui_FP.Gui.Controls

   ''' <summary>
   ''' TabControl whose tab headers can be hidden (HideTabs): the pages are then switched only
   ''' by code, as the setup wizards do.
   ''' </summary>
   Public Class HideableTabControl
      Inherits TabControl

      Private _hideTabs As Boolean

      Public Property HideTabs As Boolean
         Get
            Return _hideTabs
         End Get
         Set(value As Boolean)
            If _hideTabs <> value Then
               _hideTabs = value
               UpdateTabAppearance()
            End If
         End Set
      End Property

      Private Sub UpdateTabAppearance()
         If _hideTabs Then
            ' Die Reiter werden auf eine Höhe von einem Pixel gebracht und flach dargestellt.
            Appearance = TabAppearance.FlatButtons
            ItemSize = New Size(0, 1)
            SizeMode = TabSizeMode.Fixed
         Else
            Appearance = TabAppearance.Normal
            SizeMode = TabSizeMode.Normal
         End If
         PerformLayout()
      End Sub

      Public Overrides ReadOnly Property DisplayRectangle As Rectangle
         Get
            If _hideTabs Then Return New Rectangle(0, 0, Width, Height)
            Return MyBase.DisplayRectangle
         End Get
      End Property

      Protected Overrides Sub OnKeyDown(ke As KeyEventArgs)
         ' Ohne Reiter darf Strg+Tab nicht die Seite wechseln.
         If _hideTabs AndAlso ke.Control AndAlso (ke.KeyCode = Keys.Tab OrElse ke.KeyCode = Keys.PageUp OrElse ke.KeyCode = Keys.PageDown) Then
            ke.Handled = True
            Return
         End If
         MyBase.OnKeyDown(ke)
      End Sub
   End Class
End Namespace
