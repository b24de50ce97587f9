Namespace App.Common.License
    ''' <summary>
    ''' A licence was read but is not valid (e.g. expired); the message tells the user why.
    ''' </summary>
    <Serializable>
    Public Class LicenseValidationException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
End Namespace
