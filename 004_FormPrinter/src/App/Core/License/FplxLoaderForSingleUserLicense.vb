' Loads single-user licenses from decrypted license XML under the IFplxLicenseLoader contract,
' binding each one to the machine identification and interaction services given to the
' constructor. CanLoadLicense probes by parsing, and LoadLicense parses again and wraps the
' result.
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Interactions

Namespace App.Core.License
Public Class FplxLoaderForSingleUserLicense
    Implements IFplxLicenseLoader
    Private ReadOnly machineIdentification As IMachineIdentificationService
    Private ReadOnly interactions As IUserInteractions

    Sub New(machineIdentification As IMachineIdentificationService, interactions As IUserInteractions)
        Me.machineIdentification = machineIdentification
        Me.interactions = interactions
    End Sub
    ''' <summary>
    ''' The parsed data is discarded; any exception while parsing simply means False.
    ''' </summary>
    Public Function CanLoadLicense(decryptedXmlData As XElement) As Boolean Implements IFplxLicenseLoader.CanLoadLicense
        Try
            SingleUserLicenseData.LoadFromXml(decryptedXmlData)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlike CanLoadLicense, this parses without a guard, so parse errors reach the caller.
    ''' </summary>
    Public Function LoadLicense(decryptedXmlData As XElement) As ILicense Implements IFplxLicenseLoader.LoadLicense
        Dim suld = SingleUserLicenseData.LoadFromXml(decryptedXmlData)
        Return New SingleUserLicense(suld, machineIdentification, interactions)
    End Function
End Class
End Namespace
