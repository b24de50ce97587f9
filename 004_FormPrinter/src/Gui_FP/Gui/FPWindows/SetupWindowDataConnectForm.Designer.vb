Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SetupWindowDataConnect
    Inherits Gui_FP.Gui.SetupWindow.SetupWindowBase

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SP_DC_Datenquelle = New FormPrinter.Gui_FP.Gui.Controls.SetupPage
        Me.TableLayoutPanel16 = New System.Windows.Forms.TableLayoutPanel
        Me.Label19 = New System.Windows.Forms.Label
        Me.TableLayoutPanel17 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.T7_L_Status = New System.Windows.Forms.Label
        Me.T7_PB_Status = New System.Windows.Forms.ProgressBar
        Me.T7_CL_SelectNewTable = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.T7_CL_Tabelle_bearbeiten = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.T7_CL_Connection_beenden = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.T7_CL_neue_Tabelle = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.T7_CL_vorhandene_Tabelle = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.Label20 = New System.Windows.Forms.Label
        Me.SP_DC_Datenbreich = New FormPrinter.Gui_FP.Gui.Controls.SetupPage
        Me.TableLayoutPanel18 = New System.Windows.Forms.TableLayoutPanel
        Me.Label21 = New System.Windows.Forms.Label
        Me.TableLayoutPanel19 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.T8_LL_ShowWorkbook = New System.Windows.Forms.LinkLabel
        Me.T8_LB_Bildunterschrift = New System.Windows.Forms.Label
        Me.T8_PB_Demo = New System.Windows.Forms.PictureBox
        Me.T8_CB_SelTabelle = New System.Windows.Forms.ComboBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.T8_TB_Startzelle = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
        Me.SP_DC_Datenquelle.SuspendLayout()
        Me.TableLayoutPanel16.SuspendLayout()
        Me.TableLayoutPanel17.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.SP_DC_Datenbreich.SuspendLayout()
        Me.TableLayoutPanel18.SuspendLayout()
        Me.TableLayoutPanel19.SuspendLayout()
        Me.Panel11.SuspendLayout()
        CType(Me.T8_PB_Demo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SP_DC_Datenquelle
        '
        Me.SP_DC_Datenquelle.Controls.Add(Me.TableLayoutPanel16)
        Me.SP_DC_Datenquelle.Name = "SP_DC_Datenquelle"
        Me.SP_DC_Datenquelle.Size = New System.Drawing.Size(604, 378)
        Me.SP_DC_Datenquelle.Text = "DC Quelle"
        '
        'TableLayoutPanel16
        '
        Me.TableLayoutPanel16.ColumnCount = 3
        Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel16.Controls.Add(Me.Label19, 1, 1)
        Me.TableLayoutPanel16.Controls.Add(Me.TableLayoutPanel17, 1, 2)
        Me.TableLayoutPanel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel16.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel16.Name = "TableLayoutPanel16"
        Me.TableLayoutPanel16.RowCount = 3
        Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel16.Size = New System.Drawing.Size(604, 378)
        Me.TableLayoutPanel16.TabIndex = 11
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(31, 15)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(234, 21)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "Wählen Sie Ihre Datenquelle aus"
        '
        'TableLayoutPanel17
        '
        Me.TableLayoutPanel17.ColumnCount = 2
        Me.TableLayoutPanel17.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel17.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel17.Controls.Add(Me.Panel9, 1, 2)
        Me.TableLayoutPanel17.Controls.Add(Me.Label20, 1, 1)
        Me.TableLayoutPanel17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel17.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel17.Name = "TableLayoutPanel17"
        Me.TableLayoutPanel17.RowCount = 3
        Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel17.Size = New System.Drawing.Size(532, 332)
        Me.TableLayoutPanel17.TabIndex = 3
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.T7_L_Status)
        Me.Panel9.Controls.Add(Me.T7_PB_Status)
        Me.Panel9.Controls.Add(Me.T7_CL_SelectNewTable)
        Me.Panel9.Controls.Add(Me.T7_CL_Tabelle_bearbeiten)
        Me.Panel9.Controls.Add(Me.T7_CL_Connection_beenden)
        Me.Panel9.Controls.Add(Me.T7_CL_neue_Tabelle)
        Me.Panel9.Controls.Add(Me.T7_CL_vorhandene_Tabelle)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(23, 63)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(506, 266)
        Me.Panel9.TabIndex = 0
        '
        'T7_L_Status
        '
        Me.T7_L_Status.AutoSize = True
        Me.T7_L_Status.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T7_L_Status.Location = New System.Drawing.Point(0, 97)
        Me.T7_L_Status.Name = "T7_L_Status"
        Me.T7_L_Status.Size = New System.Drawing.Size(160, 13)
        Me.T7_L_Status.TabIndex = 7
        Me.T7_L_Status.Text = "Arbeitsmappe wird geöffnet.."
        '
        'T7_PB_Status
        '
        Me.T7_PB_Status.Location = New System.Drawing.Point(3, 113)
        Me.T7_PB_Status.Name = "T7_PB_Status"
        Me.T7_PB_Status.Size = New System.Drawing.Size(500, 14)
        Me.T7_PB_Status.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.T7_PB_Status.TabIndex = 6
        '
        'T7_CL_SelectNewTable
        '
        Me.T7_CL_SelectNewTable.BackColor = System.Drawing.Color.Transparent
        Me.T7_CL_SelectNewTable.Description = "Hier haben Sie die Möglichkeit, eine andere Tabelle als Referenz zu verwenden.  " & _
            "Die Spalten müssen anschließend erneut zugeordnet werden."
        Me.T7_CL_SelectNewTable.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T7_CL_SelectNewTable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T7_CL_SelectNewTable.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T7_CL_SelectNewTable.Image = My.Resources.Resources.NewSpreadsheet
        Me.T7_CL_SelectNewTable.Location = New System.Drawing.Point(3, 16)
        Me.T7_CL_SelectNewTable.Name = "T7_CL_SelectNewTable"
        Me.T7_CL_SelectNewTable.Size = New System.Drawing.Size(470, 86)
        Me.T7_CL_SelectNewTable.TabIndex = 6
        Me.T7_CL_SelectNewTable.Text = "Neue Verbindung erzeugen"
        Me.T7_CL_SelectNewTable.Title = "Neue Verbindung erzeugen"
        Me.T7_CL_SelectNewTable.UseVisualStyleBackColor = False
        '
        'T7_CL_Tabelle_bearbeiten
        '
        Me.T7_CL_Tabelle_bearbeiten.BackColor = System.Drawing.Color.Transparent
        Me.T7_CL_Tabelle_bearbeiten.Description = "Passen Sie den Datenbereich der ausgewählten Tabelle an oder aktualisieren Sie di" & _
            "e Zuordnungen der Spalten."
        Me.T7_CL_Tabelle_bearbeiten.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T7_CL_Tabelle_bearbeiten.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T7_CL_Tabelle_bearbeiten.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T7_CL_Tabelle_bearbeiten.Image = My.Resources.Resources.RefreshSpreadsheet
        Me.T7_CL_Tabelle_bearbeiten.Location = New System.Drawing.Point(3, 113)
        Me.T7_CL_Tabelle_bearbeiten.Name = "T7_CL_Tabelle_bearbeiten"
        Me.T7_CL_Tabelle_bearbeiten.Size = New System.Drawing.Size(470, 86)
        Me.T7_CL_Tabelle_bearbeiten.TabIndex = 7
        Me.T7_CL_Tabelle_bearbeiten.Text = "Datenbereich  in aktueller Tabelle aktualisieren"
        Me.T7_CL_Tabelle_bearbeiten.Title = "Datenbereich  in aktueller Tabelle aktualisieren"
        Me.T7_CL_Tabelle_bearbeiten.UseVisualStyleBackColor = False
        '
        'T7_CL_Connection_beenden
        '
        Me.T7_CL_Connection_beenden.BackColor = System.Drawing.Color.Transparent
        Me.T7_CL_Connection_beenden.Description = "Diese Option hebt die DataConnect-Verbindung wieder auf."
        Me.T7_CL_Connection_beenden.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T7_CL_Connection_beenden.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T7_CL_Connection_beenden.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T7_CL_Connection_beenden.Image = My.Resources.Resources.Delete_Small
        Me.T7_CL_Connection_beenden.Location = New System.Drawing.Point(3, 200)
        Me.T7_CL_Connection_beenden.Name = "T7_CL_Connection_beenden"
        Me.T7_CL_Connection_beenden.Size = New System.Drawing.Size(470, 86)
        Me.T7_CL_Connection_beenden.TabIndex = 8
        Me.T7_CL_Connection_beenden.Text = "Verbindung löschen"
        Me.T7_CL_Connection_beenden.Title = "Verbindung löschen"
        Me.T7_CL_Connection_beenden.UseVisualStyleBackColor = False
        '
        'T7_CL_neue_Tabelle
        '
        Me.T7_CL_neue_Tabelle.BackColor = System.Drawing.Color.Transparent
        Me.T7_CL_neue_Tabelle.Description = "Eine neue Tabelle erzeugen, die die als Muster dient. Für erste Versuche empfohl" & _
            "en."
        Me.T7_CL_neue_Tabelle.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T7_CL_neue_Tabelle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T7_CL_neue_Tabelle.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T7_CL_neue_Tabelle.Image = My.Resources.Resources.NewSpreadsheet
        Me.T7_CL_neue_Tabelle.Location = New System.Drawing.Point(3, 16)
        Me.T7_CL_neue_Tabelle.Name = "T7_CL_neue_Tabelle"
        Me.T7_CL_neue_Tabelle.Size = New System.Drawing.Size(470, 86)
        Me.T7_CL_neue_Tabelle.TabIndex = 5
        Me.T7_CL_neue_Tabelle.Text = "Neue Tabelle erzeugen"
        Me.T7_CL_neue_Tabelle.Title = "Neue Tabelle erzeugen"
        Me.T7_CL_neue_Tabelle.UseVisualStyleBackColor = False
        '
        'T7_CL_vorhandene_Tabelle
        '
        Me.T7_CL_vorhandene_Tabelle.Description = "Hiermit können Sie den Inhalt einer bestehenden Tabelle an das Formular anbinden" & _
            "."
        Me.T7_CL_vorhandene_Tabelle.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T7_CL_vorhandene_Tabelle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T7_CL_vorhandene_Tabelle.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T7_CL_vorhandene_Tabelle.Image = My.Resources.Resources.OpenSpreadsheet
        Me.T7_CL_vorhandene_Tabelle.Location = New System.Drawing.Point(3, 113)
        Me.T7_CL_vorhandene_Tabelle.Name = "T7_CL_vorhandene_Tabelle"
        Me.T7_CL_vorhandene_Tabelle.Size = New System.Drawing.Size(470, 86)
        Me.T7_CL_vorhandene_Tabelle.TabIndex = 4
        Me.T7_CL_vorhandene_Tabelle.Text = "Vorhandene Tabelle verwenden"
        Me.T7_CL_vorhandene_Tabelle.Title = "Vorhandene Tabelle verwenden"
        Me.T7_CL_vorhandene_Tabelle.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(23, 19)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(489, 34)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Mit DataConnect können Sie den Dateninhalt von Excel- oder OpenOffice Tabellen mi" & _
            "t diesem Formular verknüpfen."
        '
        'SP_DC_Datenbreich
        '
        Me.SP_DC_Datenbreich.Controls.Add(Me.TableLayoutPanel18)
        Me.SP_DC_Datenbreich.Name = "SP_DC_Datenbreich"
        Me.SP_DC_Datenbreich.Size = New System.Drawing.Size(604, 378)
        Me.SP_DC_Datenbreich.Text = "DC Datenber."
        '
        'TableLayoutPanel18
        '
        Me.TableLayoutPanel18.ColumnCount = 3
        Me.TableLayoutPanel18.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel18.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel18.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel18.Controls.Add(Me.Label21, 1, 1)
        Me.TableLayoutPanel18.Controls.Add(Me.TableLayoutPanel19, 1, 2)
        Me.TableLayoutPanel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel18.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel18.Name = "TableLayoutPanel18"
        Me.TableLayoutPanel18.RowCount = 3
        Me.TableLayoutPanel18.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel18.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel18.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel18.Size = New System.Drawing.Size(604, 378)
        Me.TableLayoutPanel18.TabIndex = 11
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(31, 15)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(242, 21)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "Wählen Sie den Datenbereich aus"
        '
        'TableLayoutPanel19
        '
        Me.TableLayoutPanel19.ColumnCount = 2
        Me.TableLayoutPanel19.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel19.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel19.Controls.Add(Me.Panel11, 1, 2)
        Me.TableLayoutPanel19.Controls.Add(Me.Label22, 1, 1)
        Me.TableLayoutPanel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel19.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel19.Name = "TableLayoutPanel19"
        Me.TableLayoutPanel19.RowCount = 3
        Me.TableLayoutPanel19.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel19.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.TableLayoutPanel19.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel19.Size = New System.Drawing.Size(532, 332)
        Me.TableLayoutPanel19.TabIndex = 3
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.T8_LB_Bildunterschrift)
        Me.Panel11.Controls.Add(Me.T8_LL_ShowWorkbook)
        Me.Panel11.Controls.Add(Me.T8_PB_Demo)
        Me.Panel11.Controls.Add(Me.T8_CB_SelTabelle)
        Me.Panel11.Controls.Add(Me.Label23)
        Me.Panel11.Controls.Add(Me.T8_TB_Startzelle)
        Me.Panel11.Controls.Add(Me.Label24)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel11.Location = New System.Drawing.Point(23, 76)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(506, 253)
        Me.Panel11.TabIndex = 0
        '
        'T8_LL_ShowWorkbook
        '
        Me.T8_LL_ShowWorkbook.AutoSize = True
        Me.T8_LL_ShowWorkbook.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T8_LL_ShowWorkbook.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.T8_LL_ShowWorkbook.Location = New System.Drawing.Point(313, 72)
        Me.T8_LL_ShowWorkbook.Name = "T8_LL_ShowWorkbook"
        Me.T8_LL_ShowWorkbook.Size = New System.Drawing.Size(131, 15)
        Me.T8_LL_ShowWorkbook.TabIndex = 11
        Me.T8_LL_ShowWorkbook.TabStop = True
        Me.T8_LL_ShowWorkbook.Text = "Arbeitsmappe anzeigen"
        Me.ToolTip_Style.SetToolTip(Me.T8_LL_ShowWorkbook, "Macht die Datenquelle sichtbar und gibt Ihnen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "die Gelegenheit, deren Inhalte" & _
                " zu modifizieren.")
        '
        'T8_LB_Bildunterschrift
        '
        Me.T8_LB_Bildunterschrift.AutoSize = True
        Me.T8_LB_Bildunterschrift.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T8_LB_Bildunterschrift.Location = New System.Drawing.Point(30, 238)
        Me.T8_LB_Bildunterschrift.Name = "T8_LB_Bildunterschrift"
        Me.T8_LB_Bildunterschrift.Size = New System.Drawing.Size(208, 13)
        Me.T8_LB_Bildunterschrift.TabIndex = 10
        Me.T8_LB_Bildunterschrift.Text = "In diesem Beispiel ist die Startzelle B11."
        '
        'T8_PB_Demo
        '
        Me.T8_PB_Demo.Image = My.Resources.Resources.DemoTabelle
        Me.T8_PB_Demo.Location = New System.Drawing.Point(33, 108)
        Me.T8_PB_Demo.Name = "T8_PB_Demo"
        Me.T8_PB_Demo.Size = New System.Drawing.Size(436, 127)
        Me.T8_PB_Demo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.T8_PB_Demo.TabIndex = 9
        Me.T8_PB_Demo.TabStop = False
        '
        'T8_CB_SelTabelle
        '
        Me.T8_CB_SelTabelle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.T8_CB_SelTabelle.FormattingEnabled = True
        Me.T8_CB_SelTabelle.Location = New System.Drawing.Point(316, 44)
        Me.T8_CB_SelTabelle.Name = "T8_CB_SelTabelle"
        Me.T8_CB_SelTabelle.Size = New System.Drawing.Size(154, 25)
        Me.T8_CB_SelTabelle.TabIndex = 5
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(257, 47)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(53, 17)
        Me.Label23.TabIndex = 5
        Me.Label23.Text = "Tabelle:"
        '
        'T8_TB_Startzelle
        '
        Me.T8_TB_Startzelle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.T8_TB_Startzelle.Location = New System.Drawing.Point(89, 45)
        Me.T8_TB_Startzelle.Name = "T8_TB_Startzelle"
        Me.T8_TB_Startzelle.Size = New System.Drawing.Size(114, 25)
        Me.T8_TB_Startzelle.TabIndex = 4
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(24, 47)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(64, 17)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "Startzelle:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(23, 19)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(505, 34)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "Wählen Sie die Zelle aus, welche die obere linke Ecke des Datenbereichs darstellt" & _
            ". Die Anzahl der verwendeten Spalten und Datensätze wird automatisch erfasst."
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
        'SetupWindowDataConnect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 489)
        Me.Name = "SetupWindowDataConnect"
        Me.Title = ""
        Me.SP_DC_Datenquelle.ResumeLayout(False)
        Me.TableLayoutPanel16.ResumeLayout(False)
        Me.TableLayoutPanel16.PerformLayout()
        Me.TableLayoutPanel17.ResumeLayout(False)
        Me.TableLayoutPanel17.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.SP_DC_Datenbreich.ResumeLayout(False)
        Me.TableLayoutPanel18.ResumeLayout(False)
        Me.TableLayoutPanel18.PerformLayout()
        Me.TableLayoutPanel19.ResumeLayout(False)
        Me.TableLayoutPanel19.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        CType(Me.T8_PB_Demo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SP_DC_Datenquelle As Gui.Controls.SetupPage
    Friend WithEvents TableLayoutPanel16 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel17 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents T7_L_Status As System.Windows.Forms.Label
    Friend WithEvents T7_PB_Status As System.Windows.Forms.ProgressBar
    Friend WithEvents T7_CL_SelectNewTable As Gui.Controls.CommandLink
    Friend WithEvents T7_CL_Tabelle_bearbeiten As Gui.Controls.CommandLink
    Friend WithEvents T7_CL_Connection_beenden As Gui.Controls.CommandLink
    Friend WithEvents T7_CL_neue_Tabelle As Gui.Controls.CommandLink
    Friend WithEvents T7_CL_vorhandene_Tabelle As Gui.Controls.CommandLink
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents SP_DC_Datenbreich As Gui.Controls.SetupPage
    Friend WithEvents TableLayoutPanel18 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel19 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents T8_LL_ShowWorkbook As System.Windows.Forms.LinkLabel
    Friend WithEvents T8_LB_Bildunterschrift As System.Windows.Forms.Label
    Friend WithEvents T8_PB_Demo As System.Windows.Forms.PictureBox
    Friend WithEvents T8_CB_SelTabelle As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents T8_TB_Startzelle As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ToolTip_Style As System.Windows.Forms.ToolTip
End Class
End Namespace
