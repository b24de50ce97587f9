' Provides the fallback license for unlicensed, non-commercial use: it is never a demo, always
' validates and reports edition key 0.
Imports FormPrinter.App.Common.License

Namespace App.Core.License
    Public Class FreeLicense
        Implements ILicense

        Public ReadOnly Property IsDemo As Boolean Implements ILicense.IsDemo
            Get
                Return False
            End Get
        End Property

        Public Function GetInfo() As String Implements ILicense.GetInfo
            Return "Unlizenzierte Version." + vbNewLine +
                "Nur für nicht gewerbliche Nutzung."
        End Function

        Public Function Validate() As ValidationResult Implements ILicense.Validate
            Return ValidationResult.Valid()
        End Function

        Public ReadOnly Property EditionKey As Integer Implements ILicense.EditionKey
            Get
                ' Fixed rather than read from data, unlike the demo and single-user licenses.
                Return 0
            End Get
        End Property
    End Class
End Namespace
