Imports System.Runtime.InteropServices

Namespace App.Core.DataConnect.Provider
    ''' <summary>
    ''' Fensterfunktionen für das Fenster der Tabellenkalkulation. Wo user32 fehlt (Mono/Linux),
    ''' bleibt der Aufruf ohne Wirkung.
    ''' </summary>
    Friend NotInheritable Class NativeMethods
        <DllImport("user32.dll", EntryPoint:="ShowWindow")>
        Private Shared Function ShowWindowNative(hWnd As IntPtr, nCmdShow As Integer) As Boolean
        End Function

        Public Shared Function ShowWindow(hWnd As Integer, nCmdShow As Integer) As Boolean
            Try
                Return ShowWindowNative(New IntPtr(hWnd), nCmdShow)
            Catch ex As DllNotFoundException
                Return False
            Catch ex As EntryPointNotFoundException
                Return False
            End Try
        End Function
    End Class
End Namespace
