Namespace Gui_FP.Gui.FPWindows.SetupWindow
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupWindowFormular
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupWindowFormular))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TabControl1 = New FormPrinter.Gui_FP.Gui.Controls.HideableTabControl
        Me.TP_Format = New FormPrinter.Gui_FP.Gui.Controls.TabPageExtended
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel
        Me.Label2 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.Label12 = New System.Windows.Forms.Label
        Me.T1_PB_FormatVorschau = New System.Windows.Forms.PictureBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.T1_RB_Querformat = New System.Windows.Forms.RadioButton
        Me.T1_RB_Hochformat = New System.Windows.Forms.RadioButton
        Me.T1_CB_Format = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.T1_NUP_Height = New System.Windows.Forms.NumericUpDown
        Me.T1_NUP_Width = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TP_Formularschablone = New FormPrinter.Gui_FP.Gui.Controls.TabPageExtended
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel
        Me.Label5 = New System.Windows.Forms.Label
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.T3_L_Status = New System.Windows.Forms.Label
        Me.T3_PB_Status = New System.Windows.Forms.ProgressBar
        Me.T3_CL_Pdf_Import = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.T3_CL_Hintergrund_Drehen = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.T3_CL_einscannen = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.T3_CL_öffnen = New FormPrinter.Gui_FP.Gui.Controls.CommandLink
        Me.Label6 = New System.Windows.Forms.Label
        Me.TP_BildDrehen = New FormPrinter.Gui_FP.Gui.Controls.TabPageExtended
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.Label4 = New System.Windows.Forms.Label
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.T4_CB_Compress = New System.Windows.Forms.CheckBox
        Me.T4_L_Hinweis = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.T4_B_FormularDrehen = New System.Windows.Forms.Button
        Me.T4_PB_Vorschau = New System.Windows.Forms.PictureBox
        Me.T3_L_Description = New System.Windows.Forms.Label
        Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TP_Format.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel10.SuspendLayout()
        CType(Me.T1_PB_FormatVorschau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.T1_NUP_Height, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.T1_NUP_Width, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_Formularschablone.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TP_BildDrehen.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.T4_PB_Vorschau, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TabControl1.Controls.Add(Me.TP_Format)
        Me.TabControl1.Controls.Add(Me.TP_Formularschablone)
        Me.TabControl1.Controls.Add(Me.TP_BildDrehen)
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
        'TP_Format
        '
        Me.TP_Format.Controls.Add(Me.TableLayoutPanel7)
        Me.TP_Format.Location = New System.Drawing.Point(4, 27)
        Me.TP_Format.Name = "TP_Format"
        Me.TP_Format.Padding = New System.Windows.Forms.Padding(3)
        Me.TP_Format.Size = New System.Drawing.Size(604, 378)
        Me.TP_Format.TabIndex = 3
        Me.TP_Format.Text = "Format"
        Me.TP_Format.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 3
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.Label2, 1, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.TableLayoutPanel1, 1, 2)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 3
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(598, 372)
        Me.TableLayoutPanel7.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(31, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(170, 21)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Wählen Sie das Format"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel10, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(526, 326)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Label12)
        Me.Panel10.Controls.Add(Me.T1_PB_FormatVorschau)
        Me.Panel10.Controls.Add(Me.Label11)
        Me.Panel10.Controls.Add(Me.T1_RB_Querformat)
        Me.Panel10.Controls.Add(Me.T1_RB_Hochformat)
        Me.Panel10.Controls.Add(Me.T1_CB_Format)
        Me.Panel10.Controls.Add(Me.Label9)
        Me.Panel10.Controls.Add(Me.Label10)
        Me.Panel10.Controls.Add(Me.T1_NUP_Height)
        Me.Panel10.Controls.Add(Me.T1_NUP_Width)
        Me.Panel10.Controls.Add(Me.Label8)
        Me.Panel10.Controls.Add(Me.Label7)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(23, 63)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(500, 260)
        Me.Panel10.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(161, 137)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(104, 17)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Formatvorschau:"
        '
        'T1_PB_FormatVorschau
        '
        Me.T1_PB_FormatVorschau.BackColor = System.Drawing.Color.Transparent
        Me.T1_PB_FormatVorschau.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.T1_PB_FormatVorschau.Location = New System.Drawing.Point(164, 162)
        Me.T1_PB_FormatVorschau.Name = "T1_PB_FormatVorschau"
        Me.T1_PB_FormatVorschau.Size = New System.Drawing.Size(120, 120)
        Me.T1_PB_FormatVorschau.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.T1_PB_FormatVorschau.TabIndex = 14
        Me.T1_PB_FormatVorschau.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.Label11.Location = New System.Drawing.Point(210, 26)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(11, 85)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "|" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "|" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "|" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "|" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "|"
        '
        'T1_RB_Querformat
        '
        Me.T1_RB_Querformat.AutoSize = True
        Me.T1_RB_Querformat.Location = New System.Drawing.Point(232, 82)
        Me.T1_RB_Querformat.Name = "T1_RB_Querformat"
        Me.T1_RB_Querformat.Size = New System.Drawing.Size(94, 21)
        Me.T1_RB_Querformat.TabIndex = 12
        Me.T1_RB_Querformat.TabStop = True
        Me.T1_RB_Querformat.Text = "Querformat"
        Me.T1_RB_Querformat.UseVisualStyleBackColor = True
        '
        'T1_RB_Hochformat
        '
        Me.T1_RB_Hochformat.AutoSize = True
        Me.T1_RB_Hochformat.Location = New System.Drawing.Point(232, 61)
        Me.T1_RB_Hochformat.Name = "T1_RB_Hochformat"
        Me.T1_RB_Hochformat.Size = New System.Drawing.Size(95, 21)
        Me.T1_RB_Hochformat.TabIndex = 11
        Me.T1_RB_Hochformat.TabStop = True
        Me.T1_RB_Hochformat.Text = "Hochformat"
        Me.T1_RB_Hochformat.UseVisualStyleBackColor = True
        '
        'T1_CB_Format
        '
        Me.T1_CB_Format.DropDownHeight = 224
        Me.T1_CB_Format.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.T1_CB_Format.IntegralHeight = False
        Me.T1_CB_Format.Location = New System.Drawing.Point(229, 29)
        Me.T1_CB_Format.Name = "T1_CB_Format"
        Me.T1_CB_Format.Size = New System.Drawing.Size(218, 25)
        Me.T1_CB_Format.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(176, 73)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 17)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "cm"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(177, 44)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(25, 17)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "cm"
        '
        'T1_NUP_Height
        '
        Me.T1_NUP_Height.DecimalPlaces = 1
        Me.T1_NUP_Height.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.T1_NUP_Height.Location = New System.Drawing.Point(117, 71)
        Me.T1_NUP_Height.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.T1_NUP_Height.Minimum = New Decimal(New Integer() {11, 0, 0, 65536})
        Me.T1_NUP_Height.Name = "T1_NUP_Height"
        Me.T1_NUP_Height.Size = New System.Drawing.Size(59, 25)
        Me.T1_NUP_Height.TabIndex = 7
        Me.T1_NUP_Height.Value = New Decimal(New Integer() {11, 0, 0, 65536})
        '
        'T1_NUP_Width
        '
        Me.T1_NUP_Width.DecimalPlaces = 1
        Me.T1_NUP_Width.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.T1_NUP_Width.Location = New System.Drawing.Point(118, 42)
        Me.T1_NUP_Width.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.T1_NUP_Width.Minimum = New Decimal(New Integer() {11, 0, 0, 65536})
        Me.T1_NUP_Width.Name = "T1_NUP_Width"
        Me.T1_NUP_Width.Size = New System.Drawing.Size(59, 25)
        Me.T1_NUP_Width.TabIndex = 6
        Me.T1_NUP_Width.Value = New Decimal(New Integer() {11, 0, 0, 65536})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(70, 73)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(42, 17)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Höhe:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(68, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 17)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Breite:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(438, 34)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Messen Sie genau aus, welches Format Ihr zu bedruckendes Formular hat." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Jeder Millimeter ist für de" & _
            "n Erfolg entscheidend."
        '
        'TP_Formularschablone
        '
        Me.TP_Formularschablone.Controls.Add(Me.TableLayoutPanel6)
        Me.TP_Formularschablone.Location = New System.Drawing.Point(4, 27)
        Me.TP_Formularschablone.Name = "TP_Formularschablone"
        Me.TP_Formularschablone.Padding = New System.Windows.Forms.Padding(3)
        Me.TP_Formularschablone.Size = New System.Drawing.Size(604, 378)
        Me.TP_Formularschablone.TabIndex = 1
        Me.TP_Formularschablone.Text = "Schablone"
        Me.TP_Formularschablone.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 3
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.Label5, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel8, 1, 2)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 3
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(598, 372)
        Me.TableLayoutPanel6.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(31, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(376, 21)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Wie möchten Sie die Formularschablone beschaffen?"
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.Controls.Add(Me.Panel4, 1, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.Label6, 1, 1)
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 3
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(526, 326)
        Me.TableLayoutPanel8.TabIndex = 3
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.T3_L_Status)
        Me.Panel4.Controls.Add(Me.T3_PB_Status)
        Me.Panel4.Controls.Add(Me.T3_CL_Pdf_Import)
        Me.Panel4.Controls.Add(Me.T3_CL_Hintergrund_Drehen)
        Me.Panel4.Controls.Add(Me.T3_CL_einscannen)
        Me.Panel4.Controls.Add(Me.T3_CL_öffnen)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(23, 63)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(500, 260)
        Me.Panel4.TabIndex = 0
        '
        'T3_L_Status
        '
        Me.T3_L_Status.AutoSize = True
        Me.T3_L_Status.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T3_L_Status.Location = New System.Drawing.Point(-1, 115)
        Me.T3_L_Status.Name = "T3_L_Status"
        Me.T3_L_Status.Size = New System.Drawing.Size(133, 13)
        Me.T3_L_Status.TabIndex = 9
        Me.T3_L_Status.Text = "Bilder werden geladen..."
        '
        'T3_PB_Status
        '
        Me.T3_PB_Status.Location = New System.Drawing.Point(2, 131)
        Me.T3_PB_Status.Name = "T3_PB_Status"
        Me.T3_PB_Status.Size = New System.Drawing.Size(500, 14)
        Me.T3_PB_Status.TabIndex = 8
        '
        'T3_CL_Pdf_Import
        '
        Me.T3_CL_Pdf_Import.Description = "Mit wenigen Handgriffen können auch Pdf-Dateien importiert  werden."
        Me.T3_CL_Pdf_Import.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T3_CL_Pdf_Import.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T3_CL_Pdf_Import.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T3_CL_Pdf_Import.Image = My.Resources.Resources.arrow
        Me.T3_CL_Pdf_Import.Location = New System.Drawing.Point(3, 214)
        Me.T3_CL_Pdf_Import.Name = "T3_CL_Pdf_Import"
        Me.T3_CL_Pdf_Import.Size = New System.Drawing.Size(470, 70)
        Me.T3_CL_Pdf_Import.TabIndex = 6
        Me.T3_CL_Pdf_Import.Text = "Informationen zum Pdf-Import erhalten"
        Me.T3_CL_Pdf_Import.Title = "Informationen zum Pdf-Import erhalten"
        Me.T3_CL_Pdf_Import.UseVisualStyleBackColor = True
        '
        'T3_CL_Hintergrund_Drehen
        '
        Me.T3_CL_Hintergrund_Drehen.Description = "Es ist bereit eine Formularschablone geladen. Hier haben Sie die Möglichkeit, sie " & _
            "zu drehen."
        Me.T3_CL_Hintergrund_Drehen.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T3_CL_Hintergrund_Drehen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T3_CL_Hintergrund_Drehen.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T3_CL_Hintergrund_Drehen.Image = My.Resources.Resources.ArrowTransform
        Me.T3_CL_Hintergrund_Drehen.Location = New System.Drawing.Point(3, 200)
        Me.T3_CL_Hintergrund_Drehen.Name = "T3_CL_Hintergrund_Drehen"
        Me.T3_CL_Hintergrund_Drehen.Size = New System.Drawing.Size(470, 86)
        Me.T3_CL_Hintergrund_Drehen.TabIndex = 7
        Me.T3_CL_Hintergrund_Drehen.Text = "Aktuelle Schablone drehen"
        Me.T3_CL_Hintergrund_Drehen.Title = "Aktuelle Schablone drehen"
        Me.T3_CL_Hintergrund_Drehen.UseVisualStyleBackColor = True
        '
        'T3_CL_einscannen
        '
        Me.T3_CL_einscannen.Description = "Wenn das Formular noch nicht eingescannt wurde, wählen Sie diese Option. Der Sca" & _
            "nn wird dann automatisch auf die richtige Größe zugeschnitten."
        Me.T3_CL_einscannen.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T3_CL_einscannen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T3_CL_einscannen.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T3_CL_einscannen.Image = My.Resources.Resources.Einscannen
        Me.T3_CL_einscannen.Location = New System.Drawing.Point(3, 16)
        Me.T3_CL_einscannen.Name = "T3_CL_einscannen"
        Me.T3_CL_einscannen.Size = New System.Drawing.Size(470, 86)
        Me.T3_CL_einscannen.TabIndex = 4
        Me.T3_CL_einscannen.Text = "Formular jetzt einscannen"
        Me.T3_CL_einscannen.Title = "Formular jetzt einscannen"
        Me.T3_CL_einscannen.UseVisualStyleBackColor = True
        '
        'T3_CL_öffnen
        '
        Me.T3_CL_öffnen.Description = "Wählen Sie ein Bild aus, welches als Formularschablone verwendet werden soll. Es " & _
            "können auch mehere Bilder gleichzeitig geladen werden."
        Me.T3_CL_öffnen.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T3_CL_öffnen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.T3_CL_öffnen.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.T3_CL_öffnen.Image = My.Resources.Resources.OpenImage
        Me.T3_CL_öffnen.Location = New System.Drawing.Point(3, 108)
        Me.T3_CL_öffnen.Name = "T3_CL_öffnen"
        Me.T3_CL_öffnen.Size = New System.Drawing.Size(470, 86)
        Me.T3_CL_öffnen.TabIndex = 5
        Me.T3_CL_öffnen.Text = "Vorhandene Bilder öffnen"
        Me.T3_CL_öffnen.Title = "Vorhandene Bilder öffnen"
        Me.T3_CL_öffnen.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(23, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(476, 34)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Die Formularschablone ist idealerweise das eingescannte Formular. Mit der Schablon" & _
            "e können Sie erkennen, wo Sie die Textfelder etc. positionieren müssen."
        '
        'TP_BildDrehen
        '
        Me.TP_BildDrehen.Controls.Add(Me.TableLayoutPanel5)
        Me.TP_BildDrehen.Location = New System.Drawing.Point(4, 27)
        Me.TP_BildDrehen.Name = "TP_BildDrehen"
        Me.TP_BildDrehen.Padding = New System.Windows.Forms.Padding(3)
        Me.TP_BildDrehen.Size = New System.Drawing.Size(604, 378)
        Me.TP_BildDrehen.TabIndex = 2
        Me.TP_BildDrehen.Text = "Bild Drehen"
        Me.TP_BildDrehen.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Label4, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel9, 1, 2)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 3
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(598, 372)
        Me.TableLayoutPanel5.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(31, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(399, 21)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Überprüfen Sie, ob das Formular richtig dargestellt wird."
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.ColumnCount = 2
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel9.Controls.Add(Me.Panel5, 1, 2)
        Me.TableLayoutPanel9.Controls.Add(Me.T3_L_Description, 1, 1)
        Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 3
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(526, 326)
        Me.TableLayoutPanel9.TabIndex = 3
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.T4_CB_Compress)
        Me.Panel5.Controls.Add(Me.T4_L_Hinweis)
        Me.Panel5.Controls.Add(Me.Label17)
        Me.Panel5.Controls.Add(Me.T4_B_FormularDrehen)
        Me.Panel5.Controls.Add(Me.T4_PB_Vorschau)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(23, 81)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(500, 242)
        Me.Panel5.TabIndex = 0
        '
        'T4_CB_Compress
        '
        Me.T4_CB_Compress.AutoSize = True
        Me.T4_CB_Compress.Checked = True
        Me.T4_CB_Compress.CheckState = System.Windows.Forms.CheckState.Checked
        Me.T4_CB_Compress.Location = New System.Drawing.Point(284, 168)
        Me.T4_CB_Compress.Name = "T4_CB_Compress"
        Me.T4_CB_Compress.Size = New System.Drawing.Size(183, 21)
        Me.T4_CB_Compress.TabIndex = 4
        Me.T4_CB_Compress.Text = "Bild komprimiert speichern"
        Me.ToolTip_Style.SetToolTip(Me.T4_CB_Compress, resources.GetString("T4_CB_Compress.ToolTip"))
        Me.T4_CB_Compress.UseVisualStyleBackColor = True
        '
        'T4_L_Hinweis
        '
        Me.T4_L_Hinweis.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T4_L_Hinweis.Location = New System.Drawing.Point(281, 108)
        Me.T4_L_Hinweis.Name = "T4_L_Hinweis"
        Me.T4_L_Hinweis.Size = New System.Drawing.Size(214, 54)
        Me.T4_L_Hinweis.TabIndex = 3
        Me.T4_L_Hinweis.Text = "Hinweis: es wird nur das erste der x ausgewählten Bilder angezeigt."
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(0, 212)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(477, 56)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "Nach der Erstellung des Formulars können Sie die Textboxen etc. aus der linken Wer" & _
            "kzeugleiste auf das Formular ziehen."
        '
        'T4_B_FormularDrehen
        '
        Me.T4_B_FormularDrehen.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.T4_B_FormularDrehen.Location = New System.Drawing.Point(283, 59)
        Me.T4_B_FormularDrehen.Name = "T4_B_FormularDrehen"
        Me.T4_B_FormularDrehen.Size = New System.Drawing.Size(176, 46)
        Me.T4_B_FormularDrehen.TabIndex = 1
        Me.T4_B_FormularDrehen.Text = "Formular um 180° drehen"
        Me.T4_B_FormularDrehen.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.T4_B_FormularDrehen.UseVisualStyleBackColor = True
        '
        'T4_PB_Vorschau
        '
        Me.T4_PB_Vorschau.BackColor = System.Drawing.Color.Transparent
        Me.T4_PB_Vorschau.Location = New System.Drawing.Point(3, 9)
        Me.T4_PB_Vorschau.Name = "T4_PB_Vorschau"
        Me.T4_PB_Vorschau.Size = New System.Drawing.Size(245, 180)
        Me.T4_PB_Vorschau.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.T4_PB_Vorschau.TabIndex = 0
        Me.T4_PB_Vorschau.TabStop = False
        '
        'T3_L_Description
        '
        Me.T3_L_Description.Location = New System.Drawing.Point(23, 19)
        Me.T3_L_Description.Name = "T3_L_Description"
        Me.T3_L_Description.Size = New System.Drawing.Size(500, 51)
        Me.T3_L_Description.TabIndex = 1
        Me.T3_L_Description.Text = "Sollte das Formular auf dem Kopf stehen, drehen Sie es. Wird der Hintergrund verze" & _
            "rrt dargestellt, stimmt das angegebene Format nicht mit dem Format des Bildes üb" & _
            "erein."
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
        'SetupWindowFormular
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 489)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "SetupWindowFormular"
        Me.Title = ""
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TP_Format.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.T1_PB_FormatVorschau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.T1_NUP_Height, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.T1_NUP_Width, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_Formularschablone.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.TableLayoutPanel8.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.TP_BildDrehen.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.T4_PB_Vorschau, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As FormPrinter.Gui_FP.Gui.Controls.HideableTabControl
    Friend WithEvents TP_Format As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents T1_PB_FormatVorschau As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents T1_RB_Querformat As System.Windows.Forms.RadioButton
    Friend WithEvents T1_RB_Hochformat As System.Windows.Forms.RadioButton
    Friend WithEvents T1_CB_Format As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents T1_NUP_Height As System.Windows.Forms.NumericUpDown
    Friend WithEvents T1_NUP_Width As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TP_Formularschablone As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel8 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents T3_L_Status As System.Windows.Forms.Label
    Friend WithEvents T3_PB_Status As System.Windows.Forms.ProgressBar
    Friend WithEvents T3_CL_Pdf_Import As FormPrinter.Gui_FP.Gui.Controls.CommandLink
    Friend WithEvents T3_CL_Hintergrund_Drehen As FormPrinter.Gui_FP.Gui.Controls.CommandLink
    Friend WithEvents T3_CL_einscannen As FormPrinter.Gui_FP.Gui.Controls.CommandLink
    Friend WithEvents T3_CL_öffnen As FormPrinter.Gui_FP.Gui.Controls.CommandLink
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TP_BildDrehen As FormPrinter.Gui_FP.Gui.Controls.TabPageExtended
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel9 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents T4_CB_Compress As System.Windows.Forms.CheckBox
    Friend WithEvents T4_L_Hinweis As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents T4_B_FormularDrehen As System.Windows.Forms.Button
    Friend WithEvents T4_PB_Vorschau As System.Windows.Forms.PictureBox
    Friend WithEvents T3_L_Description As System.Windows.Forms.Label
    Friend WithEvents ToolTip_Style As System.Windows.Forms.ToolTip

End Class
End Namespace
