' Modal licensing dialog that either shows the remaining trial period with a way to enter a
' product key, or asks whether to try an edition. A caller uses ShowRegistrierung or
' ShowAskForDemo, which store their inputs in fields and then call show, which sets the mode, runs
' the form modally and disposes it; the Load handler picks the starting tab page from that mode.
' Entering a key posts it to a licensing web script, and TryGetLicense turns the XML reply into a
' status, saves the returned license and may download and unzip extra files into the application
' folder. The shared TryGetNewerLicense reuses the same reply handling to renew an existing key
' without showing the form.
Imports System.Threading
Imports FormPrinter.App.Core.Permission
Imports FormPrinter.App.Core.Permission.Licensefile
Imports FormPrinter.App.Common.Network
Imports FormPrinter.App.Common.Filesystem

Namespace Gui_FP.Gui.FPWindows
Public Class LicenseForm
#Region "Properties"
#Region "Private"
    ''' <summary>
    ''' Outcome of TryGetLicense: Ok when the license was saved and any extra files loaded,
    ''' OkWithoutLoadAditionalFiles when saving worked but the extra files threw, Failed when saving
    ''' threw, LicenceDenied when the reply status is not "OK".
    ''' </summary>
    Private Enum LicenseStatus
        Ok
        OkWithoutLoadAditionalFiles
        Failed
        LicenceDenied
    End Enum
    Private AsynchronThread As Thread
    Private Modus As FormModus
    Private BuyURL As String
    ''' <summary>
    ''' Remaining trial days passed to ShowRegistrierung; zero or less means the trial has ended and
    ''' the test button is disabled.
    ''' </summary>
    Private DemoDays As Integer = 0
    Private DemoEdition As Editionen
    ''' <summary>
    ''' Set only after a successful activation in T2_B_OK_Click and returned by ShowRegistrierung,
    ''' so any other way of closing yields False.
    ''' </summary>
    Private FlagLizenzReload As Boolean = False
    Private T2_FlagDeleteChar As Boolean = False
    Private T2_FlagShortcutChar As Boolean = False
#End Region
#End Region


    '############################################################################################
#Region "Load"
    ''' <summary>
    ''' Chosen by show and read in the Load handler to decide which tab page opens first.
    ''' </summary>
    Public Enum FormModus
        Registrierung
        TestDemo
    End Enum
    ''' <summary>
    ''' Stores the trial data before showing, because the Load handler and the key page read these
    ''' fields while the dialog is open.
    ''' </summary>
    Public Function ShowRegistrierung(ByVal DemoDays As Integer, ByVal BuyURL As String, ByVal Edition As Editionen, ByVal Owner As IWin32Window) As Boolean
        Me.DemoDays = DemoDays
        Me.BuyURL = BuyURL
        Me.DemoEdition = Edition
        show(FormModus.Registrierung, Owner)
        Return Me.FlagLizenzReload
    End Function
    Public Function ShowAskForDemo(ByVal Edition As Editionen, ByVal Owner As IWin32Window) As DialogResult
        Me.DemoEdition = Edition
        show(FormModus.TestDemo, Owner)
        Return Me.DialogResult
    End Function
    ''' <summary>
    ''' Modus must be assigned before ShowDialog, since the Load handler reads it. The form is
    ''' disposed right after the modal loop, so each instance can be shown only once.
    ''' </summary>
    Public Function show(ByVal Modus As FormModus, ByVal owner As IWin32Window) As DialogResult
        Me.Modus = Modus

        Dim result As DialogResult
        If owner Is Nothing Then
            result = ShowDialog()
        Else
            result = ShowDialog(owner)
        End If
        Me.Dispose()
        Return result
    End Function

    Private Sub Registrierung_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every page gets the image with the grey bottom strip; TP_Test is given the variant
        ' without it just after.
        Dim BackImage As Image = GetBackgroundImage(True)
        For Each Page As TabPage In Me.HTC_Seite.TabPages
            Page.BackgroundImage = BackImage
            Page.Padding = New Padding(0)
        Next
        Me.TP_Test.BackgroundImage = GetBackgroundImage(False)
        ' Tabs are hidden, so pages change only through code such as ShowRegistrierungsPage and
        ' this Select.
        Me.HTC_Seite.HideTabs = True

        Select Case Modus
            Case FormModus.Registrierung
                Me.HTC_Seite.SelectedTab = TP_Testzeitraum
                ' Example: DemoDays 1 gives "noch 1 Tag", DemoDays 5 gives "noch 5 Tage".
                If DemoDays > 0 Then
                    Me.T1_L_Zeitraum.Text = "Sie können den FormPrinter noch " & DemoDays & If(DemoDays = 1, " Tag", " Tage") & " testen."
                Else
                    Me.T1_L_Zeitraum.Text = "Der Testzeitraum ist abgelaufen."
                End If
                Me.T1_B_Testen.Enabled = DemoDays > 0
            Case FormModus.TestDemo
                SetTestDescription()
                Me.HTC_Seite.SelectedTab = TP_Test
            Case Else
                Throw New NotImplementedException("Der Modus ist nicht implementiert")
        End Select
    End Sub

    ''' <summary>
    ''' Focus is set in Shown rather than Load because a control can only take focus once the form
    ''' is visible.
    ''' </summary>
    Private Sub Registrierung_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If Modus = FormModus.Registrierung Then Me.T1_B_Registrieren.Focus()
    End Sub

    ''' <summary>
    ''' Reached from the register button on the trial page and from the buy button on the test page;
    ''' the title shows the edition name from DemoEdition.
    ''' </summary>
    Private Sub ShowRegistrierungsPage()
        Me.T2_L_Titel.Text = "FormPrinter " & Me.DemoEdition.ToString & " freischalten"
        Me.HTC_Seite.SelectedTab = TP_Freischalten
        Me.T2_TB_Schlüssel.Focus()
    End Sub

