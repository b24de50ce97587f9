Imports System.Runtime.InteropServices

Namespace Gui_FP.GuiLogic.Printing
    ''' <summary>
    ''' Windows calls of the print dialog's link to the printer driver's own dialog (Windows only; the
    ''' link is hidden elsewhere).
    ''' </summary>
    Friend NotInheritable Class SafeNativeMethods
        Private Sub New()
        End Sub

        <DllImport("winspool.drv", CharSet:=CharSet.Auto, SetLastError:=True)>
        Friend Shared Function DocumentProperties(hWnd As IntPtr, hPrinter As IntPtr, pDeviceName As String, pDevModeOutput As IntPtr, pDevModeInput As IntPtr, fMode As Integer) As Integer
        End Function
    End Class

    Friend NotInheritable Class UnsafeNativeMethods
        Private Sub New()
        End Sub

        <DllImport("kernel32.dll", ExactSpelling:=True)>
        Friend Shared Function GlobalLock(handle As IntPtr) As IntPtr
        End Function

        <DllImport("kernel32.dll", ExactSpelling:=True)>
        Friend Shared Function GlobalUnlock(handle As IntPtr) As Boolean
        End Function

        <DllImport("kernel32.dll", ExactSpelling:=True)>
        Friend Shared Function GlobalFree(handle As IntPtr) As IntPtr
        End Function
    End Class
End Namespace
