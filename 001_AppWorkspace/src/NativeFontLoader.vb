''' <summary>
''' Implements IFontLoader by building a new System.Drawing.Font from the given family name, size,
''' style, unit, character set and vertical flag, all passed through unchanged.
''' </summary>
Public Class NativeFontLoader
    Implements IFontLoader
    Public Function LoadFont(ByVal familyName As String, ByVal size As Single, ByVal style As System.Drawing.FontStyle, ByVal unit As System.Drawing.GraphicsUnit, ByVal gdiCharSet As Byte, ByVal gdiVerticalFont As Boolean) As System.Drawing.Font Implements IFontLoader.LoadFont
        Return New Drawing.Font(familyName, size, style, unit, gdiCharSet, gdiVerticalFont)
    End Function
End Class
