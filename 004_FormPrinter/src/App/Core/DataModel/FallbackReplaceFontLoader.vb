' Font loader that wraps NativeFontLoader and substitutes Microsoft Sans Serif when loading fails.
' It remembers each family name that could not be loaded and exposes those names through
' ReplacedFontFamilies.
Imports System.Drawing
Imports AppWorkspace

Namespace App.Core.DataModel
    Public Class FallbackReplaceFontLoader
        Implements IFontLoader

        Private ReadOnly _inner As IFontLoader

        Private Const BackupFontName As String = "Microsoft Sans Serif"

        Public Sub New()
            _inner = New NativeFontLoader()
        End Sub

        Private ReadOnly _notLoadableFontFamilies As New HashSet(Of String)()

        Public ReadOnly Property ReplacedFontFamilies As IEnumerable(Of String)
            Get
                Return _notLoadableFontFamilies
            End Get
        End Property

        Public Function LoadFont(familyName As String, size As Single, style As FontStyle, unit As GraphicsUnit, gdiCharSet As Byte, gdiVerticalFont As Boolean) As Font Implements IFontLoader.LoadFont
            Try
                Return _inner.LoadFont(familyName, size, style, unit, gdiCharSet, gdiVerticalFont)
            Catch ex As Exception
                ' Any exception triggers the fallback, and the set ignores repeated names. The
                ' substitute keeps size, style and unit but uses character set 0 and horizontal
                ' text.
                _notLoadableFontFamilies.Add(familyName)

                Return New Font(BackupFontName, size, style, unit, 0, False)
            End Try
        End Function
    End Class
End Namespace
