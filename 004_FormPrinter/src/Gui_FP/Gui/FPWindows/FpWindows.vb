' Two license dialogs in German. StartupDemoNotification shows which edition the trial covers and
' how many days are left, and it offers to continue the demo, open the editions web page, or
' activate a license. TestFeatureInDemoModus asks before a feature that needs a higher edition is
' used. It can swap the license manager's license for a demo of that edition, or start license
' activation. Both dialogs pass the license activation service on to the ActivateLicense dialog.
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.License

Namespace Gui_FP.Gui.FPWindows
Public Class StartupDemoNotification
    Private ReadOnly _licenseActivationService As FplxLicenseActivationService
    Private ReadOnly _demoLicense As DemoLicense

    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(demoLicense As DemoLicense, licenseActivationService As FplxLicenseActivationService)
        Me.New()
        _demoLicense = demoLicense
        _licenseActivationService = licenseActivationService
        ' The edition key stored in the demo license is resolved to an edition, which is then
        ' named in the header text.
        Dim Edition = Editions.GetByEditionKey(demoLicense.EditionKey)

        L_HeaderMsg.Text = $"Dieses ist die Testversion der {Edition}-Edition."

        ' A value of zero or less means the trial is over, so continuing in demo mode is disabled.
        ' Otherwise the plural ending is chosen from the count: 1 gives "Tag" and 3 gives "Tage".
        Select Case demoLicense.RemainingDays
            Case Is <= 0
                L_RemainingDays.Text = $"Der Testzeitraum ist abgelaufen."
                B_OpenInDemo.Enabled = False
            Case Else
                L_RemainingDays.Text = $"Sie können den FormPrinter noch {demoLicense.RemainingDays} Tag{If(demoLicense.RemainingDays <> 1, "e", "")} lang testen."
        End Select
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub B_OpenInDemo_Click(sender As Object, e As EventArgs) Handles B_OpenInDemo.Click
        Me.Close()
    End Sub

    Private Shared Sub LL_Buy_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_Buy.LinkClicked
        Dialogs.Dialogs.OpenUrl(Weblinks.UrlEditionen)
    End Sub

    Private Sub B_ActivateLicense_Click(sender As Object, e As EventArgs) Handles B_ActivateLicense.Click
        Using activateLicenseDialog As New ActivateLicense(_demoLicense, _licenseActivationService)
            If activateLicenseDialog.ShowDialog(Me) = DialogResult.OK Then
                ' Ignore, rather than the preset OK, marks that a license was activated instead of
                ' the demo being continued.
                Me.DialogResult = DialogResult.Ignore
                Me.Close()
            End If
        End Using
    End Sub
End Class

Public Class TestFeatureInDemoModus
    Private ReadOnly _licenseActivationService As FplxLicenseActivationService
    Private ReadOnly _licenseManager As ILicenseManager
    Private ReadOnly _requiredEdition As Edition

    Private Sub New()
        Me.InitializeComponent()
    End Sub

    Public Sub New(requiredEdition As Edition, licenseActivationService As FplxLicenseActivationService, licenseManager As ILicenseManager)
        Me.New()
        _requiredEdition = requiredEdition
        _licenseManager = licenseManager
        _licenseActivationService = licenseActivationService

        L_Description.Text = $"Testen Sie die {requiredEdition.Name}-Edition. " &
                             $"Wenn Sie den FormPrinter neu starten, sind Sie wieder im normalen Modus."
    End Sub

    Private Sub B_OpenInDemo_Click(sender As Object, e As EventArgs) Handles B_OpenInDemo.Click
        ' The demo license created for the required edition replaces the current license in the
        ' license manager.
        _licenseManager.SetLicense(DemoLicense.CreateForEdition(_requiredEdition))

        CloseWithSuccess()
    End Sub

    Private Sub CloseWithSuccess()
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub B_BuyLicense_Click(sender As Object, e As EventArgs) Handles B_BuyLicense.Click
        Dialogs.Dialogs.OpenUrl(Weblinks.UrlEditionen)

        ' Activation starts from whatever license the manager holds at this point, after the
        ' editions page has been opened.
        Using activateLicenseDialog As New ActivateLicense(_licenseManager.License, _licenseActivationService)
            If activateLicenseDialog.ShowDialog(Me) = DialogResult.OK Then
                CloseWithSuccess()
            End If
        End Using
    End Sub
End Class
End Namespace
