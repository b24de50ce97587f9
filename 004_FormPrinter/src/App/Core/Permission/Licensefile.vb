' Common contract for every license source, with the edition and license-type enums and the
' exception raised when a license file cannot be loaded or verified. LicenseManager indexes its
' feature tables by the integer values of Editionen, so renumbering them changes which features
' each edition gets.
Namespace App.Core.Permission


    Public Interface Licensefile

        Enum LicenseTypes
            Normal = 0
            Limited = 1
            LimitedToPayment = 2
        End Enum

        Enum Editionen
            Freeware = 0
            Professional = 1
            Business = 2
        End Enum

#Region " Properties "
        ReadOnly Property LicenseCount() As Integer

        ReadOnly Property Comment() As String 'Public Comments only

        ReadOnly Property Edition() As Editionen

        ReadOnly Property StartDate() As Date?
        ReadOnly Property LicenseType() As LicenseTypes
        ''' <summary>
        ''' Nothing means the license has no expiry, and LicenseManager then skips every end-date
        ''' check.
        ''' </summary>
        ReadOnly Property EndDate() As Date?
        ReadOnly Property Key() As String
        ReadOnly Property RegistriertFür() As String
        ReadOnly Property IsDemo() As Boolean
#End Region

        <Serializable()> _
        <DebuggerNonUserCode()> _
        Class InvalidLicenseFileException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal innerException As Exception)
                MyBase.New(message, innerException)
            End Sub
        End Class

    End Interface
End Namespace
