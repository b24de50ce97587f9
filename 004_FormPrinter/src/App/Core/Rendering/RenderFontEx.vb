' Draws text through GDI so that each character sits centered in a fixed-width cell, whatever the
' font's own spacing. DrawStringEx gets a cached GDI font from GetFontPtr, keyed by font, vertical
' DPI and antialiasing. It fills a per-font glyph width table through SetCharWidth and passes
' per-character advances to ExtTextOut. The static caches are shared by all calls, and
' FlushFontCache deletes the font handles and clears the width tables together.
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Runtime.InteropServices

Namespace App.Core.Rendering
    Public Class RenderFontEx
        ''' <summary>
        ''' Keyed by the Font object. Widths belong to the GDI font handle held in charWidthFont.
        ''' </summary>
        Private Shared charWidthTable As New Dictionary(Of Font, IDictionary(Of Char, Single))
        ''' <summary>
        ''' The GDI font handle each entry of charWidthTable was measured with.
        ''' </summary>
        Private Shared charWidthFont As New Dictionary(Of Font, IntPtr)
        Private Shared fontCache As New Dictionary(Of Integer, IntPtr)

#Region " DrawString, getestet "
        Public Shared Sub DrawStringEx(ByVal dc As IDeviceContext, ByVal s As String, ByVal font As Font, ByVal color As Color, ByVal rect As Rectangle, ByVal charWidth As Single, ByVal useAntialias As Boolean, ByVal dpiX As Integer, ByVal dpiY As Integer)
            Dim ptr As IntPtr

            Try
                ' The Finally releases the HDC even if measuring or drawing throws.
                ptr = dc.GetHdc
                Dim fontPtr As IntPtr = GetFontPtr(ptr, font, useAntialias, dpiY)
                SafeNativeMethods.SelectObject(ptr, fontPtr)

                Dim dx(s.Length - 1) As Integer
                ' Widths are remeasured when the font has no table yet or was measured with a
                ' different handle, for example the same Font at another DPI. The range 'A' to 'z'
                ' is measured up front.
                If Not charWidthTable.ContainsKey(font) OrElse Not charWidthFont(font).Equals(fontPtr) Then
                    Dim lookup As New Dictionary(Of Char, Single)

                    charWidthTable(font) = lookup
                    charWidthFont(font) = fontPtr
                    SetCharWidth(ptr, "A"c, "z"c, lookup)
                End If

                Dim table As Dictionary(Of Char, Single) = charWidthTable(font)

                Dim i As Integer = -1
                Dim deltaX As Single = 0
                Dim currentLeft As Integer = 0
                Dim layoutPoint As Point = New Point(rect.Left, rect.Top)

                For Each c As Char In s
                    ' Characters outside that range are measured one at a time and added to the
                    ' shared table.
                    If Not table.ContainsKey(c) Then
                        SetCharWidth(ptr, c, table)
                    End If

                    ' diff is the offset that centers this glyph in its cell. Example: with
                    ' charWidth 10 and glyph widths 6 and 8, the first glyph gets diff 2, starts
                    ' at 2, and deltaX becomes 8. The second gets a rounded advance of 8 + 1 = 9
                    ' and starts at 11, which is centered in its cell from 10 to 20.
                    Dim diff As Single = (charWidth - table(c)) / 2
                    If i = -1 Then
                        currentLeft = CInt(Math.Round(diff, MidpointRounding.AwayFromZero))
                        layoutPoint = New Point(layoutPoint.X + currentLeft, layoutPoint.Y)
                    Else
                        ' currentLeft tracks the rounded position actually used, so rounding
                        ' errors do not add up along a long string.
                        Dim roundedDeltaX As Integer = CInt(Math.Round(deltaX + diff, MidpointRounding.AwayFromZero))
                        currentLeft = currentLeft + roundedDeltaX
                        ' dx(i) is the advance from character i to character i + 1, so the last
                        ' entry stays zero.
                        dx(i) = roundedDeltaX
                    End If

                    deltaX = charWidth * (i + 2) - currentLeft
                    Dim currentRight As Single = currentLeft + deltaX

                    i += 1
                Next

                UnsafeNativeMethods.SetTextColor(ptr, ColorTranslator.ToWin32(color))
                UnsafeNativeMethods.SetBkMode(ptr, UnsafeNativeMethods.gdiBkMode.TRANSPARENT)
                Dim lprc As UnsafeNativeMethods.RECT
                UnsafeNativeMethods.ExtTextOut(ptr, layoutPoint.X, layoutPoint.Y, 0, lprc, s, s.Length, dx)
            Finally
                dc.ReleaseHdc()
            End Try
        End Sub

        ''' <summary>
        ''' charWidthFont keeps its entries, but with no table left the next DrawStringEx remeasures
        ''' the font and overwrites them.
        ''' </summary>
        Public Shared Sub FlushFontCache()
            For Each ptr As IntPtr In fontCache.Values
                SafeNativeMethods.DeleteObject(ptr)
            Next

            fontCache.Clear()
            charWidthTable.Clear()
        End Sub
