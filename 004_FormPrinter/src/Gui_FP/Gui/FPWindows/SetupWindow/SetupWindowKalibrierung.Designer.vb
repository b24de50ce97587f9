Imports FormPrinter.Gui_FP.Gui.Controls

Namespace Gui_FP.Gui.FPWindows.SetupWindow
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupWindowKalibrierung
    Inherits SetupWindowBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupWindowKalibrierung))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New FormPrinter.Gui_FP.Gui.Controls.HideableTabControl()
        Me.TP_KalibrierungEinleitung = New FormPrinter.Gui_FP.Gui.Controls.TabPageExtended()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel14 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel15 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.T5_LL_Zurücksetzen = New System.Windows.Forms.LinkLabel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.K_L_Description = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.T5_PB_info = New System.Windows.Forms.PictureBox()
        Me.TP_Kalibrierung = New FormPrinter.Gui_FP.Gui.Controls.TabPageExtended()
        Me.TableLayoutPanel20 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel21 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.T6_NUP_BottomLeft_X = New System.Windows.Forms.NumericUpDown()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.T6_NUP_BottomLeft_Y = New System.Windows.Forms.NumericUpDown()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.T6_NUP_TopRight_X = New System.Windows.Forms.NumericUpDown()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.T6_NUP_TopRight_Y = New System.Windows.Forms.NumericUpDown()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.T6_NUP_TopLeft_X = New System.Windows.Forms.NumericUpDown()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.T6_NUP_TopLeft_Y = New System.Windows.Forms.NumericUpDown()
        Me.K_L_mm_Vertikal_Hochformat = New System.Windows.Forms.Label()
        Me.PB_CalibrationScetch = New System.Windows.Forms.PictureBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TP_KalibrierungEinleitung.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel14.SuspendLayout()
        Me.TableLayoutPanel15.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel13.SuspendLayout()
        CType(Me.T5_PB_info, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_Kalibrierung.SuspendLayout()
        Me.TableLayoutPanel20.SuspendLayout()
        Me.TableLayoutPanel21.SuspendLayout()
        Me.Panel12.SuspendLayout()
        CType(Me.T6_NUP_BottomLeft_X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.T6_NUP_BottomLeft_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.T6_NUP_TopRight_X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.T6_NUP_TopRight_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.T6_NUP_TopLeft_X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.T6_NUP_TopLeft_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_CalibrationScetch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Location = New System.Drawing.Point(0, 41)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(612, 409)
        Me.Panel1.TabIndex = 12
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TP_KalibrierungEinleitung)
        Me.TabControl1.Controls.Add(Me.TP_Kalibrierung)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(612, 409)
        Me.TabControl1.TabIndex = 8
        Me.TabControl1.TabStop = False
        '
        'TP_KalibrierungEinleitung
        '
        Me.TP_KalibrierungEinleitung.Controls.Add(Me.PictureBox3)
        Me.TP_KalibrierungEinleitung.Controls.Add(Me.TableLayoutPanel14)
        Me.TP_KalibrierungEinleitung.Cursor = System.Windows.Forms.Cursors.Default
        Me.TP_KalibrierungEinleitung.Location = New System.Drawing.Point(4, 27)
        Me.TP_KalibrierungEinleitung.Name = "TP_KalibrierungEinleitung"
        Me.TP_KalibrierungEinleitung.Padding = New System.Windows.Forms.Padding(3)
        Me.TP_KalibrierungEinleitung.Size = New System.Drawing.Size(604, 378)
        Me.TP_KalibrierungEinleitung.TabIndex = 6
        Me.TP_KalibrierungEinleitung.Text = "Kalibr. 1"
        Me.TP_KalibrierungEinleitung.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = Global.FormPrinter.My.Resources.Resources.Logo
        Me.PictureBox3.Location = New System.Drawing.Point(538, 13)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(60, 51)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 13
        Me.PictureBox3.TabStop = False
        '
        'TableLayoutPanel14
        '
        Me.TableLayoutPanel14.ColumnCount = 3
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel14.Controls.Add(Me.Label18, 1, 1)
        Me.TableLayoutPanel14.Controls.Add(Me.TableLayoutPanel15, 1, 2)
        Me.TableLayoutPanel14.Controls.Add(Me.Panel13, 2, 2)
        Me.TableLayoutPanel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel14.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel14.Name = "TableLayoutPanel14"
        Me.TableLayoutPanel14.RowCount = 3
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel14.Size = New System.Drawing.Size(598, 372)
        Me.TableLayoutPanel14.TabIndex = 9
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(31, 15)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(261, 21)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Kalibrierung von Drucker && Scanner"
        '
        'TableLayoutPanel15
        '
        Me.TableLayoutPanel15.ColumnCount = 2
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel15.Controls.Add(Me.Panel8, 1, 2)
        Me.TableLayoutPanel15.Controls.Add(Me.K_L_Description, 1, 1)
        Me.TableLayoutPanel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel15.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel15.Name = "TableLayoutPanel15"
        Me.TableLayoutPanel15.RowCount = 3
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel15.Size = New System.Drawing.Size(526, 326)
        Me.TableLayoutPanel15.TabIndex = 3
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.T5_LL_Zurücksetzen)
        Me.Panel8.Controls.Add(Me.Label33)
        Me.Panel8.Controls.Add(Me.Label32)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(23, 63)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(500, 260)
        Me.Panel8.TabIndex = 0
        '
        'T5_LL_Zurücksetzen
        '
        Me.T5_LL_Zurücksetzen.ActiveLinkColor = System.Drawing.Color.Gray
        Me.T5_LL_Zurücksetzen.AutoSize = True
        Me.T5_LL_Zurücksetzen.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T5_LL_Zurücksetzen.LinkColor = System.Drawing.Color.Gray
        Me.T5_LL_Zurücksetzen.Location = New System.Drawing.Point(5, 245)
        Me.T5_LL_Zurücksetzen.Name = "T5_LL_Zurücksetzen"
        Me.T5_LL_Zurücksetzen.Size = New System.Drawing.Size(217, 15)
        Me.T5_LL_Zurücksetzen.TabIndex = 4
        Me.T5_LL_Zurücksetzen.TabStop = True
        Me.T5_LL_Zurücksetzen.Text = "Kalibrierungen aller Geräte zurücksetzen"
        Me.T5_LL_Zurücksetzen.VisitedLinkColor = System.Drawing.Color.Gray
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(5, 136)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(503, 104)
        Me.Label33.TabIndex = 11
        Me.Label33.Text = resources.GetString("Label33.Text")
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(5, 26)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(492, 105)
        Me.Label32.TabIndex = 10
        Me.Label32.Text = resources.GetString("Label32.Text")
        '
        'K_L_Description
        '
        Me.K_L_Description.AutoSize = True
        Me.K_L_Description.Location = New System.Drawing.Point(23, 19)
        Me.K_L_Description.Name = "K_L_Description"
        Me.K_L_Description.Size = New System.Drawing.Size(485, 34)
        Me.K_L_Description.TabIndex = 1
        Me.K_L_Description.Text = "Manche Drucker und Scanner sind in Sache exakte Positionierung etwas ungenau. Nac" & _
            "h der Kalibrierung werden die Ungenauigkeiten ausgeglichen."
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.T5_PB_info)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel13.Location = New System.Drawing.Point(563, 43)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(32, 326)
        Me.Panel13.TabIndex = 4
        '
        'T5_PB_info
        '
        Me.T5_PB_info.Cursor = System.Windows.Forms.Cursors.Default
        Me.T5_PB_info.Image = Global.FormPrinter.My.Resources.Resources.Help
        Me.T5_PB_info.Location = New System.Drawing.Point(3, 252)
        Me.T5_PB_info.Name = "T5_PB_info"
        Me.T5_PB_info.Size = New System.Drawing.Size(16, 16)
        Me.T5_PB_info.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.T5_PB_info.TabIndex = 16
        Me.T5_PB_info.TabStop = False
        Me.ToolTip_Style.SetToolTip(Me.T5_PB_info, resources.GetString("T5_PB_info.ToolTip"))
        '
        'TP_Kalibrierung
        '
        Me.TP_Kalibrierung.Controls.Add(Me.TableLayoutPanel20)
        Me.TP_Kalibrierung.Location = New System.Drawing.Point(4, 27)
        Me.TP_Kalibrierung.Name = "TP_Kalibrierung"
        Me.TP_Kalibrierung.Size = New System.Drawing.Size(604, 378)
        Me.TP_Kalibrierung.TabIndex = 10
        Me.TP_Kalibrierung.Text = "Kalibr. 2"
        Me.TP_Kalibrierung.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel20
        '
        Me.TableLayoutPanel20.ColumnCount = 3
        Me.TableLayoutPanel20.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel20.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel20.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel20.Controls.Add(Me.Label25, 1, 1)
        Me.TableLayoutPanel20.Controls.Add(Me.TableLayoutPanel21, 1, 2)
        Me.TableLayoutPanel20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel20.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel20.Name = "TableLayoutPanel20"
        Me.TableLayoutPanel20.RowCount = 3
        Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel20.Size = New System.Drawing.Size(604, 378)
        Me.TableLayoutPanel20.TabIndex = 11
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(31, 15)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(250, 21)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "Tragen Sie hier die Ergebnisse  ein."
        '
        'TableLayoutPanel21
        '
        Me.TableLayoutPanel21.ColumnCount = 2
        Me.TableLayoutPanel21.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel21.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel21.Controls.Add(Me.Panel12, 1, 2)
        Me.TableLayoutPanel21.Controls.Add(Me.Label26, 1, 1)
        Me.TableLayoutPanel21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel21.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel21.Name = "TableLayoutPanel21"
        Me.TableLayoutPanel21.RowCount = 3
        Me.TableLayoutPanel21.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel21.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel21.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel21.Size = New System.Drawing.Size(532, 332)
        Me.TableLayoutPanel21.TabIndex = 3
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.T6_NUP_BottomLeft_X)
        Me.Panel12.Controls.Add(Me.Label31)
        Me.Panel12.Controls.Add(Me.T6_NUP_BottomLeft_Y)
        Me.Panel12.Controls.Add(Me.Label30)
        Me.Panel12.Controls.Add(Me.T6_NUP_TopRight_X)
        Me.Panel12.Controls.Add(Me.Label29)
        Me.Panel12.Controls.Add(Me.T6_NUP_TopRight_Y)
        Me.Panel12.Controls.Add(Me.Label28)
        Me.Panel12.Controls.Add(Me.T6_NUP_TopLeft_X)
        Me.Panel12.Controls.Add(Me.Label27)
        Me.Panel12.Controls.Add(Me.T6_NUP_TopLeft_Y)
        Me.Panel12.Controls.Add(Me.K_L_mm_Vertikal_Hochformat)
        Me.Panel12.Controls.Add(Me.PB_CalibrationScetch)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel12.Location = New System.Drawing.Point(23, 63)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(506, 266)
        Me.Panel12.TabIndex = 0
        '
        'T6_NUP_BottomLeft_X
        '
        Me.T6_NUP_BottomLeft_X.BackColor = System.Drawing.Color.Yellow
        Me.T6_NUP_BottomLeft_X.DecimalPlaces = 1
        Me.T6_NUP_BottomLeft_X.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.T6_NUP_BottomLeft_X.Location = New System.Drawing.Point(76, 207)
        Me.T6_NUP_BottomLeft_X.Name = "T6_NUP_BottomLeft_X"
        Me.T6_NUP_BottomLeft_X.Size = New System.Drawing.Size(48, 25)
        Me.T6_NUP_BottomLeft_X.TabIndex = 9
        Me.T6_NUP_BottomLeft_X.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(123, 209)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(30, 17)
        Me.Label31.TabIndex = 22
        Me.Label31.Text = "mm"
        '
        'T6_NUP_BottomLeft_Y
        '
        Me.T6_NUP_BottomLeft_Y.BackColor = System.Drawing.Color.Yellow
        Me.T6_NUP_BottomLeft_Y.DecimalPlaces = 1
        Me.T6_NUP_BottomLeft_Y.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.T6_NUP_BottomLeft_Y.Location = New System.Drawing.Point(122, 259)
        Me.T6_NUP_BottomLeft_Y.Name = "T6_NUP_BottomLeft_Y"
        Me.T6_NUP_BottomLeft_Y.Size = New System.Drawing.Size(48, 25)
        Me.T6_NUP_BottomLeft_Y.TabIndex = 10
        Me.T6_NUP_BottomLeft_Y.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(169, 261)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(30, 17)
        Me.Label30.TabIndex = 20
        Me.Label30.Text = "mm"
        '
        'T6_NUP_TopRight_X
        '
        Me.T6_NUP_TopRight_X.BackColor = System.Drawing.Color.Yellow
        Me.T6_NUP_TopRight_X.DecimalPlaces = 1
        Me.T6_NUP_TopRight_X.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.T6_NUP_TopRight_X.Location = New System.Drawing.Point(379, 57)
        Me.T6_NUP_TopRight_X.Name = "T6_NUP_TopRight_X"
        Me.T6_NUP_TopRight_X.Size = New System.Drawing.Size(48, 25)
        Me.T6_NUP_TopRight_X.TabIndex = 8
        Me.T6_NUP_TopRight_X.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(426, 59)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(30, 17)
        Me.Label29.TabIndex = 18
        Me.Label29.Text = "mm"
        '
        'T6_NUP_TopRight_Y
        '
        Me.T6_NUP_TopRight_Y.BackColor = System.Drawing.Color.Yellow
        Me.T6_NUP_TopRight_Y.DecimalPlaces = 1
        Me.T6_NUP_TopRight_Y.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.T6_NUP_TopRight_Y.Location = New System.Drawing.Point(336, 1)
        Me.T6_NUP_TopRight_Y.Name = "T6_NUP_TopRight_Y"
        Me.T6_NUP_TopRight_Y.Size = New System.Drawing.Size(48, 25)
        Me.T6_NUP_TopRight_Y.TabIndex = 7
        Me.T6_NUP_TopRight_Y.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(383, 4)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(30, 17)
        Me.Label28.TabIndex = 16
        Me.Label28.Text = "mm"
        '
        'T6_NUP_TopLeft_X
        '
        Me.T6_NUP_TopLeft_X.BackColor = System.Drawing.Color.Yellow
        Me.T6_NUP_TopLeft_X.DecimalPlaces = 1
        Me.T6_NUP_TopLeft_X.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.T6_NUP_TopLeft_X.Location = New System.Drawing.Point(72, 57)
        Me.T6_NUP_TopLeft_X.Name = "T6_NUP_TopLeft_X"
        Me.T6_NUP_TopLeft_X.Size = New System.Drawing.Size(48, 25)
        Me.T6_NUP_TopLeft_X.TabIndex = 6
        Me.T6_NUP_TopLeft_X.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(119, 59)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(30, 17)
        Me.Label27.TabIndex = 14
        Me.Label27.Text = "mm"
        '
        'T6_NUP_TopLeft_Y
        '
        Me.T6_NUP_TopLeft_Y.BackColor = System.Drawing.Color.Yellow
        Me.T6_NUP_TopLeft_Y.DecimalPlaces = 1
        Me.T6_NUP_TopLeft_Y.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.T6_NUP_TopLeft_Y.Location = New System.Drawing.Point(121, 2)
        Me.T6_NUP_TopLeft_Y.Name = "T6_NUP_TopLeft_Y"
        Me.T6_NUP_TopLeft_Y.Size = New System.Drawing.Size(48, 25)
        Me.T6_NUP_TopLeft_Y.TabIndex = 5
        Me.T6_NUP_TopLeft_Y.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'K_L_mm_Vertikal_Hochformat
        '
        Me.K_L_mm_Vertikal_Hochformat.AutoSize = True
        Me.K_L_mm_Vertikal_Hochformat.Location = New System.Drawing.Point(168, 4)
        Me.K_L_mm_Vertikal_Hochformat.Name = "K_L_mm_Vertikal_Hochformat"
        Me.K_L_mm_Vertikal_Hochformat.Size = New System.Drawing.Size(30, 17)
        Me.K_L_mm_Vertikal_Hochformat.TabIndex = 12
        Me.K_L_mm_Vertikal_Hochformat.Text = "mm"
        '
        'PB_CalibrationScetch
        '
        Me.PB_CalibrationScetch.Image = Global.FormPrinter.My.Resources.Resources.Kalibrierung
        Me.PB_CalibrationScetch.Location = New System.Drawing.Point(74, 2)
        Me.PB_CalibrationScetch.Name = "PB_CalibrationScetch"
        Me.PB_CalibrationScetch.Size = New System.Drawing.Size(361, 295)
        Me.PB_CalibrationScetch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_CalibrationScetch.TabIndex = 0
        Me.PB_CalibrationScetch.TabStop = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(23, 19)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(489, 34)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "Bitte messen Sie den Abstand zwischen dem Seitenrand und der Kreismittelpunkte auf" & _
            " einen drittel Millimeter genau. Tragen Sie die Ergebnisse hier ein."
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
        'SetupWindowKalibrierung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 489)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "SetupWindowKalibrierung"
        Me.Title = ""
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TP_KalibrierungEinleitung.ResumeLayout(False)
        Me.TP_KalibrierungEinleitung.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel14.ResumeLayout(False)
        Me.TableLayoutPanel14.PerformLayout()
        Me.TableLayoutPanel15.ResumeLayout(False)
        Me.TableLayoutPanel15.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        CType(Me.T5_PB_info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_Kalibrierung.ResumeLayout(False)
        Me.TableLayoutPanel20.ResumeLayout(False)
        Me.TableLayoutPanel20.PerformLayout()
        Me.TableLayoutPanel21.ResumeLayout(False)
        Me.TableLayoutPanel21.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        CType(Me.T6_NUP_BottomLeft_X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.T6_NUP_BottomLeft_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.T6_NUP_TopRight_X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.T6_NUP_TopRight_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.T6_NUP_TopLeft_X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.T6_NUP_TopLeft_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_CalibrationScetch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As HideableTabControl
    Friend WithEvents TP_KalibrierungEinleitung As TabPageExtended
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel14 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel15 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents T5_LL_Zurücksetzen As System.Windows.Forms.LinkLabel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents K_L_Description As System.Windows.Forms.Label
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Private WithEvents T5_PB_info As System.Windows.Forms.PictureBox
    Friend WithEvents TP_Kalibrierung As TabPageExtended
    Friend WithEvents TableLayoutPanel20 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel21 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents T6_NUP_BottomLeft_X As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents T6_NUP_BottomLeft_Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents T6_NUP_TopRight_X As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents T6_NUP_TopRight_Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents T6_NUP_TopLeft_X As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents T6_NUP_TopLeft_Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents K_L_mm_Vertikal_Hochformat As System.Windows.Forms.Label
    Friend WithEvents PB_CalibrationScetch As System.Windows.Forms.PictureBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents ToolTip_Style As System.Windows.Forms.ToolTip


End Class
End Namespace
