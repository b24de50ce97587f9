Namespace App.Common.License
    ''' <summary>
    ''' A licensable function of the program. Two features are equal when their names are equal, so
    ''' the shared instances in Features can be compared with = and found with Contains.
    ''' </summary>
    Public Class Feature
        Public ReadOnly Property Name As String
        Public ReadOnly Property DisplayName As String

        Public Sub New(name As String, displayName As String)
            If name Is Nothing Then Throw New ArgumentNullException(NameOf(name))
            Me.Name = name
            Me.DisplayName = displayName
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, Feature)
            Return other IsNot Nothing AndAlso String.Equals(Name, other.Name, StringComparison.Ordinal)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Name.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

        Public Shared Operator =(left As Feature, right As Feature) As Boolean
            Return Object.Equals(left, right)
        End Operator

        Public Shared Operator <>(left As Feature, right As Feature) As Boolean
            Return Not Object.Equals(left, right)
        End Operator
    End Class
End Namespace
