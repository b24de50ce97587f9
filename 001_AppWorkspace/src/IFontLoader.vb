' Declares a way to build a Font from family name, size, style, unit and GDI character-set
' options.
Imports System.Drawing

Public Interface IFontLoader
    Function LoadFont(ByVal familyName As String, ByVal size As Single, ByVal style As FontStyle, _
                      ByVal unit As GraphicsUnit, ByVal gdiCharSet As Byte, ByVal gdiVerticalFont As Boolean) As Font
End Interface
