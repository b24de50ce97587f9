Namespace Gui_FP.Gui.Controls

   ''' <summary>
   ''' One page of a setup wizard (SetupWindowBase shows it in its page panel). Like
   ''' TabPageExtended, its Shown, Hided and NextButtonClicked events are raised by the window.
   ''' </summary>
   Public Class SetupPage
      Inherits UserControl

      Public Event Shown(ByVal sender As Object, ByVal e As ExtendetEventArgs)
      Public Event Hided(ByVal sender As Object, ByVal e As ExtendetEventArgs)
      Public Event NextButtonClicked(ByVal sender As Object, ByVal e As NextEventArgs)

      Public Sub RaiseEventHided(ByVal sender As Object, ByVal e As ExtendetEventArgs)
         RaiseEvent Hided(sender, e)
      End Sub

      Public Sub RaiseEventShown(ByVal sender As Object, ByVal e As ExtendetEventArgs)
         RaiseEvent Shown(sender, e)
      End Sub

      Public Sub RaiseEventNextButtonClicked(ByVal sender As Object, ByVal e As NextEventArgs)
         RaiseEvent NextButtonClicked(sender, e)
      End Sub

      Public Class NextEventArgs
         ''' <summary> Set by a handler to keep the wizard on the current page. </summary>
         Public Property Handled As Boolean
      End Class

      Public Class ExtendetEventArgs
         Inherits System.EventArgs

         Private ReadOnly _IsFirstDisplaying As Boolean

         Public ReadOnly Property IsFirstDisplaying() As Boolean
            Get
               Return _IsFirstDisplaying
            End Get
         End Property

         Public Sub New(ByVal IsFirstDisplaying As Boolean)
            _IsFirstDisplaying = IsFirstDisplaying
         End Sub
      End Class
   End Class
End Namespace
