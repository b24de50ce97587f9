' Stand-in for the Windows GDI font access (user32 GetDC, gdi32 GetFontData) through which PDFsharp's
' XFont(System.Drawing.Font) reads the font file. Off Windows RenderPdf hands PDFsharp this resolver:
' fontconfig (fc-match) names the TrueType file for a family and style, and the file is read as is.
Imports System.IO
Imports PdfSharp.Fonts

Namespace App.Core.OutputTasks
   Public Class FontconfigFontResolver
      Implements IFontResolver

      Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
         Dim pattern = familyName & If(isBold, ":bold", "") & If(isItalic, ":italic", "") & ":fontformat=TrueType"
         Dim path = FcMatch(pattern)
         If path Is Nothing Then Return Nothing
         ' The face name is the file path; GetFont reads it.
         Return New FontResolverInfo(path)
      End Function

      Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
         Return File.ReadAllBytes(faceName)
      End Function

      Private Shared Function FcMatch(pattern As String) As String
         Dim startInfo As New ProcessStartInfo("fc-match", "-f ""%{file}"" """ & pattern.Replace("""", "") & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
         Using proc = Process.Start(startInfo)
            Dim path = proc.StandardOutput.ReadToEnd().Trim()
            proc.WaitForExit()
            If path = "" OrElse Not File.Exists(path) Then Return Nothing
            Return path
         End Using
      End Function
   End Class
End Namespace
