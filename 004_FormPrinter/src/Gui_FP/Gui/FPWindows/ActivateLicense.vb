' Enables activation only while a non-blank key is entered and locks the inputs while the
' activation runs asynchronously. The form closes with OK when the service returns a licence. The
' public constructor chains to the private one, so the designer's controls exist before the
' current licence text and button state are set.
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.License

Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Asks for the licence key and activates it online (FplxLicenseActivationService). Closes with OK
''' only when a licence was activated and set; the service tells the user every other outcome.
''' </summary>
Public Class ActivateLicense
    Private ReadOnly _licenseActivationService As FplxLicenseActivationService

    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(currentLicense As ILicense, licenseActivationService As FplxLicenseActivationService)
        Me.New()
        _licenseActivationService = licenseActivationService
        L_CurrentLicense.Text = $"Aktuelle Lizenz: {currentLicense.GetInfo()}"
        B_Activate.Enabled = False
    End Sub

    Private Sub TB_LicenseKey_TextChanged(sender As Object, e As EventArgs) Handles TB_LicenseKey.TextChanged
        ' A key of only blanks keeps the button disabled; the same trimmed text is what is sent to
        ' the service.
        B_Activate.Enabled = TB_LicenseKey.Text.Trim() <> ""
    End Sub

    Private Async Sub B_Activate_Click(sender As Object, e As EventArgs) Handles B_Activate.Click
        B_Activate.Enabled = False
        TB_LicenseKey.Enabled = False
        Cursor = Cursors.WaitCursor
        Dim license As ILicense
        Try
            license = Await _licenseActivationService.ActivateLicenseAsync(TB_LicenseKey.Text.Trim())
        Finally
            Cursor = Cursors.Default
            TB_LicenseKey.Enabled = True
            B_Activate.Enabled = True
        End Try

        ' A Nothing result keeps the dialog open for another attempt.
        If license IsNot Nothing Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub B_Cancel_Click(sender As Object, e As EventArgs) Handles B_Cancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Shared Sub LL_Buy_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_Buy.LinkClicked
        Dialogs.Dialogs.OpenUrl(Weblinks.UrlEditionen)
    End Sub
End Class
End Namespace
