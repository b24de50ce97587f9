' Options dialog that loads the application configuration into its controls, lets the user edit it
' and writes it back only when OK is clicked. Load fills the combo boxes (spreadsheet providers
' when licensed, skins, printers, scan interfaces) and the proxy fields from Context.Config.
' B_OK_Click checks the proxy input, copies the values back, starts an asynchronous save and
' closes the dialog. Choosing a skin writes SkinKey into the config at once as a live preview.
' _commitedSkinKey holds the key that FormClosing restores, so closing without OK undoes the
' preview.
Imports System.ComponentModel
Imports System.Net
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.Configuration.Settings
Imports FormPrinter.App.Core.DataConnect.Provider
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Gui.Theme.StyleManagement

Namespace Gui_FP.Gui.FPWindows
Partial   Public Class Optionen

    ''' <summary>
    ''' Each call creates a new dialog and disposes it when the modal loop returns. The DirectCast
    ''' to Form reaches the base ShowDialog, because the unqualified name would bind to this shared
    ''' overload.
    ''' </summary>
    Public Shared Sub ShowDialog(owner As IWin32Window)
        Using dialog = New Optionen
            DirectCast(dialog, Form).ShowDialog(owner)
        End Using
    End Sub

    ''' <summary>
    ''' Skin key that stays in effect once the live preview ends. It is set from the config in Load,
    ''' replaced by the selected skin only in B_OK_Click, and written back to the config in
    ''' FormClosing.
    ''' </summary>
    Private _commitedSkinKey As String

    Private Sub Optionen_Load(sender As Object, e As EventArgs) Handles Me.Load


        '' Design
        '! Normal ComboBox Event-DrawItem aktivieren[1/2]
        AddHandler CB_Drucker.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        AddHandler CB_Druckqualität.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        AddHandler CB_Design.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        AddHandler CB_Tabellenkalkulation.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        AddHandler CB_Scanninterface.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem

        AddHandler CB_PendingSaveBehaviour.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem


        ' Without the DataConnect feature the tab is removed entirely. B_OK_Click checks the same
        ' permission before writing the spreadsheet choice.
        If Context.LicenseManager.HasPermission(Features.DataConnect) Then
            With CB_Tabellenkalkulation
                .Items.Clear()
                .Items.AddRange(ProviderFactory.AccessibleProviders.ToArray())

                ' The first provider is used only when no spreadsheet is configured. A configured
                ' value that is not in the list leaves SelectedItem as Nothing.
                .SelectedItem = If(Context.Config.UsedDataConnectSpreadsheet Is Nothing AndAlso .Items.Count > 0,
                    .Items(0),
                    Context.Config.UsedDataConnectSpreadsheet)

                If .SelectedItem Is Nothing Then

                    ' A placeholder string goes in at index 0: one text for an empty list, another
                    ' for a stored choice that was not found. Because it is a String and not a
                    ' ProviderType, the TypeOf check in B_OK_Click leaves the stored setting
                    ' unchanged.
                    .Items.Insert(0, If(CB_Tabellenkalkulation.Items.Count = 0, "(Keine unterstützte Tabellenkalkulation gefunden)", "<Ungültige Auswahl>"))
                    .SelectedIndex = 0
                End If
            End With
        Else
            TabControl1.TabPages.Remove(TP_DataConnect)
        End If

        CB_AutomatischeUpdates.Checked = Context.Config.UpdateSettings.AutoCheckUpdate

        CB_Startbildschirm.Checked = Context.Config(FlagProperties.ShowStartupWindow)
        CB_Fehlerbericht.Checked = Context.Config(FlagProperties.SendImplizitErrorReport)

        CB_Design.Items.Clear()
        For Each availableSkin In Theme.Global.Style.Styles
            CB_Design.Items.Add(availableSkin)
        Next
        ' This is captured before the selection below raises UpdateSkin, which writes to
        ' Context.Config.SkinKey.
        _commitedSkinKey = Context.Config.SkinKey
        CB_Design.SelectedItem = Theme.Global.Style.GetStyleBySkinKey(_commitedSkinKey)

        ' Index 1 means warn about all unsaved form changes. B_OK_Click maps this back with
        ' SelectedIndex = 1.
        CB_PendingSaveBehaviour.SelectedIndex = If(Context.Config(FlagProperties.WarnByAllUnsavedFormularChanges), 1, 0)

        '' Printer Settings
        Try
            CB_Drucker.Enabled = True
            ' Index 0 is the default-printer entry. If the stored name is not among the installed
            ' printers, SelectedIndex stays -1 and then falls back to 0.
            CB_Drucker.Items.Add("(Standarddrucker verwenden)")

            For Each drucker As String In Printing.PrinterSettings.InstalledPrinters


                CB_Drucker.Items.Add(drucker)
                ' Each printer also gets a context-menu entry that opens Printer_Align for it. VB
                ' scopes the For Each variable per iteration, so each lambda keeps its own printer
                ' name.
                CMS_Papierschacht.Items.Add(drucker, Nothing,
                    Sub() Printer_Align.ShowDialog(drucker, Me))
            Next

            With CB_Drucker
                .SelectedItem = Context.Config.PreferedPrinterName
                If .SelectedIndex = -1 Then
                    .SelectedIndex = 0
                End If
            End With
        Catch ex As Exception
            MsgBox("Beim Auslesen der verwendeten Drucker ist der folgende Fehler aufgetreten:" + vbNewLine + vbNewLine + ex.Message, vbExclamation, Context.MsgBoxÜberschrift)
            ' A disabled printer combo tells B_OK_Click not to overwrite PreferedPrinterName.
            CB_Drucker.Enabled = False
        End Try

        ' The stored PrintingResolution is used directly as an index, so its values must match the
        ' order of the combo's items.
        CB_Druckqualität.SelectedIndex = Context.Config.PrintingResolution

        CB_Scanninterface.Items.Clear()
        CB_Scanninterface.Items.AddRange(App.Common.Scan.ScanFacade.AvailableScanInterfaces.ToArray())
        CB_Scanninterface.SelectedItem = Context.Config.UsedScanInterface

        CB_Scaneinweisung.Checked = Context.Config(FlagProperties.ShowScanneinweisung)

        '' Proxy Settings
        RB_P_Automatisch_erkennen.Checked = Context.Config.UseDefaultProxy
        RB_P_Manuell.Checked = Not RB_P_Automatisch_erkennen.Checked

        ' The fields are reset first, so a missing custom proxy leaves defaults such as port 8080.
        ' If reading the proxy fails partway, the empty Catch keeps whatever was already filled
        ' in.
        CB_P_Anmeldung.Checked = False
        TB_P_Server.Text = ""
        TB_P_Port.Text = "8080"
        TB_P_Benutername.Text = ""
        TB_P_Passwort.Text = ""

        If Context.Config.CustomProxy IsNot Nothing Then
            Try
                TB_P_Server.Text = Context.Config.CustomProxy.Address.Host
                TB_P_Port.Text = Context.Config.CustomProxy.Address.Port
                If Context.Config.CustomProxy.Credentials IsNot Nothing Then
                    CB_P_Anmeldung.Checked = True
                    ' This assumes the stored credentials are a NetworkCredential. Any other type
                    ' throws, and the Catch below swallows it.
                    TB_P_Benutername.Text = (CType(Context.Config.CustomProxy.Credentials, NetworkCredential)).UserName
                    TB_P_Passwort.Text = (CType(Context.Config.CustomProxy.Credentials, NetworkCredential)).Password
                End If
            Catch ex As Exception

            End Try
        End If
        ' Syncs the enabled states with the loaded values, whether or not the assignments above
        ' raised CheckedChanged.
        UpdateProxyInterfaceEnable()
    End Sub

    Private Sub Optionen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Reverts a skin previewed by UpdateSkin. After OK, _commitedSkinKey already equals the
        ' config, so nothing changes.
        If Context.Config.SkinKey <> _commitedSkinKey Then
            Context.Config.SkinKey = _commitedSkinKey
        End If

        '' Design
        '! Normal ComboBox Event-DrawItem deaktivieren[2/2]
        ' ReSharper disable once DelegateSubtraction
        RemoveHandler CB_Drucker.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        RemoveHandler CB_Druckqualität.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        RemoveHandler CB_Design.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        RemoveHandler CB_Tabellenkalkulation.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
        RemoveHandler CB_Scanninterface.DrawItem, AddressOf Theme.Global.Style.CB_X_DrawItem
    End Sub

    Private Sub B_OK_Click(sender As Object, e As EventArgs) Handles B_OK.Click
        ' Every early return below first resets the cursor, so the dialog is not left busy while
        ' the user corrects the input.
        Cursor = Cursors.WaitCursor

        Context.Config.UpdateSettings.AutoCheckUpdate = CB_AutomatischeUpdates.Checked

        Context.Config(FlagProperties.ShowStartupWindow) = CB_Startbildschirm.Checked
        Context.Config(FlagProperties.SendImplizitErrorReport) = CB_Fehlerbericht.Checked
        ' Applies the new error-report flag to the log configuration right away.
        Context.LogConfigurator.SetSendNonCriticalErrorReports(Context.Config(FlagProperties.SendImplizitErrorReport))

        ' Commits the previewed skin, so FormClosing finds nothing to revert.
        _commitedSkinKey = DirectCast(CB_Design.SelectedItem, Skin).SkinKey

        Context.Config(FlagProperties.WarnByAllUnsavedFormularChanges) = CB_PendingSaveBehaviour.SelectedIndex = 1

        If CB_Drucker.Enabled Then
            ' If index 0 is selected, the placeholder text itself is stored as the printer name.
            Context.Config.PreferedPrinterName = CB_Drucker.SelectedItem.ToString()
        End If

        Context.Config.PrintingResolution = CB_Druckqualität.SelectedIndex

        Context.Config.UseDefaultProxy = RB_P_Automatisch_erkennen.Checked

        ' An empty server or port clears the custom proxy in either mode. For example, server
        ' "proxy" with port "abc" makes CInt throw. In manual mode that shows a message and
        ' cancels the save; in automatic mode the custom proxy is silently dropped.
        If TB_P_Server.Text.Trim() = "" OrElse TB_P_Port.Text.Trim() = "" Then
            '' Kein Proxy
            Context.Config.CustomProxy = Nothing
        Else
            Try
                Context.Config.CustomProxy = New WebProxy(TB_P_Server.Text.Trim(), CInt(TB_P_Port.Text.Trim()))
            Catch ex As Exception
                If Not Context.Config.UseDefaultProxy Then
                    Cursor = Cursors.Default
                    MsgBox("Der Proxy ist nicht gültig.", vbExclamation, Context.MsgBoxÜberschrift)
                    TabControl1.SelectedTab = TP_Proxy
                    TB_P_Server.Focus()
                    Return
                End If
                Context.Config.CustomProxy = Nothing
            End Try

            ' Credentials are attached only when login is checked and a proxy object was actually
            ' built above.
            If CB_P_Anmeldung.Checked AndAlso Context.Config.CustomProxy IsNot Nothing Then
                Try
                    Context.Config.CustomProxy.Credentials = New NetworkCredential(TB_P_Benutername.Text, TB_P_Passwort.Text)
                Catch ex As Exception
                    Cursor = Cursors.Default
                    MsgBox("Bei den Anmeldeinformationen für den Proxy gab es folgenden Fehler:" + vbNewLine + vbNewLine + ex.Message, vbExclamation, Context.MsgBoxÜberschrift)
                    TabControl1.SelectedTab = TP_Proxy
                    TB_P_Benutername.Focus()
                    Return
                End Try
            End If
        End If

        ' If no interface is selected, the DirectCast of Nothing stores Nothing.
        Context.Config.UsedScanInterface = DirectCast(CB_Scanninterface.SelectedItem, App.Common.Scan.IScanInterface)
        Context.Config(FlagProperties.ShowScanneinweisung) = CB_Scaneinweisung.Checked

        If Context.LicenseManager.HasPermission(Features.DataConnect) AndAlso TypeOf CB_Tabellenkalkulation.SelectedItem Is ProviderType Then
            Context.Config.UsedDataConnectSpreadsheet = DirectCast(CB_Tabellenkalkulation.SelectedItem, ProviderType)
        End If

        ' The save runs asynchronously, and the dialog closes without waiting for it.
        Context.Config.Save_async()

        Cursor = Cursors.Default
        Close()
    End Sub

    Private Sub B_Abbrechen_Click(sender As Object, e As EventArgs) Handles B_Abbrechen.Click
        Close()
    End Sub

    Private Sub B_Papierschacht_Click(sender As Object, e As EventArgs) Handles B_Papierschacht.Click
        ' The button's Left and Bottom are converted to screen coordinates through TP_Drucker, so
        ' the printer menu opens just below the button.
        CMS_Papierschacht.Show(TP_Drucker.PointToScreen(New Point(B_Papierschacht.Left, B_Papierschacht.Bottom)))
    End Sub


    ''' <summary>
    ''' Server, port and the login checkbox follow manual mode. User name and password need manual
    ''' mode and login both checked. Handling RB_P_Manuell alone suffices because both radio buttons
    ''' change together.
    ''' </summary>
    Private Sub UpdateProxyInterfaceEnable() Handles CB_P_Anmeldung.CheckedChanged, RB_P_Manuell.CheckedChanged
        ' ReSharper disable once PossibleNullReferenceException
        Dim manuellerProxy As Boolean = RB_P_Manuell.Checked
        Dim advancedProxy As Boolean = manuellerProxy AndAlso CB_P_Anmeldung.Checked

        L_P_Server.Enabled = manuellerProxy
        L_P_Port.Enabled = manuellerProxy
        TB_P_Server.Enabled = manuellerProxy
        TB_P_Port.Enabled = manuellerProxy
        CB_P_Anmeldung.Enabled = manuellerProxy

        L_P_BenuterName.Enabled = advancedProxy
        L_P_Passwort.Enabled = advancedProxy
        TB_P_Benutername.Enabled = advancedProxy
        TB_P_Passwort.Enabled = advancedProxy
    End Sub


    ''' <summary>
    ''' This is the live preview. FormClosing replaces it with _commitedSkinKey unless OK committed
    ''' it first.
    ''' </summary>
    Private Sub UpdateSkin() Handles CB_Design.SelectedIndexChanged
        Dim newSkinKey = DirectCast(CB_Design.SelectedItem, Skin).SkinKey

        If Context.Config.SkinKey <> newSkinKey Then
            Context.Config.SkinKey = newSkinKey
        End If

    End Sub

    Private Sub Btn_DefaultColor_Click(sender As Object, e As EventArgs) Handles Btn_DefaultColor.Click
        ' A cancelled color dialog returns no value. A chosen color is written to the config at
        ' once, not on OK, and is also set as the open form's last color.
        Dim newColor = Dialogs.Dialogs.ShowDialog_Color(Context.Config.DefaultFontColor)

        If newColor.HasValue Then
            Context.Config.DefaultFontColor = newColor.Value
            If Context.Formular IsNot Nothing Then
                Context.Formular.LastSettedColor = newColor.Value
            End If
        End If
    End Sub
End Class
End Namespace
