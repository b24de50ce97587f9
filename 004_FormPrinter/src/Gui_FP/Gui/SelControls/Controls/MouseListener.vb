' Raises MouseDown for each mouse-button press that passes through the application's message loop,
' before the target window receives it. The constructor registers the instance as a message filter
' and Dispose removes it. In between, PreFilterMessage maps press messages to a button, reads the
' cursor position, and returns the handlers' Handled flag to Windows Forms.
Namespace Gui_FP.Gui.SelControls.Controls
    ''' <summary>
    ''' Meldet jeden Mausklick im Programm (alle Fenster des Prozesses), solange die Instanz lebt.
    ''' Setzt ein Handler e.Handled, wird der Klick nicht an das Ziel-Steuerelement weitergegeben.
    ''' Location ist in Bildschirmkoordinaten.
    ''' </summary>
    Public NotInheritable Class MouseListener
        Implements IMessageFilter, IDisposable

        ''' <summary>
        ''' These are client-area presses. Button-up and double-click messages are not listed, so
        ''' they pass through unreported.
        ''' </summary>
        Private Const WM_LBUTTONDOWN As Integer = &H201
        Private Const WM_RBUTTONDOWN As Integer = &H204
        Private Const WM_MBUTTONDOWN As Integer = &H207
        ''' <summary>
        ''' These are non-client presses, such as on the title bar or border. No non-client middle
        ''' press is mapped.
        ''' </summary>
        Private Const WM_NCLBUTTONDOWN As Integer = &HA1
        Private Const WM_NCRBUTTONDOWN As Integer = &HA4

        ''' <summary>
        ''' Set once, so that a second Dispose does not try to remove the filter again.
        ''' </summary>
        Private disposed As Boolean

        Public Event MouseDown As EventHandler(Of HandledMouseEventArgs)

        Public Sub New()
            Application.AddMessageFilter(Me)
        End Sub

        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Dim button As MouseButtons
            Select Case m.Msg
                Case WM_LBUTTONDOWN, WM_NCLBUTTONDOWN
                    button = MouseButtons.Left
                Case WM_RBUTTONDOWN, WM_NCRBUTTONDOWN
                    button = MouseButtons.Right
                Case WM_MBUTTONDOWN
                    button = MouseButtons.Middle
                Case Else
                    Return False
            End Select
            ' The position is read when the message is filtered, in screen coordinates, rather
            ' than taken from lParam.
            Dim pos = Control.MousePosition
            Dim e As New HandledMouseEventArgs(button, 1, pos.X, pos.Y, 0)
            RaiseEvent MouseDown(Me, e)
            ' Returning True makes Windows Forms drop the message. Every handler gets the same e,
            ' so the last one to set Handled decides.
            Return e.Handled
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If disposed Then Return
            disposed = True
            Application.RemoveMessageFilter(Me)
        End Sub

    End Class
End Namespace
