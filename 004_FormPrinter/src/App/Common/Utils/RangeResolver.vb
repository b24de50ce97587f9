Imports System.Text.RegularExpressions

Namespace App.Common.Utils
    ''' <summary>
    ''' Reads page and record ranges as the user types them: a number ("3"), a range ("3-5"), and for
    ''' lists several of them separated by commas ("1,3-5").
    ''' </summary>
    Public NotInheritable Class RangeResolver

        Private Shared ReadOnly RangePattern As New Regex("^\s*(\d+)\s*(?:-\s*(\d+)\s*)?$")

        Private Sub New()
        End Sub

        ''' <summary>
        ''' "3-5" gives 3 to 5, "3" gives 3 to 3.
        ''' </summary>
        ''' <exception cref="FormatException">Not a number or range, or the range runs backwards.</exception>
        Public Shared Function ParseRange(s As String) As Range(Of Integer)
            Dim m = RangePattern.Match(If(s, ""))
            If Not m.Success Then Throw New FormatException($"""{s}"" ist keine gültige Zahl und kein gültiger Bereich (z.B. 3-5).")
            Dim lower, upper As Integer
            If Not Integer.TryParse(m.Groups(1).Value, lower) Then Throw New FormatException($"""{m.Groups(1).Value}"" ist zu groß.")
            upper = lower
            If m.Groups(2).Success AndAlso Not Integer.TryParse(m.Groups(2).Value, upper) Then Throw New FormatException($"""{m.Groups(2).Value}"" ist zu groß.")
            If lower > upper Then Throw New FormatException($"Im Bereich ""{s.Trim()}"" ist der Anfang größer als das Ende.")
            Return Range.Create(lower, upper)
        End Function

        Public Shared Function TryParseRange(s As String, ByRef range As Range(Of Integer)) As Boolean
            Try
                range = ParseRange(s)
                Return True
            Catch ex As FormatException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' All numbers of a comma separated list of numbers and ranges, in the order given, repeats
        ''' kept: "1,3-5,3" gives 1, 3, 4, 5, 3. An empty text gives no numbers.
        ''' </summary>
        ''' <exception cref="FormatException">A part is not a number or range.</exception>
        Public Shared Function ParseAndResolveRanges(s As String) As IEnumerable(Of Integer)
            If String.IsNullOrWhiteSpace(s) Then Return Array.Empty(Of Integer)()
            Return s.Split(","c).
                Select(Function(part) ParseRange(part)).
                SelectMany(Function(r) Enumerable.Range(r.LowerBound, r.UpperBound - r.LowerBound + 1)).
                ToArray()
        End Function
    End Class
End Namespace
