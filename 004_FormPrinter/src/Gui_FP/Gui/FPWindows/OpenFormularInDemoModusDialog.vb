' Dialog that warns a form will open in demo mode of the required edition and lists the missing
' features, which stay hidden until the link is clicked. Confirming sets a demo license for that
' edition on the license manager and closes with OK; the buy button opens the editions web page.
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core

Namespace Gui_FP.Gui.FPWindows
Public Class OpenFormularInDemoModusDialog
    Private ReadOnly _requiredEdition As [Edition]
    Private ReadOnly _licenseManager As ILicenseManager

    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(licenseManager As ILicenseManager, missingFeatures As IEnumerable(Of Feature), requiredEdition As Edition, formularName As String)
        ' Chains to the private constructor so the designer controls exist before the labels are
        ' filled.
        Me.New
        _licenseManager = licenseManager
        _requiredEdition = requiredEdition
        L_HeaderMsg.Text = $"Das Formular ""{formularName.Truncate(25)}"" wird im Demo-Modus der {requiredEdition.Name}-Edition geöffnet."

        Dim newLine = vbNewLine
        ' One line per feature, each prefixed with an asterisk; an empty sequence leaves only the
        ' heading.
        Dim missingFeaturesText = String.Join(newLine, missingFeatures.Select(Function(x) "* " & x.DisplayName))
        L_NeededFeatures.Text = $"Das Formular benötigt zum Öffnen folgende Features:{newLine}{newLine}{missingFeaturesText}"
    End Sub

    Private Sub B_OpenInDemo_Click(sender As Object, e As EventArgs) Handles B_OpenInDemo.Click
        _licenseManager.SetLicense(License.DemoLicense.CreateForEdition(_requiredEdition))
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub LL_ShowDemoReason_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_ShowDemoReason.LinkClicked
        LL_ShowDemoReason.Visible = False
        L_NeededFeatures.Visible = True
    End Sub

    Private Shared Sub B_BuyLicense_Click(sender As Object, e As EventArgs) Handles B_BuyLicense.Click
        Dialogs.Dialogs.OpenUrl(Configuration.Weblinks.UrlEditionen)
    End Sub
End Class
End Namespace
