' About window that shows the program name, edition, version, license state and key, plus a
' read-only diagnostics box the user can select and copy. Load styles that box before display,
' while Shown fills every text from Context.LicenseManager and Context.Config, so the texts
' reflect license state at the moment the window appears. Link labels open web pages through
' Dialogs.OpenUrl.
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.Gui_FP.Gui.Dialogs

Namespace Gui_FP.Gui.FPWindows
Public Class Info

    Private Sub info_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ConfigureTbSupportInfo()
    End Sub

    Private Sub info_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' When the license is not a demo the suffix is an empty string, so the title ends with a
        ' trailing space.
        TB_Programmname.Text = $"FormPrinter {Context.LicenseManager.EditionName} Version {Context.Programmversion} {If(Context.LicenseManager.License.IsDemo, "(Demo)", "")}"
        ' The edition check comes before the demo check, so a free-edition license reads
        ' "Freeversion." even if IsDemo is set; other licenses show either the demo text or the
        ' licensed full version.
        L_lizenz.Text = $"Version {Context.Programmversion}{vbNewLine}{ If(Context.LicenseManager.License.EditionKey = License.Editions.FreeEdition.Key, "Freeversion.", If(Context.LicenseManager.License.IsDemo, "Demoversion.", "Lizenzierte Vollversion.")) }{vbNewLine}Copyright © Jan Beispiel. Alle Rechte vorbehalten."
        L_LizenzKey.Text = Context.LicenseManager.License.GetInfo

        TB_SupportInfos.Text = Diag.Diag.GetSupportDiagInfo(Context.LicenseManager, Context.Config)
    End Sub
    Private Sub B_schließen_Click(sender As Object, e As EventArgs) Handles B_close.Click
        Me.Close()
    End Sub

    Private Sub LL_Vollversion_erwerben_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_Vollversion_erwerben.LinkClicked
        Dialogs.Dialogs.OpenUrl(Weblinks.UrlEditionen)
    End Sub

    Private Sub LL_Support_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_Support.LinkClicked
        Dialogs.Dialogs.OpenUrl(Weblinks.UrlSupport)
    End Sub

    Private Sub LL_webseite_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_webseite.LinkClicked
        Dialogs.Dialogs.OpenUrl(Weblinks.UrlHome)
    End Sub

    Private Sub LL_FreePik_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_FreePik.LinkClicked
        Dialogs.Dialogs.OpenUrl("https://www.freepik.com")
    End Sub

    Private Sub ConfigureTbSupportInfo()
        With TB_SupportInfos
            ' Taking the form's own BackColor lets the read-only box blend into the window instead
            ' of looking like an input field.
            .BackColor = BackColor
            .ForeColor = Color.Gray
            .ReadOnly = True
        End With
    End Sub

    Private Sub TB_SupportInfos_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_SupportInfos.KeyDown
        ' A modifier combination with A, such as Ctrl+A, selects the whole diagnostics text.
        If e.IsPossibleShortcutCombination _
                And e.KeyCode = Keys.A Then
            TB_SupportInfos.SelectAll()
        End If
    End Sub

    Private Sub TB_SupportInfos_MouseUp(sender As Object, e As MouseEventArgs) Handles TB_SupportInfos.MouseUp
        ' Any drag selection is widened to the full text, so a copy always takes everything; a
        ' plain click leaves SelectionLength at 0 and the caret unchanged.
        If TB_SupportInfos.SelectionLength > 0 Then
            TB_SupportInfos.SelectAll()
        End If
    End Sub

    Private Sub LL_SupportInfosToClipboard_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LL_SupportInfosToClipboard.LinkClicked
        ' Copies the whole box text regardless of the current selection.
        Clipboard.SetText(TB_SupportInfos.Text)
    End Sub
End Class
End Namespace