#End Region

#Region " Helper, getestet"
        Private Shared Function GetFontPtr(ByVal dc As IntPtr, ByVal font As Font, ByVal useAntialias As Boolean, ByVal dpiY As Integer) As IntPtr
            ' Combines the font hash Xor the DPI hash, shifted left one bit, with the antialias
            ' flag in the lowest bit. For example, 5 becomes 10, or 11 with antialiasing.
            Dim hash As Integer = (font.GetHashCode Xor dpiY.GetHashCode) << 1 Or Convert.ToInt32(useAntialias)
            If Not fontCache.ContainsKey(hash) Then
                Dim charSet As Short
                Dim logFont As New UnsafeNativeMethods.LogFont

                Dim multiplicator As Integer = dpiY

                ' A negative height asks GDI for the character height rather than the cell height,
                ' converted from points to device pixels. For example, 12 pt at 300 dpi gives -(12
                ' * 300) / 72 = -50.
                logFont.nHeight = CInt(-(font.SizeInPoints * multiplicator) / 72)
                logFont.nWidth = 0
                logFont.nEscapement = 0
                logFont.nOrientation = 0
                logFont.fnWeight = If(font.Bold, 700, 400)

                logFont.fdwItalic = Convert.ToByte(font.Italic)
                logFont.fdwUnderline = Convert.ToByte(font.Underline)
                logFont.fdwStrikeOut = Convert.ToByte(font.Strikeout)

                logFont.fdwCharSet = 1
                logFont.fdwOutputPrecision = 0
                logFont.fdwClipPrecision = 0
                logFont.fdwQuality = If(useAntialias, CByte(5), CByte(3)) ' CLEARTYPE_QUALITY or NONANTIALIASED_QUALITY
                logFont.fdwPitchAndFamily = 0
                logFont.lpszFace = New Char(32) {}

                Dim fontName As String = font.Name
                ' The face name is cut to at most 31 characters; unused slots of the array stay
                ' zero.
                charSet = Len(fontName)

                If charSet > 31 Then
                    charSet = 31
                End If

                For i As Integer = 0 To charSet - 1
                    logFont.lpszFace(i) = CChar(fontName.Substring(i + 0, 1))
                Next

                Dim fontPtrLocal As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(logFont))

                Try
                    Marshal.StructureToPtr(logFont, fontPtrLocal, False)
                    Dim fptrFont As IntPtr = UnsafeNativeMethods.CreateFontIndirect(fontPtrLocal)
                    fontCache.Add(hash, fptrFont)
                Catch ex As Exception
                    ' After an exception nothing is cached, so the lookup below finds no entry for
                    ' the key.
                    MsgBox(String.Format("Message={0}", ex.Message), MsgBoxStyle.Critical, Nothing)
                Finally
                    Marshal.FreeHGlobal(fontPtrLocal)
                End Try
            End If

            Return fontCache(hash)
        End Function



        Private Shared Sub SetCharWidth(ByVal hdc As IntPtr, ByVal c As Char, ByVal target As Dictionary(Of Char, Single))
            SetCharWidth(hdc, c, c, target)
        End Sub

        Private Shared Sub SetCharWidth(ByVal hdc As IntPtr, ByVal cFirst As Char, ByVal cLast As Char, ByVal target As Dictionary(Of Char, Single))
            ' Stores A + B + C, the full advance, for each code in the inclusive range. Add throws
            ' on a character already present, which the callers avoid by passing a fresh table or
            ' a character not yet in it.
            Dim first As UInteger = CUInt(AscW(cFirst))
            Dim last As UInteger = CUInt(AscW(cLast))
            Dim abc(last - first) As UnsafeNativeMethods.ABCFloat

            UnsafeNativeMethods.GetCharABCWidthsFloat(hdc, first, last, abc)
            For i As Integer = 0 To abc.Length - 1
                Dim widths As UnsafeNativeMethods.ABCFloat = abc(i)
                target.Add(ChrW(first + i), widths.abcfA + widths.abcfB + widths.abcfC)
            Next i
        End Sub
#End Region
    End Class

End Namespace