#End Region

    '############################################################################################
#Region "Background Image"
    ''' <summary>
    ''' Draws a vertical gradient from dark to light blue, overlaid left to right from transparent
    ''' to white, in a 100 pixel wide strip; the rest of the bitmap stays white from Clear.
    ''' </summary>
    Private Function GetBackgroundImage(ByVal withBottomControlSpace As Boolean) As Image
        Dim Image As New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        Dim gp As Graphics = Graphics.FromImage(Image)

        Dim AdditionalMargine As Integer = If(withBottomControlSpace, 43, 0)

        Dim TopColor As Color = Color.FromArgb(77, 107, 172)
        Dim BottomColor As Color = Color.FromArgb(131, 180, 229)
        ' CInt(True) is -1 in VB, so a set flag adds Image.Height / 243 to the height: for a 486
        ' pixel client area the strip is 488 high, without the flag 486.
        Dim rect As New Rectangle(0, 0, 100, CInt(Image.Height - CInt(withBottomControlSpace) * (Image.Height / 243)))
        Dim linError As New Drawing2D.LinearGradientBrush(rect.Location, New Point(rect.Left, rect.Bottom), TopColor, BottomColor)
        Dim linWhite As New Drawing2D.LinearGradientBrush(rect.Location, New Point(rect.Right, rect.Top), Color.FromArgb(0, Color.Wheat), Color.White)

        gp.Clear(Color.White)
        gp.FillRectangle(linError, rect)
        gp.FillRectangle(linWhite, rect)

        ' Below the gradient it draws a one pixel grey line, a one pixel white line, then a light
        ' grey fill from rect.Bottom + 2 down to the image bottom.
        If withBottomControlSpace = True Then
            gp.FillRectangle(New SolidBrush(Color.FromArgb(160, 160, 160)), 0, rect.Bottom, Image.Width, 1)
            gp.FillRectangle(New SolidBrush(Color.FromArgb(255, 255, 255)), 0, rect.Bottom + 1, Image.Width, 1)
            gp.FillRectangle(New SolidBrush(Color.FromArgb(240, 240, 240)), 0, rect.Bottom + 2, Image.Width, Image.Height - (rect.Bottom + 2))
        End If

        Return Image
    End Function
#End Region

    '############################################################################################
