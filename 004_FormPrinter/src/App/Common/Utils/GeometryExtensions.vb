Imports System.Runtime.CompilerServices

Namespace App.Common.Utils
   ''' <summary>
   ''' Extension methods for sizes, rectangles, paddings, fonts, strings and sequences that the
   ''' controls and output tasks use.
   ''' </summary>
   Public Module GeometryExtensions

#Region "Rechtecke und Größen"
      ''' <summary> The rectangle grown by the padding on each side. </summary>
      <Extension()>
      Public Function Widen(r As Rectangle, p As Padding) As Rectangle
         Return Rectangle.FromLTRB(r.Left - p.Left, r.Top - p.Top, r.Right + p.Right, r.Bottom + p.Bottom)
      End Function

      <Extension()>
      Public Function Widen(r As RectangleF, p As Padding) As RectangleF
         Return RectangleF.FromLTRB(r.Left - p.Left, r.Top - p.Top, r.Right + p.Right, r.Bottom + p.Bottom)
      End Function

      ''' <summary> The rectangle grown by amount on each side (shrunk for a negative amount). </summary>
      <Extension()>
      Public Function Widen(r As URectangleF, amount As Single) As URectangleF
         Return New URectangleF(r.X - amount, r.Y - amount, r.Width + 2 * amount, r.Height + 2 * amount)
      End Function

      ''' <summary> The size plus the padding. </summary>
      <Extension()>
      Public Function Widen(s As Size, p As Padding) As Size
         Return New Size(s.Width + p.Horizontal, s.Height + p.Vertical)
      End Function

      ''' <summary> The rectangle made smaller by the padding on each side. </summary>
      <Extension()>
      Public Function Shrink(r As Rectangle, p As Padding) As Rectangle
         Return Rectangle.FromLTRB(r.Left + p.Left, r.Top + p.Top, r.Right - p.Right, r.Bottom - p.Bottom)
      End Function

      <Extension()>
      Public Function Shrink(r As RectangleF, p As Padding) As RectangleF
         Return RectangleF.FromLTRB(r.Left + p.Left, r.Top + p.Top, r.Right - p.Right, r.Bottom - p.Bottom)
      End Function

      ''' <summary> The size less the padding. </summary>
      <Extension()>
      Public Function Shrink(s As Size, p As Padding) As Size
         Return New Size(s.Width - p.Horizontal, s.Height - p.Vertical)
      End Function

      <Extension()>
      Public Function Multiply(r As RectangleF, factor As Single) As RectangleF
         Return New RectangleF(r.X * factor, r.Y * factor, r.Width * factor, r.Height * factor)
      End Function

      <Extension()>
      Public Function Multiply(r As RectangleF, factors As PointF) As RectangleF
         Return New RectangleF(r.X * factors.X, r.Y * factors.Y, r.Width * factors.X, r.Height * factors.Y)
      End Function

      <Extension()>
      Public Function Multiply(s As Size, factor As Single) As Size
         Return New Size(CInt(s.Width * factor), CInt(s.Height * factor))
      End Function

      <Extension()>
      Public Function Multiply(p As Padding, factor As Single) As Padding
         Return New Padding(CInt(p.Left * factor), CInt(p.Top * factor), CInt(p.Right * factor), CInt(p.Bottom * factor))
      End Function

      <Extension()>
      Public Function Multiply(p As Padding, factors As PointF) As Padding
         Return New Padding(CInt(p.Left * factors.X), CInt(p.Top * factors.Y), CInt(p.Right * factors.X), CInt(p.Bottom * factors.Y))
      End Function

      ''' <summary> The smaller width and the smaller height of both sizes. </summary>
      <Extension()>
      Public Function Intersect(s As Size, other As Size) As Size
         Return New Size(Math.Min(s.Width, other.Width), Math.Min(s.Height, other.Height))
      End Function

      ''' <summary> The centre of an area of this size, relative to its top left corner. </summary>
      <Extension()>
      Public Function Middle(s As SizeF) As PointF
         Return New PointF(s.Width / 2, s.Height / 2)
      End Function

      <Extension()>
      Public Function Middle(s As Size) As PointF
         Return New PointF(s.Width / 2.0F, s.Height / 2.0F)
      End Function

      <Extension()>
      Public Function ToRectangle(r As RectangleF) As Rectangle
         Return Rectangle.Round(r)
      End Function

      <Extension()>
      Public Function ToPoint(p As PointF) As Point
         Return Point.Round(p)
      End Function
#End Region

#Region "Werte"
      ''' <summary> The value, moved into [lowerBound, upperBound]. </summary>
      <Extension()>
      Public Function EnsureBetweenBounds(Of T As IComparable(Of T))(value As T, lowerBound As T, upperBound As T) As T
         If value.CompareTo(lowerBound) < 0 Then Return lowerBound
         If value.CompareTo(upperBound) > 0 Then Return upperBound
         Return value
      End Function
#End Region

#Region "Sequenzen"
      ''' <summary> True when the sequence holds exactly one element. </summary>
      <Extension()>
      Public Function IsSingle(Of T)(source As IEnumerable(Of T)) As Boolean
         Return source.Any() AndAlso Not source.Skip(1).Any()
      End Function

      <Extension()>
      Public Function ToReadOnlyList(Of T)(source As IEnumerable(Of T)) As IReadOnlyList(Of T)
         Return source.ToList().AsReadOnly()
      End Function
#End Region

#Region "Texte und Schriften"
      ''' <summary> The part after the last occurrence of separator; the whole text if there is none. </summary>
      <Extension()>
      Public Function SubstringAfterLastIndexOfCharacter(text As String, separator As String) As String
         Dim index = text.LastIndexOf(separator, StringComparison.Ordinal)
         If index < 0 Then Return text
         Return text.Substring(index + separator.Length)
      End Function

      ''' <summary> The text cut to maxLength characters, ending in "..." when it was longer. </summary>
      <Extension()>
      Public Function Truncate(text As String, maxLength As Integer) As String
         If text Is Nothing OrElse text.Length <= maxLength Then Return text
         Return text.Substring(0, Math.Max(0, maxLength - 3)) & "..."
      End Function

      ''' <summary> The same font in another size (points). </summary>
      <Extension()>
      Public Function WithOtherPointSize(font As Font, pointSize As Single) As Font
         Return New Font(font.FontFamily, pointSize, font.Style, GraphicsUnit.Point, font.GdiCharSet, font.GdiVerticalFont)
      End Function
#End Region

#Region "Bilder"
      <Extension()>
      Public Function AsTurboImageRenderer(img As Image) As AppWorkspace.AppWorkspace.TurboImageRenderer
         Return ImageUtils.AsTurboImageRenderer(img)
      End Function
#End Region
   End Module
End Namespace
