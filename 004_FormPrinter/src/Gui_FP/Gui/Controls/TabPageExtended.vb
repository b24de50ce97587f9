' A tab page that adds Shown, Hided and NextButtonClicked events, which other code fires through
' the public RaiseEvent methods. Visual Basic lets an event be raised only from inside its
' declaring class, so these wrappers are the way to fire it from outside.
Namespace Gui_FP.Gui.Controls
    Public Class TabPageExtended
        Inherits System.Windows.Forms.TabPage

        Public Event Shown(ByVal sender As Object, ByVal e As ExtendetEventArgs)
        Public Event Hided(ByVal sender As Object, ByVal e As ExtendetEventArgs)
        Public Event NextButtonClicked(ByVal sender As Object, ByVal e As NextEventArgs)

        Public Sub RaiseEventHided(ByVal sender As Object, ByVal e As TabPageExtended.ExtendetEventArgs)
            RaiseEvent Hided(sender, e)
        End Sub

        Public Sub RaiseEventShown(ByVal sender As Object, ByVal e As TabPageExtended.ExtendetEventArgs)
            RaiseEvent Shown(sender, e)
        End Sub

        Public Sub RaiseEventNextButtonClicked(ByVal sender As Object, ByVal e As TabPageExtended.NextEventArgs)
            RaiseEvent NextButtonClicked(sender, e)
        End Sub

        ''' <summary>
        ''' Handled starts as False. A handler can set it to True, and because every handler gets
        ''' the same args object, the code that raised the event can read it back afterwards.
        ''' </summary>
        Public Class NextEventArgs
            Public Sub New()
                Handled = False
            End Sub
            Public Property Handled As Boolean
        End Class

        ''' <summary>
        ''' Carries whether the page is being displayed for the first time. The value is fixed by
        ''' the constructor and can only be read afterwards.
        ''' </summary>
        Public Class ExtendetEventArgs
            Inherits System.EventArgs

            Private _IsFirstDisplaying As Boolean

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
