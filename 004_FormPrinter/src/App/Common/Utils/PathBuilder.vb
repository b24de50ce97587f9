' Builds a set of file paths from one format pattern, then finds a shared numeric suffix that
' makes the whole set new on disk. BuildPaths must run first: it formats the pattern once per
' parameter set, turning an escaped {{0}} into a {0} slot. Paths fills that slot from index
' through DuplicationWrapper and is recomputed on every read, so NoFileExists sees each index that
' SetPathsWithNoFileExists tries.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace App.Common.Utils
    Public Class PathBuilder
        Implements IPathBuilder

        Private pathsWithIndexPlaceholder As IEnumerable(Of String)
        ''' <summary>
        ''' Applied only when index is non-empty; e.g. " ({0})" with index 2 puts " (2)" into each
        ''' path.
        ''' </summary>
        Property DuplicationWrapper As String = "{0}"
        Private ReadOnly pattern As String


        Private index As String = ""

        Private ReadOnly Property CurrentDuplicationWrapper As String
            Get
                If index = "" Then Return "{0}" Else Return DuplicationWrapper
            End Get
        End Property

        Public ReadOnly Property Paths As IEnumerable(Of FilePath) Implements IPathBuilder.Paths
            Get
                If pathsWithIndexPlaceholder Is Nothing Then Throw New InvalidOperationException("Die Pfade wurden noch nicht generiert")
                ' Without a literal {{0}} in the pattern there is no slot for the index, so any
                ' non-empty index is refused here.
                If index <> "" And Not pattern.Contains("{{0}}") Then Throw New InvalidOperationException("Im PfadPattern wurde kein Platzhalter ({{0}}) für Ausweichmöglichkeiten bei Konflikten für existierende Pfade definiert")

                'remove placeholder if index is zero
                Dim indexWithPlaceholder As String = String.Format(CurrentDuplicationWrapper, index)
                ' Example: pattern "C:\out\{0}{{0}}.png" with parameter "a" was stored as
                ' "C:\out\a{0}.png"; index "" gives "C:\out\a.png", index "3" with wrapper "_{0}"
                ' gives "C:\out\a_3.png".
                Return pathsWithIndexPlaceholder.Select(Function(path) String.Format(path, indexWithPlaceholder)) _
                                                .Select(Function(v) New FilePath(v))
            End Get
        End Property

        Public ReadOnly Property NoFileExists As Boolean Implements IPathBuilder.NoFileExists
            Get
                Return Not Paths.Any(Function(path) File.Exists(path))
            End Get
        End Property

        ''' <summary>
        ''' Prüft, ob der Pfad, über den eingegeben <see cref="pattern"/>, plus der eventuell vorhandenen Parameter,
        ''' unabhängig von der Groß- und Kleinschreibung, genau dem Pfad auf der Festplatte entspricht.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AllPathEqualWithPathPattern As Boolean Implements IPathBuilder.AllPathEqualWithPathPattern
            Get
                ' Strips single-digit placeholders, plain or escaped; true when every built path
                ' equals the stripped pattern, e.g. when all parameters were empty, and also when
                ' no paths were built.
                Dim fullFilePath As New FilePath(Regex.Replace(pattern, "\{?\{\d\}\}?", ""))
                Return Paths.All(Function(p) p.Equals(fullFilePath))
            End Get
        End Property

        Public Sub New(ByVal pattern As String)
            If pattern Is Nothing Then Throw New ArgumentNullException("pattern")
            Me.pattern = pattern
        End Sub

        Public Sub BuildPaths(ByVal indexes As System.Collections.Generic.IEnumerable(Of System.Collections.Generic.IEnumerable(Of String))) Implements IPathBuilder.BuildPaths
            Me.pathsWithIndexPlaceholder = indexes.Select(Function(params) String.Format(pattern, params.Select(Function(p) RemoveInvalidFilePathChars(p)).ToArray())).ToArray()
        End Sub

        Public Sub SetPathsWithNoFileExists() Implements IPathBuilder.SetPathsWithNoFileExists
            If Not NoFileExists Then
                Dim index As Integer = 0
                ' One index is shared by all paths, counting up from 1 until none of them exists;
                ' Paths throws on the first pass if the pattern lacks a {{0}} slot.
                Do
                    index += 1
                    Me.index = CStr(index)
                Loop Until NoFileExists
            End If
        End Sub


        Private Shared Function RemoveInvalidFilePathChars(ByVal str As String) As String
            ' The Static regex is built on the first call and reused; each character not allowed
            ' in a file name becomes a space, so a parameter cannot split the name into folders.
            Static RemoveInvalidFilePathCharsRegex As New Regex(String.Format("[{0}]", Regex.Escape(New String(Path.GetInvalidFileNameChars))))
            Return RemoveInvalidFilePathCharsRegex.Replace(str, " ")
        End Function


        ''' <summary>
        ''' Cleans each value, then suffixes every occurrence of a repeated value, the first one
        ''' included, with _1, _2 and so on in input order, e.g. "a", "b", "a" gives "a_1", "b",
        ''' "a_2".
        ''' </summary>
        Public Shared Function GetUniqueValidIndexes(ByVal data As IEnumerable(Of String)) As IEnumerable(Of String)
            Dim strArray As String() = data.Select(Function(elem) RemoveInvalidFilePathChars(elem)).ToArray()
            Dim dict As New Dictionary(Of String, Boolean)
            Dim counters As New Dictionary(Of String, Integer)

            Dim current As String
            For Each current In strArray
                If dict.ContainsKey(current) Then
                    dict(current) = True
                    If Not counters.ContainsKey(current) Then counters.Add(current, 1)
                Else
                    dict.Add(current, False)
                End If
            Next

            Dim i As Integer
            Dim index As Integer
            For i = 0 To strArray.Count - 1
                Dim elem As String = strArray(i)
                If dict(elem) Then
                    'Unterstrich-Index anhängen
                    index = counters(elem)
                    strArray(i) = String.Format("{0}_{1}", elem, index)

                    'Indez weiterschalten
                    counters(elem) += 1
                End If
            Next

            Return strArray
        End Function

    End Class
End Namespace
