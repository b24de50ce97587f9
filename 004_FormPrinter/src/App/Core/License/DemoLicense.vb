' Implements a time-limited trial license. It wraps a DemoLicenseData record, always reports
' itself as a demo and works out its validity from the trial start date. RemainingDays counts
' whole calendar days since StartDate against the fixed trial length. Validate rejects the license
' once that count reaches zero.
Imports FormPrinter.App.Common.License

Namespace App.Core.License
    Public Class DemoLicense
        Implements ILicense

        Private ReadOnly licenseData As DemoLicenseData

        Public Const MaxLicenseDays As Integer = 10

        Public Sub New(licenseData As DemoLicenseData)
            Me.licenseData = licenseData
        End Sub

        Public Shared Function CreateForEdition(edition As Edition) As DemoLicense
            Return New DemoLicense(New DemoLicenseData(edition.Key))
        End Function

        Public ReadOnly Property EditionKey As Integer Implements ILicense.EditionKey
            Get
                Return licenseData.EditionKey
            End Get
        End Property

        Public Function GetInfo() As String Implements ILicense.GetInfo
            Return "Unlizenzierte Testversion."
        End Function

        Public ReadOnly Property IsDemo As Boolean Implements ILicense.IsDemo
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property RemainingDays As Integer
            Get
                ' Only calendar dates are compared, so the time of day is ignored. A start 3 days
                ' ago gives 10 - 3 = 7, and any start 10 or more days back clamps to 0.
                Dim alreadyUsedDays = (Now.Date - licenseData.StartDate.Date).Days
                Return Math.Max(0, MaxLicenseDays - alreadyUsedDays)
            End Get
        End Property

        Public Overridable Function Validate() As ValidationResult Implements ILicense.Validate
            If RemainingDays = 0 Then
                Return ValidationResult.Invalid("Der Testzeitraum ist abgelaufen")
            End If

            Return ValidationResult.Valid()
        End Function
    End Class
End Namespace
