' Sends window messages through user32 SendMessage and returns IntPtr.Zero instead of throwing
' when the library or its entry point cannot be loaded. The two IntPtr overloads wrap the handle
' in a HandleRef and forward to the HandleRef overload, so all three share that fallback.
Imports System.Runtime.InteropServices

Namespace Gui_FP.Gui.SelControls
    ''' <summary>
    ''' Fenstermeldungen an Eingabe-Steuerelemente (user32 SendMessage). Wo user32 fehlt (Mono unter
    ''' Linux), bleibt die Meldung ohne Wirkung und es wird IntPtr.Zero geliefert.
    ''' </summary>
    Friend NotInheritable Class NativeMethods

        Private Sub New()
        End Sub

        ''' <summary>
        ''' With CharSet.Auto, the runtime binds the Unicode SendMessageW on Windows.
        ''' </summary>
        <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
        Private Shared Function SendMessageNative(hWnd As HandleRef, msg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr
        End Function

        Friend Shared Function SendMessage(hWnd As HandleRef, msg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr
            ' Only load failures are caught. Exceptions raised inside a call that was found still
            ' propagate to the caller.
            Try
                Return SendMessageNative(hWnd, msg, wParam, lParam)
            Catch ex As DllNotFoundException
                Return IntPtr.Zero
            Catch ex As EntryPointNotFoundException
                Return IntPtr.Zero
            End Try
        End Function

        Friend Shared Function SendMessage(hWnd As IntPtr, msg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr
            Return SendMessage(New HandleRef(Nothing, hWnd), msg, wParam, lParam)
        End Function

        ''' <summary>
        ''' CUInt throws OverflowException for a negative msg such as -1. wParam and lParam are
        ''' widened to IntPtr with their sign kept.
        ''' </summary>
        Friend Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As Integer, lParam As Integer) As IntPtr
            Return SendMessage(New HandleRef(Nothing, hWnd), CUInt(msg), New IntPtr(wParam), New IntPtr(lParam))
        End Function

    End Class
End Namespace
