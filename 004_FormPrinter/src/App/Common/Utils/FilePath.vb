' Wraps a non-null path string as an immutable value with ordinal, case-sensitive equality and a
' hash code that agrees with it, plus a widening conversion back to String for APIs that take
' plain paths.
Namespace App.Common.Utils

    Public Class FilePath
        Private ReadOnly _Path As String

        Public ReadOnly Property Path As String
            Get
                Return _Path
            End Get
        End Property

        Public Sub New(ByVal path As String)
            If path Is Nothing Then Throw New ArgumentNullException("path")
            Me._Path = path
        End Sub

        Public Shared Widening Operator CType(ByVal source As FilePath) As String
            Return source.Path
        End Operator

        ''' <summary>
        ''' Joins the two strings directly with no separator, e.g. "C:\out" &amp; "a.png" gives
        ''' "C:\outa.png".
        ''' </summary>
        Public Shared Operator &(ByVal a As FilePath, ByVal b As FilePath) As FilePath
            Return New FilePath(a.Path + b.Path)
        End Operator

        Public Overloads Function Equals(ByVal other As FilePath) As Boolean
            Return String.Equals(_Path, other._Path)
        End Function
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Object.ReferenceEquals(Nothing, obj) Then
                Return False
            End If

            Return (TypeOf obj Is FilePath) AndAlso (Equals(DirectCast(obj, FilePath)))
        End Function
        Public Overrides Function GetHashCode() As Integer
            If Me._Path Is Nothing Then
                Return 0
            End If

            Return Me._Path.GetHashCode()
        End Function

        ''' <summary>
        ''' Appends a type tag, so use Path or the String conversion where an actual path is needed.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0} [FilePath]", Path)
        End Function
    End Class

End Namespace
