Imports System.Runtime.InteropServices

Namespace Gui_FP.Gui.Theme
Public Class SetupWindowStyle

    ' extends the window into the client area
    <DllImport("dwmapi.dll", PreserveSig:=False)> _
    Public Shared Sub DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, _
    ByRef Margins As MARGINS)
    End Sub

    ' value indicating whether the composition is enabled
    <DllImport("dwmapi.dll", PreserveSig:=False)> _
    Public Shared Function DwmIsCompositionEnabled() As Boolean
    End Function

    ' sets the attributes for a window
    <DllImport("UxTheme.dll")> _
    Public Shared Function SetWindowThemeAttribute( _
    ByVal hWnd As IntPtr, _
    ByVal wtype As WindowThemeAttributeType, _
    ByRef attributes As WTA_OPTIONS, _
    ByVal size As UInt32 _
    ) As Int32
    End Function

    ' remove window icons, text or all
    ' (see "Using Visual Styles and Theming" in MSDN)
    Public Shared WTNCA_NODRAWCAPTION As UInt32 = &H1
    Public Shared WTNCA_NODRAWICON As UInt32 = &H2
    Public Shared WTNCA_NOSYSMENU As UInt32 = &H4
    Public Shared WTNCA_NOMIRRORHELP As UInt32 = &H8

    ' enumeration for the setting of the window attributes
    Public Enum WindowThemeAttributeType
        WTA_NONCLIENT = 1
    End Enum

    ' defines margins for the extension
    Public Structure MARGINS
        Public Left As Int32
        Public Right As Int32
        Public Top As Int32
        Public Bottom As Int32
    End Structure

    ' options for the various attributes
    Public Structure WTA_OPTIONS
        ''' <summary>
        ''' Flags gives the new values and Mask selects which flags are changed.
        ''' </summary>
        Public Flags As UInt32
        Public Mask As UInt32
    End Structure
End Class
End Namespace
