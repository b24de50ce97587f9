Namespace App.Common.License
    Public Interface ILicense
        ''' <summary>
        ''' Key of the edition the licence is for (see Edition.Key).
        ''' </summary>
        ReadOnly Property EditionKey As Integer
        ReadOnly Property IsDemo As Boolean
        ''' <summary>
        ''' Text about the licence for the user (holder, key, validity).
        ''' </summary>
        Function GetInfo() As String
        Function Validate() As ValidationResult
    End Interface
End Namespace
