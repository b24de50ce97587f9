Imports System.Runtime.InteropServices

Friend Class SafeNativeMethods
    ''' <summary>
    ''' SetLastError lets the caller read the error with Marshal.GetLastWin32Error when the call
    ''' returns 0.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)>
    Public Shared Function GetScrollInfo(ByVal hWnd As IntPtr, <MarshalAs(UnmanagedType.I4)>
        ByVal fnBar As NativeMethods.SBOrientation, <MarshalAs(UnmanagedType.Struct)> ByRef lpsi As NativeMethods.SCROLLINFO) As Integer
    End Function

End Class

Friend Class NativeMethods

    Public Enum SBOrientation As Integer
        SB_HORZ = &H0
        SB_VERT = &H1
        ''' <summary>
        ''' With SB_CTL, hWnd must be the scroll bar control itself, not its parent window.
        ''' </summary>
        SB_CTL = &H2
        SB_BOTH = &H3
    End Enum

    ''' <summary>
    ''' Field order and types follow the Win32 SCROLLINFO layout. Set cbSize to Marshal.SizeOf
    ''' of this structure before the call. fMask selects which fields are read or filled.
    ''' </summary>
    <Serializable>
    Public Structure SCROLLINFO
        Public cbSize As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public fMask As ScrollInfoMask
        Public nMin As Integer
        Public nMax As Integer
        Public nPage As UInteger
        Public nPos As Integer
        Public nTrackPos As Integer
    End Structure

    Public Enum ScrollInfoMask As UInteger
        SIF_RANGE = &H1
        SIF_PAGE = &H2
        SIF_POS = &H4
        SIF_DISABLENOSCROLL = &H8
        SIF_TRACKPOS = &H10
        ''' <summary>
        ''' SIF_ALL leaves out SIF_DISABLENOSCROLL, which only has an effect when scroll info is
        ''' set.
        ''' </summary>
        SIF_ALL = (SIF_RANGE Or SIF_PAGE Or SIF_POS Or SIF_TRACKPOS)
    End Enum

End Class

Friend Class UnsafeNativeMethods

    ''' <summary>
    ''' Members are nIndex arguments for GetDeviceCaps and must be converted to Integer when
    ''' passed.
    ''' </summary>
    Public Enum DeviceCap As Integer
        DRIVERVERSION = 0 ' Device driver version
        TECHNOLOGY = 2 ' Device classification
        HORZSIZE = 4 ' Horizontal size in millimeters
        VERTSIZE = 6 ' Vertical size in millimeters
        HORZRES = 8 ' Horizontal width in pixels
        VERTRES = 10 ' Vertical width in pixels
        BITSPIXEL = 12 ' Number of bits per pixel
        PLANES = 14 ' Number of planes
        NUMBRUSHES = 16 ' Number of brushes the device has
        NUMPENS = 18 ' Number of pens the device has
        NUMMARKERS = 20 ' Number of markers the device has
        NUMFONTS = 22 ' Number of fonts the device has
        NUMCOLORS = 24 ' Number of colors the device supports
        PDEVICESIZE = 26 ' Size required for device descriptor
        CURVECAPS = 28 ' Curve capabilities
        LINECAPS = 30 ' Line capabilities
        POLYGONALCAPS = 32 ' Polygonal capabilities
        TEXTCAPS = 34 ' Text capabilities
        CLIPCAPS = 36 ' Clipping capabilities
        RASTERCAPS = 38 ' Bitblt capabilities
        ASPECTX = 40 ' Length of the X leg
        ASPECTY = 42 ' Length of the Y leg
        ASPECTXY = 44 ' Length of the hypotenuse
        SHADEBLENDCAPS = 45 ' Shading and Blending caps
        LOGPIXELSX = 88 ' Logical pixels/inch in X
        LOGPIXELSY = 90 ' Logical pixels/inch in Y
        SIZEPALETTE = 104 ' Number of entries in physical palette
        NUMRESERVED = 106 ' Number of reserved entries in palette
        COLORRES = 108 ' Actual color resolution
        ' Printing related DeviceCaps. These replace the appropriate Escapes
        PHYSICALWIDTH = 110 ' Physical Width in device units
        PHYSICALHEIGHT = 111 ' Physical Height in device units
        PHYSICALOFFSETX = 112 ' Physical Printable Area x margin
        PHYSICALOFFSETY = 113 ' Physical Printable Area y margin
        SCALINGFACTORX = 114 ' Scaling factor x
        SCALINGFACTORY = 115 ' Scaling factor y
        VREFRESH = 116 ' Current vertical refresh rate of the display device (for displays only) in Hz
        DESKTOPVERTRES = 117 ' Horizontal width of entire desktop in pixels
        DESKTOPHORZRES = 118 ' Vertical height of entire desktop in pixels
        BLTALIGNMENT = 119 ' Preferred blt alignment
    End Enum

    ''' <summary>
    ''' ExactSpelling holds because GetAncestor and IsZoomed have no A or W variants.
    ''' </summary>
    <DllImport("user32.dll", ExactSpelling:=True, CharSet:=CharSet.Auto)>
    Public Shared Function GetAncestor(ByVal hWnd As IntPtr, ByVal flags As Integer) As IntPtr
    End Function

    <DllImport("user32.dll", ExactSpelling:=True, CharSet:=CharSet.Auto)>
    Public Shared Function IsZoomed(ByVal hWnd As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll")>
    Public Shared Function GetDeviceCaps(ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer
    End Function
End Class
