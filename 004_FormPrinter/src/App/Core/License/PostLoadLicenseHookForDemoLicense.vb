Imports FormPrinter.App.Common.License
Imports FormPrinter.Gui_FP.Gui.FPWindows

Namespace App.Core.License
    ''' <summary>
    ''' After a demo licence (demo.xml) was loaded at start, tells the user the remaining test days
    ''' and offers to activate a licence (StartupDemoNotification). Other licences are not handled.
    ''' </summary>
    Public Class PostLoadLicenseHookForDemoLicense
        Implements IPostLoadLicenseHook

        Private ReadOnly _licenseActivationService As FplxLicenseActivationService

        Public Sub New(licenseActivationService As FplxLicenseActivationService)
            _licenseActivationService = licenseActivationService
        End Sub

        ''' <summary>
        ''' Nothing when the licence is no demo. Else the activated licence, if the user activated
        ''' one, or the demo licence (an expired one is then refused by SetLicense without a further
        ''' message, since the dialog told it).
        ''' </summary>
        Public Function GetPostLoadHandledLicense(currentLicense As ILicense, licenseManager As ILicenseManager) As ILicense Implements IPostLoadLicenseHook.GetPostLoadHandledLicense
            Dim demoLicense = TryCast(currentLicense, DemoLicense)
            If demoLicense Is Nothing Then Return Nothing

            Using notification As New StartupDemoNotification(demoLicense, _licenseActivationService)
                If notification.ShowDialog() = DialogResult.Ignore Then
                    ' The activation dialog has already set the new licence.
                    Return licenseManager.License
                End If
            End Using

            Return demoLicense
        End Function
    End Class
End Namespace
