' Holds the outcome of a licence check; instances come only from the two factories, so a valid
' result carries an empty message and an invalid one the given reason.
Namespace App.Common.License
    ''' <summary>
    ''' Outcome of ILicense.Validate; Message gives the reason of an invalid licence.
    ''' </summary>
    Public Class ValidationResult
        Public ReadOnly Property IsValid As Boolean
        Public ReadOnly Property Message As String

        Private Sub New(isValid As Boolean, message As String)
            Me.IsValid = isValid
            Me.Message = message
        End Sub

        Public Shared Function Valid() As ValidationResult
            Return New ValidationResult(True, "")
        End Function

        Public Shared Function Invalid(message As String) As ValidationResult
            Return New ValidationResult(False, message)
        End Function
    End Class
End Namespace