#Region "Reggistrieren"

    ''' <summary>
    ''' Fetches an XML list from xml_Path whose datei elements name zip files relative to a folder
    ''' given in the root's folder attribute. Each zip is downloaded into a freshly created upgrade
    ''' subfolder of the application directory and unzipped into the application directory itself.
    ''' Any exception, from the download, the unzip or the path check, propagates to TryGetLicense
    ''' and leaves the upgrade folder in place.
    ''' </summary>
    Private Shared Sub LoadAditionalFiles(ByVal xml_Path As String)
        Dim n As XNamespace = XNamespace.Get("")
        Dim folder As XName = n.GetName("folder")
        Dim datei As XName = n.GetName("datei")


        Dim xroot As XElement = XElement.Parse(GetWebContent(xml_Path))
        ' The base URL is the list URL up to its last slash plus the folder attribute, so
        ' "dir/list.xml" with folder "files" gives "dir/files".
        Dim URLbasepath As String = xml_Path.Substring(0, xml_Path.LastIndexOf("/")) & "/" & xroot.@folder


        ' The upgrade folder is removed first so no file from an earlier run is unzipped again.
        If IO.Directory.Exists(Global.FormPrinter.My.Application.Info.DirectoryPath & "\upgrade") Then IO.Directory.Delete(Global.FormPrinter.My.Application.Info.DirectoryPath & "\upgrade", True)
        IO.Directory.CreateDirectory(Global.FormPrinter.My.Application.Info.DirectoryPath & "\upgrade")


        Dim client As New Net.WebClient

        For i As Integer = 0 To xroot.Elements(datei).Count - 1
            Dim xfile As XElement = xroot.Elements(datei)(i)
            Dim localFile As String = GetPathInFolder(Global.FormPrinter.My.Application.Info.DirectoryPath & "\upgrade", xfile.Value)
            client.DownloadFile(URLbasepath & "/" & xfile.Value, localFile)
            ZipStorer.Unzip(localFile, Global.FormPrinter.My.Application.Info.DirectoryPath)
        Next

        IO.Directory.Delete(Global.FormPrinter.My.Application.Info.DirectoryPath & "\upgrade", True)
    End Sub
    ''' <summary>
    ''' Resolves relativePath under baseFolder and throws if the result lies outside it; for example
    ''' "..\x.zip" resolves to the parent folder and is rejected.
    ''' </summary>
    Private Shared Function GetPathInFolder(ByVal baseFolder As String, ByVal relativePath As String) As String
        ' The trailing separator makes the prefix test exact, so a sibling such as "upgrade2"
        ' cannot pass as lying inside "upgrade".
        Dim basePath As String = IO.Path.GetFullPath(baseFolder).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim fullPath As String = IO.Path.GetFullPath(IO.Path.Combine(basePath, relativePath))
        If Not fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New IO.InvalidDataException("Der Dateiname liegt außerhalb des Zielordners: " & relativePath)
        End If
        Return fullPath
    End Function
    Private Shared Function TryGetLicense(ByVal XResponse As XElement) As LicenseStatus
        Dim n As XNamespace = XNamespace.Get("")
        Dim StatusName As XName = n.GetName("Status")
        Dim LicenseName As XName = n.GetName("license")
        Dim AditionalName As XName = n.GetName("aditionalFiles")

        ' Only the exact status text "OK" counts as success; any other text, or no Status element,
        ' ends in LicenceDenied.
        If XResponse.Elements(StatusName).Value = "OK" Then
            Try
                ' The license is taken from the first license element nested inside the reply's
                ' license element.
                FPLX_LicenseFile.SaveNewLicense(XResponse.Elements(LicenseName).Elements(LicenseName)(0))
                Try
                    If XResponse.Elements(AditionalName).Count > 0 Then _
                        LoadAditionalFiles("http://licensing.example/" & XResponse.Elements(AditionalName).Value)
                    Return LicenseStatus.Ok
                Catch ex As Exception
                    Return LicenseStatus.OkWithoutLoadAditionalFiles
                End Try
            Catch ex As Exception
                Return LicenseStatus.Failed
            End Try
        End If
        Return LicenseStatus.LicenceDenied
    End Function

    ''' <summary>
    ''' Posts the key with the renewal flag and reports every outcome to the user with message
    ''' boxes. Returns True only when the new license was saved, even if the extra files could not
    ''' be loaded; network or XML errors show a message with RemainingDays and return False.
    ''' </summary>
    Public Shared Function TryGetNewerLicense(ByVal key As String, ByVal RemainingDays As Integer) As Boolean
        Dim n As XNamespace = XNamespace.Get("")
        Dim StatusName As XName = n.GetName("Status")

        Dim value As XElement = Nothing

        Try
            Dim url As String = "http://licensing.example/fileadmin/lizenz/registrierung.php"

            Dim POST(2) As POSTtoPhp.POSTParameter
            POST(0) = New POSTtoPhp.POSTParameter("lizenz", key)
            POST(1) = New POSTtoPhp.POSTParameter("renewal", 1)
            POST(2) = New POSTtoPhp.POSTParameter("support_fplx", 1)

            value = XElement.Parse(POSTtoPhp.GetPHPContent(POSTtoPhp.SendPOSTtoPHP(url, POST), True))
        Catch ex As Exception
            MsgBox("Ihre Lizenz läuft in " & RemainingDays & If(RemainingDays = 1, " Tag ", " Tagen ") & "ab. Beim Versuch den Schlüssel zu verlängern trat der folgende Fehler auf:" & vbCrLf & vbCrLf & ex.Message & _
                   vbCrLf & vbCrLf & "Stellen Sie sicher, dass sie mit den Internet verbunden sind und versuchen Sie es noch einmal.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            Return False
        End Try

        Select Case TryGetLicense(value)
            Case LicenseStatus.Ok, LicenseStatus.OkWithoutLoadAditionalFiles
                MsgBox("Die Lizenz des FormPrinters wurde verlängert.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
                Return True
            Case LicenseStatus.Failed
                MsgBox("Interner Fehler beim Verlängern der Lizenz. Bitte wenden Sie sich an den Support", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
            Case LicenseStatus.LicenceDenied
                ' For a denied renewal the server's status text is the only explanation, and it is
                ' shown only when it is not blank.
                If value.Elements(StatusName).Value.Trim <> "" Then MsgBox(value.Elements(StatusName).Value, MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
        End Select

        Return False
    End Function
#End Region

    '############################################################################################
#Region "Helper"
    ''' <summary>
    ''' Formats a number with a comma and two decimals, e.g. 12.5 becomes "12,50 €" and 12 becomes
    ''' "12,00 €"; three or more decimals are kept as they are.
    ''' </summary>
    Private Function ConvertToEuro(ByVal Value As Single) As String
        Dim EuroString As String = Value.ToString.Replace(".", ",")
        If EuroString.Contains(",") Then
            If EuroString.IndexOf(",") = EuroString.Length - 2 Then EuroString &= 0
        Else
            EuroString &= ",00"
        End If
        Return EuroString & " €"
    End Function

#End Region

    '############################################################################################
#Region "Tab 1"

    Private Sub T1_B_Registrieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T1_B_Registrieren.Click
        ShowRegistrierungsPage()
    End Sub

    ''' <summary>
    ''' Closes without setting FlagLizenzReload, so ShowRegistrierung returns False and the trial
    ''' continues.
    ''' </summary>
    Private Sub T1_B_Testen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T1_B_Testen.Click
        Me.Close()
    End Sub
#End Region

    '############################################################################################
#Region "Tab 2"
    Private Sub B_Kaufen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T2_B_Kaufen.Click
        OpenUrl(Me.BuyURL)
    End Sub

    ''' <summary>
    ''' Sends the entered key together with DemoEdition as an integer. The wait cursor is reset on
    ''' both the error path and the normal path before any message box appears.
    ''' </summary>
    Private Sub T2_B_OK_Click() Handles T2_B_OK.Click

        Dim n As XNamespace = XNamespace.Get("")
        Dim StatusName As XName = n.GetName("Status")

        Dim value As XElement = Nothing
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim url As String = "http://licensing.example/fileadmin/lizenz/registrierung.php"

            Dim POST(2) As POSTtoPhp.POSTParameter
            POST(0) = New POSTtoPhp.POSTParameter("lizenz", Me.T2_TB_Schlüssel.Text)
            POST(1) = New POSTtoPhp.POSTParameter("edition", CInt(DemoEdition))
            POST(2) = New POSTtoPhp.POSTParameter("support_fplx", 1)

            value = XElement.Parse(POSTtoPhp.GetPHPContent(POSTtoPhp.SendPOSTtoPHP(url, POST), True))
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Beim Versuch den Schlüssel zu überprüfen trat der folgende Fehler auf:" & vbCrLf & vbCrLf & ex.Message & _
                   vbCrLf & vbCrLf & "Stellen Sie sicher, dass sie mit den Internet verbunden sind und versuchen Sie es noch einmal.", MsgBoxStyle.Critical, Context.MsgBoxÜberschrift)
            Return
        End Try

        Dim ResultStatus As LicenseStatus = TryGetLicense(value)
        Me.Cursor = Cursors.Default

        Select Case ResultStatus
            Case LicenseStatus.Ok
                MsgBox("Der Schlüssel ist gültig. Vielen Dank für den Kauf des FormPrinters.", MsgBoxStyle.Information, Context.MsgBoxÜberschrift)
            Case LicenseStatus.OkWithoutLoadAditionalFiles
                MsgBox("Der Schlüssel ist gültig, jedoch konnten zusätzliche benötigte Dateien nicht heruntergeladen werden. " _
                      & "Einige Funktionen werden möglicherweise nicht ordnungsgemäß funktionieren. Installieren Sie den FormPrinter erneut oder wenden Sie sich an den Support.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)

            Case LicenseStatus.Failed
                MsgBox("Interner Fehler beim Freischalten des FormPrinters (der Schlüssel ist gültig). Bitte wenden Sie sich an den Support.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)

            Case LicenseStatus.LicenceDenied
                MsgBox(value.Elements(StatusName).Value, MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
        End Select

        ' A Retry result with FlagLizenzReload set tells the caller a new license was saved, even
        ' if extra files were missing.
        If ResultStatus = LicenseStatus.Ok OrElse ResultStatus = LicenseStatus.OkWithoutLoadAditionalFiles Then
            FlagLizenzReload = True
            Me.DialogResult = DialogResult.Retry
            Me.Close()
        End If

    End Sub
    Private Sub T2_B_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T2_B_Abbrechen.Click
        Me.Close()
    End Sub

    Private Sub T2_TB_Schlüssel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T2_TB_Schlüssel.KeyDown
        ' Remembers a Back or Delete press, which KeyPress lets through and which stops
        ' TextChanged from adding a hyphen while deleting.
        T2_FlagDeleteChar = (e.KeyCode = Keys.Back OrElse e.KeyValue = Keys.Delete)

        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Enter Then
            If T2_B_OK.Enabled = True Then T2_B_OK_Click()
        End If

    End Sub

    Private Sub T2_TB_Schlüssel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles T2_TB_Schlüssel.KeyPress
        ' Lets a character through only when Ctrl is held, it is a digit (codes 48 to 57), a
        ' delete key was pressed, or it is a hyphen (code 45) typed at length 3 or 7, where the
        ' key format places one.
        e.Handled = Not (Control.ModifierKeys = Keys.Control OrElse _
                        (e.KeyChar >= Convert.ToChar(48) AndAlso e.KeyChar <= Convert.ToChar(57)) OrElse _
                        (T2_FlagDeleteChar = True) OrElse _
                        (e.KeyChar = Convert.ToChar(45) AndAlso (T2_TB_Schlüssel.Text.Length = 3 OrElse T2_TB_Schlüssel.TextLength = 7)))
    End Sub

    ''' <summary>
    ''' Adds a hyphen after three and seven characters, so typing "123456789" gives "123-456-789".
    ''' Appending re-fires this handler at length 4 or 8, which adds nothing.
    ''' </summary>
    Private Sub T2_TB_Schlüssel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles T2_TB_Schlüssel.TextChanged
        If T2_FlagDeleteChar = False Then
            If T2_TB_Schlüssel.Text.Length = 3 OrElse T2_TB_Schlüssel.Text.Length = 7 Then
                T2_TB_Schlüssel.Text &= "-"
                T2_TB_Schlüssel.SelectionStart = T2_TB_Schlüssel.TextLength
            End If
        End If
        ' Eleven characters is the length of three groups of three digits with two hyphens.
        Me.T2_B_OK.Enabled = T2_TB_Schlüssel.Text.Length >= 11
    End Sub

#End Region

    '############################################################################################
#Region "Tab 3"

    ''' <summary>
    ''' Replaces the {EDITION} placeholder in the labels' designer text; after the first call the
    ''' placeholder is gone, so later calls change nothing.
    ''' </summary>
    Private Sub SetTestDescription()
        Dim Edition As String = Me.DemoEdition.ToString
        Me.T3_L_Title.Text = Me.T3_L_Title.Text.Replace("{EDITION}", Edition)
        Me.T3_L_Description.Text = Me.T3_L_Description.Text.Replace("{EDITION}", Edition)
    End Sub

    ''' <summary>
    ''' ShowAskForDemo returns this Yes, or No from the cancel button, to its caller.
    ''' </summary>
    Private Sub T3_B_Test_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T3_B_Test.Click
        DialogResult = DialogResult.Yes
        Close()
    End Sub

    Private Sub T3_B_Chancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T3_B_Chancel.Click
        DialogResult = DialogResult.No
        Close()
    End Sub

    Private Sub T3_LL_Buy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T3_B_Buy.Click
        ShowRegistrierungsPage()
    End Sub

#End Region

    Private Sub T2_B_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T2_B_OK.Click

    End Sub
End Class
End Namespace
