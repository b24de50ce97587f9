Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Optionen
	Inherits System.Windows.Forms.Form

	'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Wird vom Windows Form-Designer benötigt.
	Private components As System.ComponentModel.IContainer

	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Optionen))
		Me.CB_AutomatischeUpdates = New System.Windows.Forms.CheckBox()
		Me.CB_Startbildschirm = New System.Windows.Forms.CheckBox()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CB_Druckqualität = New System.Windows.Forms.ComboBox()
		Me.CB_Drucker = New System.Windows.Forms.ComboBox()
		Me.CB_Tabellenkalkulation = New System.Windows.Forms.ComboBox()
		Me.CB_Design = New System.Windows.Forms.ComboBox()
		Me.CB_Fehlerbericht = New System.Windows.Forms.CheckBox()
		Me.CB_Scanninterface = New System.Windows.Forms.ComboBox()
		Me.CB_Scaneinweisung = New System.Windows.Forms.CheckBox()
		Me.CB_PendingSaveBehaviour = New System.Windows.Forms.ComboBox()
		Me.TabControl1 = New System.Windows.Forms.TabControl()
		Me.TP_Allgemein = New System.Windows.Forms.TabPage()
		Me.Btn_DefaultColor = New System.Windows.Forms.Button()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.TP_Drucker = New System.Windows.Forms.TabPage()
		Me.B_Papierschacht = New System.Windows.Forms.Button()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.TP_Scanner = New System.Windows.Forms.TabPage()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.TP_Proxy = New System.Windows.Forms.TabPage()
		Me.TB_P_Passwort = New System.Windows.Forms.TextBox()
		Me.L_P_Passwort = New System.Windows.Forms.Label()
		Me.TB_P_Benutername = New System.Windows.Forms.TextBox()
		Me.L_P_BenuterName = New System.Windows.Forms.Label()
		Me.CB_P_Anmeldung = New System.Windows.Forms.CheckBox()
		Me.TB_P_Server = New System.Windows.Forms.TextBox()
		Me.TB_P_Port = New System.Windows.Forms.TextBox()
		Me.L_P_Server = New System.Windows.Forms.Label()
		Me.RB_P_Manuell = New System.Windows.Forms.RadioButton()
		Me.RB_P_Automatisch_erkennen = New System.Windows.Forms.RadioButton()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.L_P_Port = New System.Windows.Forms.Label()
		Me.TP_DataConnect = New System.Windows.Forms.TabPage()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.B_OK = New System.Windows.Forms.Button()
		Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
		Me.B_Abbrechen = New System.Windows.Forms.Button()
		Me.CMS_Papierschacht = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.TabControl1.SuspendLayout()
		Me.TP_Allgemein.SuspendLayout()
		Me.TP_Drucker.SuspendLayout()
		Me.TP_Scanner.SuspendLayout()
		Me.TP_Proxy.SuspendLayout()
		Me.TP_DataConnect.SuspendLayout()
		Me.SuspendLayout()
		'
		'CB_AutomatischeUpdates
		'
		Me.CB_AutomatischeUpdates.AutoSize = True
		Me.CB_AutomatischeUpdates.Location = New System.Drawing.Point(28, 56)
		Me.CB_AutomatischeUpdates.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_AutomatischeUpdates.Name = "CB_AutomatischeUpdates"
		Me.CB_AutomatischeUpdates.Size = New System.Drawing.Size(215, 19)
		Me.CB_AutomatischeUpdates.TabIndex = 1
		Me.CB_AutomatischeUpdates.Text = "automatisch nach Updates suchen"
		Me.ToolTip1.SetToolTip(Me.CB_AutomatischeUpdates, resources.GetString("CB_AutomatischeUpdates.ToolTip"))
		Me.CB_AutomatischeUpdates.UseVisualStyleBackColor = True
		'
		'CB_Startbildschirm
		'
		Me.CB_Startbildschirm.AutoSize = True
		Me.CB_Startbildschirm.Location = New System.Drawing.Point(28, 25)
		Me.CB_Startbildschirm.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_Startbildschirm.Name = "CB_Startbildschirm"
		Me.CB_Startbildschirm.Size = New System.Drawing.Size(162, 19)
		Me.CB_Startbildschirm.TabIndex = 0
		Me.CB_Startbildschirm.Text = "Startbildschirm anzeigen"
		Me.ToolTip1.SetToolTip(Me.CB_Startbildschirm, "Über den Startbildschirm lassen sich die letzten geöffneten Formulare auswählen ")
		Me.CB_Startbildschirm.UseVisualStyleBackColor = True
		'
		'ToolTip1
		'
		Me.ToolTip1.AutomaticDelay = 50000
		Me.ToolTip1.AutoPopDelay = 30000
		Me.ToolTip1.InitialDelay = 500
		Me.ToolTip1.ReshowDelay = 100
		Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
		Me.ToolTip1.ToolTipTitle = "Info"
		'
		'CB_Druckqualität
		'
		Me.CB_Druckqualität.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CB_Druckqualität.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.CB_Druckqualität.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CB_Druckqualität.FormattingEnabled = True
		Me.CB_Druckqualität.Items.AddRange(New Object() {"(Standardqualität verwenden)", "Entwurf", "Niedrig", "Normal", "Hoch"})
		Me.CB_Druckqualität.Location = New System.Drawing.Point(28, 101)
		Me.CB_Druckqualität.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_Druckqualität.Name = "CB_Druckqualität"
		Me.CB_Druckqualität.Size = New System.Drawing.Size(492, 22)
		Me.CB_Druckqualität.TabIndex = 3
		Me.ToolTip1.SetToolTip(Me.CB_Druckqualität, resources.GetString("CB_Druckqualität.ToolTip"))
		'
		'CB_Drucker
		'
		Me.CB_Drucker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CB_Drucker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.CB_Drucker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CB_Drucker.FormattingEnabled = True
		Me.CB_Drucker.Location = New System.Drawing.Point(28, 47)
		Me.CB_Drucker.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_Drucker.Name = "CB_Drucker"
		Me.CB_Drucker.Size = New System.Drawing.Size(492, 22)
		Me.CB_Drucker.TabIndex = 1
		Me.ToolTip1.SetToolTip(Me.CB_Drucker, "Der Drucker, mit dem die Formulare standardmäßig ausgedruckt werden." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wählen Sie einen Drucker, der einen möglichst groß" &
        "en druckbaren Bereich hat.")
		'
		'CB_Tabellenkalkulation
		'
		Me.CB_Tabellenkalkulation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CB_Tabellenkalkulation.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.CB_Tabellenkalkulation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CB_Tabellenkalkulation.FormattingEnabled = True
		Me.CB_Tabellenkalkulation.Location = New System.Drawing.Point(28, 47)
		Me.CB_Tabellenkalkulation.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_Tabellenkalkulation.Name = "CB_Tabellenkalkulation"
		Me.CB_Tabellenkalkulation.Size = New System.Drawing.Size(492, 22)
		Me.CB_Tabellenkalkulation.TabIndex = 1
		Me.ToolTip1.SetToolTip(Me.CB_Tabellenkalkulation, resources.GetString("CB_Tabellenkalkulation.ToolTip"))
		'
		'CB_Design
		'
		Me.CB_Design.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CB_Design.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.CB_Design.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CB_Design.FormattingEnabled = True
		Me.CB_Design.Location = New System.Drawing.Point(28, 202)
		Me.CB_Design.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_Design.Name = "CB_Design"
		Me.CB_Design.Size = New System.Drawing.Size(453, 22)
		Me.CB_Design.TabIndex = 4
		Me.ToolTip1.SetToolTip(Me.CB_Design, "Legt die Optik des FormPrinters fest")
		'
		'CB_Fehlerbericht
		'
		Me.CB_Fehlerbericht.AutoSize = True
		Me.CB_Fehlerbericht.Location = New System.Drawing.Point(28, 89)
		Me.CB_Fehlerbericht.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_Fehlerbericht.Name = "CB_Fehlerbericht"
		Me.CB_Fehlerbericht.Size = New System.Drawing.Size(381, 19)
		Me.CB_Fehlerbericht.TabIndex = 2
		Me.CB_Fehlerbericht.Text = "automatisch einen Fehlerbericht bei ungewollten Fehlern senden"
		Me.ToolTip1.SetToolTip(Me.CB_Fehlerbericht, resources.GetString("CB_Fehlerbericht.ToolTip"))
		Me.CB_Fehlerbericht.UseVisualStyleBackColor = True
		'
		'CB_Scanninterface
		'
		Me.CB_Scanninterface.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CB_Scanninterface.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.CB_Scanninterface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CB_Scanninterface.FormattingEnabled = True
		Me.CB_Scanninterface.Location = New System.Drawing.Point(28, 47)
		Me.CB_Scanninterface.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_Scanninterface.Name = "CB_Scanninterface"
		Me.CB_Scanninterface.Size = New System.Drawing.Size(492, 22)
		Me.CB_Scanninterface.TabIndex = 1
		Me.ToolTip1.SetToolTip(Me.CB_Scanninterface, resources.GetString("CB_Scanninterface.ToolTip"))
		'
		'CB_Scaneinweisung
		'
		Me.CB_Scaneinweisung.AutoSize = True
		Me.CB_Scaneinweisung.Location = New System.Drawing.Point(28, 112)
		Me.CB_Scaneinweisung.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_Scaneinweisung.Name = "CB_Scaneinweisung"
		Me.CB_Scaneinweisung.Size = New System.Drawing.Size(243, 19)
		Me.CB_Scaneinweisung.TabIndex = 2
		Me.CB_Scaneinweisung.Text = "vor dem Scannen Einweisung anzeigen"
		Me.ToolTip1.SetToolTip(Me.CB_Scaneinweisung, "In der Einweisung wird erklärt, wie Sie das" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Formular im Scanner positionier" &
        "en müssen")
		Me.CB_Scaneinweisung.UseVisualStyleBackColor = True
		'
		'CB_PendingSaveBehaviour
		'
		Me.CB_PendingSaveBehaviour.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CB_PendingSaveBehaviour.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.CB_PendingSaveBehaviour.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CB_PendingSaveBehaviour.FormattingEnabled = True
		Me.CB_PendingSaveBehaviour.Items.AddRange(New Object() {"Nur bei Änderungen außer Formulareingaben warnen", "Bei allen Änderungen warnen"})
		Me.CB_PendingSaveBehaviour.Location = New System.Drawing.Point(28, 142)
		Me.CB_PendingSaveBehaviour.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_PendingSaveBehaviour.Name = "CB_PendingSaveBehaviour"
		Me.CB_PendingSaveBehaviour.Size = New System.Drawing.Size(453, 22)
		Me.CB_PendingSaveBehaviour.TabIndex = 3
		Me.ToolTip1.SetToolTip(Me.CB_PendingSaveBehaviour, "Legt fest, bei welchen ungespeicherten Änderungen im Formular" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "beim Schließen des FormP" &
        "rinters" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "auf die ungespeicherten Änderungen hingewiesen werden soll")
		'
		'TabControl1
		'
		Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TabControl1.Controls.Add(Me.TP_Allgemein)
		Me.TabControl1.Controls.Add(Me.TP_Drucker)
		Me.TabControl1.Controls.Add(Me.TP_Scanner)
		Me.TabControl1.Controls.Add(Me.TP_Proxy)
		Me.TabControl1.Controls.Add(Me.TP_DataConnect)
		Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TabControl1.Location = New System.Drawing.Point(10, 11)
		Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(557, 311)
		Me.TabControl1.TabIndex = 0
		'
		'TP_Allgemein
		'
		Me.TP_Allgemein.Controls.Add(Me.Btn_DefaultColor)
		Me.TP_Allgemein.Controls.Add(Me.Label3)
		Me.TP_Allgemein.Controls.Add(Me.CB_PendingSaveBehaviour)
		Me.TP_Allgemein.Controls.Add(Me.CB_Fehlerbericht)
		Me.TP_Allgemein.Controls.Add(Me.Label6)
		Me.TP_Allgemein.Controls.Add(Me.CB_Design)
		Me.TP_Allgemein.Controls.Add(Me.CB_AutomatischeUpdates)
		Me.TP_Allgemein.Controls.Add(Me.CB_Startbildschirm)
		Me.TP_Allgemein.Location = New System.Drawing.Point(4, 24)
		Me.TP_Allgemein.Margin = New System.Windows.Forms.Padding(4)
		Me.TP_Allgemein.Name = "TP_Allgemein"
		Me.TP_Allgemein.Padding = New System.Windows.Forms.Padding(4)
		Me.TP_Allgemein.Size = New System.Drawing.Size(549, 283)
		Me.TP_Allgemein.TabIndex = 0
		Me.TP_Allgemein.Text = "Allgemein"
		Me.TP_Allgemein.UseVisualStyleBackColor = True
		'
		'Btn_DefaultColor
		'
		Me.Btn_DefaultColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Btn_DefaultColor.Image = My.Resources.Resources.FontColor_16x_Colorized
		Me.Btn_DefaultColor.Location = New System.Drawing.Point(25, 241)
		Me.Btn_DefaultColor.Margin = New System.Windows.Forms.Padding(4)
		Me.Btn_DefaultColor.Name = "Btn_DefaultColor"
		Me.Btn_DefaultColor.Size = New System.Drawing.Size(165, 27)
		Me.Btn_DefaultColor.TabIndex = 5
		Me.Btn_DefaultColor.Text = "Standard Schriftfarbe..."
		Me.Btn_DefaultColor.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me.Btn_DefaultColor.UseVisualStyleBackColor = True
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(26, 123)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(247, 15)
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "Verhalten bei ungespeicherten Änderungen:"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(26, 182)
		Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(133, 15)
		Me.Label6.TabIndex = 3
		Me.Label6.Text = "Design der Oberfläche:"
		'
		'TP_Drucker
		'
		Me.TP_Drucker.Controls.Add(Me.B_Papierschacht)
		Me.TP_Drucker.Controls.Add(Me.Label2)
		Me.TP_Drucker.Controls.Add(Me.CB_Druckqualität)
		Me.TP_Drucker.Controls.Add(Me.Label1)
		Me.TP_Drucker.Controls.Add(Me.CB_Drucker)
		Me.TP_Drucker.Location = New System.Drawing.Point(4, 24)
		Me.TP_Drucker.Margin = New System.Windows.Forms.Padding(4)
		Me.TP_Drucker.Name = "TP_Drucker"
		Me.TP_Drucker.Size = New System.Drawing.Size(549, 283)
		Me.TP_Drucker.TabIndex = 1
		Me.TP_Drucker.Text = "Drucker"
		Me.TP_Drucker.UseVisualStyleBackColor = True
		'
		'B_Papierschacht
		'
		Me.B_Papierschacht.Location = New System.Drawing.Point(28, 155)
		Me.B_Papierschacht.Margin = New System.Windows.Forms.Padding(4)
		Me.B_Papierschacht.Name = "B_Papierschacht"
		Me.B_Papierschacht.Size = New System.Drawing.Size(243, 32)
		Me.B_Papierschacht.TabIndex = 5
		Me.B_Papierschacht.Text = "Druckerschacht Ausrichtung..."
		Me.ToolTip_Style.SetToolTip(Me.B_Papierschacht, "Wenn Sie ein Formular mit einem anderen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Papierformat drucken als das des Formulars" &
        "," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "benötigt der FormPrinter Informationen über" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "die Ausrichtung des Papiers im Druckerschacht." &
        "")
		Me.B_Papierschacht.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(25, 79)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(79, 15)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Druckqualität"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(25, 25)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(122, 15)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Verwendeter Drucker"
		'
		'TP_Scanner
		'
		Me.TP_Scanner.Controls.Add(Me.Label8)
		Me.TP_Scanner.Controls.Add(Me.CB_Scaneinweisung)
		Me.TP_Scanner.Controls.Add(Me.Label5)
		Me.TP_Scanner.Controls.Add(Me.CB_Scanninterface)
		Me.TP_Scanner.Location = New System.Drawing.Point(4, 24)
		Me.TP_Scanner.Margin = New System.Windows.Forms.Padding(4)
		Me.TP_Scanner.Name = "TP_Scanner"
		Me.TP_Scanner.Size = New System.Drawing.Size(549, 283)
		Me.TP_Scanner.TabIndex = 4
		Me.TP_Scanner.Text = "Scanner"
		Me.TP_Scanner.UseVisualStyleBackColor = True
		'
		'Label8
		'
		Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.Location = New System.Drawing.Point(25, 73)
		Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(495, 35)
		Me.Label8.TabIndex = 14
		Me.Label8.Text = "Wenn kein Scanner gefunden wird, werden automatisch auch die anderen Schnittstell" &
    "en ausprobiert"
		Me.ToolTip_Style.SetToolTip(Me.Label8, "Die Funktion finden Sie nun im neuen Druckdialog.")
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(25, 25)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(219, 15)
		Me.Label5.TabIndex = 0
		Me.Label5.Text = "Bevorzugte Schnittstelle zum Scannen:"
		'
		'TP_Proxy
		'
		Me.TP_Proxy.Controls.Add(Me.TB_P_Passwort)
		Me.TP_Proxy.Controls.Add(Me.L_P_Passwort)
		Me.TP_Proxy.Controls.Add(Me.TB_P_Benutername)
		Me.TP_Proxy.Controls.Add(Me.L_P_BenuterName)
		Me.TP_Proxy.Controls.Add(Me.CB_P_Anmeldung)
		Me.TP_Proxy.Controls.Add(Me.TB_P_Server)
		Me.TP_Proxy.Controls.Add(Me.TB_P_Port)
		Me.TP_Proxy.Controls.Add(Me.L_P_Server)
		Me.TP_Proxy.Controls.Add(Me.RB_P_Manuell)
		Me.TP_Proxy.Controls.Add(Me.RB_P_Automatisch_erkennen)
		Me.TP_Proxy.Controls.Add(Me.Label7)
		Me.TP_Proxy.Controls.Add(Me.L_P_Port)
		Me.TP_Proxy.Location = New System.Drawing.Point(4, 24)
		Me.TP_Proxy.Margin = New System.Windows.Forms.Padding(4)
		Me.TP_Proxy.Name = "TP_Proxy"
		Me.TP_Proxy.Size = New System.Drawing.Size(549, 283)
		Me.TP_Proxy.TabIndex = 3
		Me.TP_Proxy.Text = "Proxy"
		Me.TP_Proxy.UseVisualStyleBackColor = True
		'
		'TB_P_Passwort
		'
		Me.TB_P_Passwort.Location = New System.Drawing.Point(179, 200)
		Me.TB_P_Passwort.Margin = New System.Windows.Forms.Padding(4)
		Me.TB_P_Passwort.Name = "TB_P_Passwort"
		Me.TB_P_Passwort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
		Me.TB_P_Passwort.Size = New System.Drawing.Size(265, 21)
		Me.TB_P_Passwort.TabIndex = 11
		'
		'L_P_Passwort
		'
		Me.L_P_Passwort.AutoSize = True
		Me.L_P_Passwort.Location = New System.Drawing.Point(90, 205)
		Me.L_P_Passwort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.L_P_Passwort.Name = "L_P_Passwort"
		Me.L_P_Passwort.Size = New System.Drawing.Size(60, 15)
		Me.L_P_Passwort.TabIndex = 10
		Me.L_P_Passwort.Text = "Passwort:"
		'
		'TB_P_Benutername
		'
		Me.TB_P_Benutername.Location = New System.Drawing.Point(179, 164)
		Me.TB_P_Benutername.Margin = New System.Windows.Forms.Padding(4)
		Me.TB_P_Benutername.Name = "TB_P_Benutername"
		Me.TB_P_Benutername.Size = New System.Drawing.Size(265, 21)
		Me.TB_P_Benutername.TabIndex = 9
		'
		'L_P_BenuterName
		'
		Me.L_P_BenuterName.AutoSize = True
		Me.L_P_BenuterName.Location = New System.Drawing.Point(53, 169)
		Me.L_P_BenuterName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.L_P_BenuterName.Name = "L_P_BenuterName"
		Me.L_P_BenuterName.Size = New System.Drawing.Size(91, 15)
		Me.L_P_BenuterName.TabIndex = 8
		Me.L_P_BenuterName.Text = "Benutzername:"
		'
		'CB_P_Anmeldung
		'
		Me.CB_P_Anmeldung.AutoSize = True
		Me.CB_P_Anmeldung.Location = New System.Drawing.Point(179, 133)
		Me.CB_P_Anmeldung.Margin = New System.Windows.Forms.Padding(4)
		Me.CB_P_Anmeldung.Name = "CB_P_Anmeldung"
		Me.CB_P_Anmeldung.Size = New System.Drawing.Size(199, 19)
		Me.CB_P_Anmeldung.TabIndex = 7
		Me.CB_P_Anmeldung.Text = "Proxy-Server erfordert Kennwort"
		Me.CB_P_Anmeldung.UseVisualStyleBackColor = True
		'
		'TB_P_Server
		'
		Me.TB_P_Server.Location = New System.Drawing.Point(179, 97)
		Me.TB_P_Server.Margin = New System.Windows.Forms.Padding(4)
		Me.TB_P_Server.Name = "TB_P_Server"
		Me.TB_P_Server.Size = New System.Drawing.Size(265, 21)
		Me.TB_P_Server.TabIndex = 4
		'
		'TB_P_Port
		'
		Me.TB_P_Port.Location = New System.Drawing.Point(460, 97)
		Me.TB_P_Port.Margin = New System.Windows.Forms.Padding(4)
		Me.TB_P_Port.Name = "TB_P_Port"
		Me.TB_P_Port.Size = New System.Drawing.Size(72, 21)
		Me.TB_P_Port.TabIndex = 6
		Me.TB_P_Port.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'L_P_Server
		'
		Me.L_P_Server.AutoSize = True
		Me.L_P_Server.Location = New System.Drawing.Point(108, 101)
		Me.L_P_Server.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.L_P_Server.Name = "L_P_Server"
		Me.L_P_Server.Size = New System.Drawing.Size(45, 15)
		Me.L_P_Server.TabIndex = 3
		Me.L_P_Server.Text = "Server:"
		'
		'RB_P_Manuell
		'
		Me.RB_P_Manuell.AutoSize = True
		Me.RB_P_Manuell.Location = New System.Drawing.Point(179, 54)
		Me.RB_P_Manuell.Margin = New System.Windows.Forms.Padding(4)
		Me.RB_P_Manuell.Name = "RB_P_Manuell"
		Me.RB_P_Manuell.Size = New System.Drawing.Size(70, 19)
		Me.RB_P_Manuell.TabIndex = 2
		Me.RB_P_Manuell.Text = "Manuell"
		Me.RB_P_Manuell.UseVisualStyleBackColor = True
		'
		'RB_P_Automatisch_erkennen
		'
		Me.RB_P_Automatisch_erkennen.AutoSize = True
		Me.RB_P_Automatisch_erkennen.Checked = True
		Me.RB_P_Automatisch_erkennen.Location = New System.Drawing.Point(179, 25)
		Me.RB_P_Automatisch_erkennen.Margin = New System.Windows.Forms.Padding(4)
		Me.RB_P_Automatisch_erkennen.Name = "RB_P_Automatisch_erkennen"
		Me.RB_P_Automatisch_erkennen.Size = New System.Drawing.Size(147, 19)
		Me.RB_P_Automatisch_erkennen.TabIndex = 1
		Me.RB_P_Automatisch_erkennen.TabStop = True
		Me.RB_P_Automatisch_erkennen.Text = "Automatisch erkennen"
		Me.RB_P_Automatisch_erkennen.UseVisualStyleBackColor = True
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(17, 25)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(119, 15)
		Me.Label7.TabIndex = 0
		Me.Label7.Text = "Proxy-Einstellungen:"
		'
		'L_P_Port
		'
		Me.L_P_Port.AutoSize = True
		Me.L_P_Port.Location = New System.Drawing.Point(446, 101)
		Me.L_P_Port.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.L_P_Port.Name = "L_P_Port"
		Me.L_P_Port.Size = New System.Drawing.Size(10, 15)
		Me.L_P_Port.TabIndex = 5
		Me.L_P_Port.Text = ":"
		'
		'TP_DataConnect
		'
		Me.TP_DataConnect.Controls.Add(Me.Label4)
		Me.TP_DataConnect.Controls.Add(Me.CB_Tabellenkalkulation)
		Me.TP_DataConnect.Location = New System.Drawing.Point(4, 24)
		Me.TP_DataConnect.Margin = New System.Windows.Forms.Padding(4)
		Me.TP_DataConnect.Name = "TP_DataConnect"
		Me.TP_DataConnect.Size = New System.Drawing.Size(549, 283)
		Me.TP_DataConnect.TabIndex = 2
		Me.TP_DataConnect.Text = "DataConnect"
		Me.TP_DataConnect.UseVisualStyleBackColor = True
		'
		'Label4
		'
		Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(25, 25)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(182, 15)
		Me.Label4.TabIndex = 0
		Me.Label4.Text = "Verwendete Tabellenkalkulation"
		'
		'B_OK
		'
		Me.B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.B_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.B_OK.Location = New System.Drawing.Point(348, 329)
		Me.B_OK.Margin = New System.Windows.Forms.Padding(4)
		Me.B_OK.Name = "B_OK"
		Me.B_OK.Size = New System.Drawing.Size(102, 27)
		Me.B_OK.TabIndex = 1
		Me.B_OK.Text = "&OK"
		Me.B_OK.UseVisualStyleBackColor = True
		'
		'ToolTip_Style
		'
		Me.ToolTip_Style.AutomaticDelay = 50000
		Me.ToolTip_Style.AutoPopDelay = 30000
		Me.ToolTip_Style.InitialDelay = 500
		Me.ToolTip_Style.ReshowDelay = 100
		Me.ToolTip_Style.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
		Me.ToolTip_Style.ToolTipTitle = "Info"
		'
		'B_Abbrechen
		'
		Me.B_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.B_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.B_Abbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.B_Abbrechen.Location = New System.Drawing.Point(462, 329)
		Me.B_Abbrechen.Margin = New System.Windows.Forms.Padding(4)
		Me.B_Abbrechen.Name = "B_Abbrechen"
		Me.B_Abbrechen.Size = New System.Drawing.Size(102, 27)
		Me.B_Abbrechen.TabIndex = 2
		Me.B_Abbrechen.Text = "&Abbrechen"
		Me.B_Abbrechen.UseVisualStyleBackColor = True
		'
		'CMS_Papierschacht
		'
		Me.CMS_Papierschacht.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.CMS_Papierschacht.Name = "CMS_Papierschacht"
		Me.CMS_Papierschacht.Size = New System.Drawing.Size(61, 4)
		'
		'Optionen
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(577, 365)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.B_OK)
		Me.Controls.Add(Me.B_Abbrechen)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Optionen"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Optionen"
		Me.TabControl1.ResumeLayout(False)
		Me.TP_Allgemein.ResumeLayout(False)
		Me.TP_Allgemein.PerformLayout()
		Me.TP_Drucker.ResumeLayout(False)
		Me.TP_Drucker.PerformLayout()
		Me.TP_Scanner.ResumeLayout(False)
		Me.TP_Scanner.PerformLayout()
		Me.TP_Proxy.ResumeLayout(False)
		Me.TP_Proxy.PerformLayout()
		Me.TP_DataConnect.ResumeLayout(False)
		Me.TP_DataConnect.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents CB_AutomatischeUpdates As System.Windows.Forms.CheckBox
	Friend WithEvents CB_Startbildschirm As System.Windows.Forms.CheckBox
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TP_Allgemein As System.Windows.Forms.TabPage
	Friend WithEvents TP_Drucker As System.Windows.Forms.TabPage
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents CB_Druckqualität As System.Windows.Forms.ComboBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents CB_Drucker As System.Windows.Forms.ComboBox
	Friend WithEvents TP_DataConnect As System.Windows.Forms.TabPage
	Friend WithEvents B_OK As System.Windows.Forms.Button
	Friend WithEvents ToolTip_Style As System.Windows.Forms.ToolTip
	Friend WithEvents B_Abbrechen As System.Windows.Forms.Button
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents CB_Tabellenkalkulation As System.Windows.Forms.ComboBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents CB_Design As System.Windows.Forms.ComboBox
	Friend WithEvents TP_Proxy As TabPage
	Friend WithEvents TB_P_Passwort As TextBox
	Friend WithEvents L_P_Passwort As Label
	Friend WithEvents TB_P_Benutername As TextBox
	Friend WithEvents L_P_BenuterName As Label
	Friend WithEvents CB_P_Anmeldung As CheckBox
	Friend WithEvents TB_P_Server As TextBox
	Friend WithEvents TB_P_Port As TextBox
	Friend WithEvents L_P_Server As Label
	Friend WithEvents RB_P_Manuell As RadioButton
	Friend WithEvents RB_P_Automatisch_erkennen As RadioButton
	Friend WithEvents Label7 As Label
	Friend WithEvents L_P_Port As Label
	Friend WithEvents CB_Fehlerbericht As CheckBox
	Friend WithEvents B_Papierschacht As Button
	Friend WithEvents CMS_Papierschacht As ContextMenuStrip
	Friend WithEvents TP_Scanner As TabPage
	Friend WithEvents CB_Scaneinweisung As CheckBox
	Friend WithEvents Label5 As Label
	Friend WithEvents CB_Scanninterface As ComboBox
	Friend WithEvents Label3 As Label
	Friend WithEvents CB_PendingSaveBehaviour As ComboBox
	Friend WithEvents Btn_DefaultColor As Button
	Friend WithEvents Label8 As Label
End Class
End Namespace
