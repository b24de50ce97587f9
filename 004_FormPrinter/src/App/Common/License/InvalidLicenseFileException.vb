Namespace App.Common.License
    ''' <summary>
    ''' The licence file cannot be read: damaged, manipulated or of an unknown format.
    ''' </summary>
    <Serializable>
    Public Class InvalidLicenseFileException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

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
