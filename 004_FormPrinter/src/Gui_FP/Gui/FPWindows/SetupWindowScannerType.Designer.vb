Namespace Gui_FP.Gui.FPWindows
Partial Class SetupWindowScannerType
    Inherits SetupWindow.SetupWindowBase

    'Hinweis: Die folgende Prozedur ist für den Designer erforderlich.
    'Das Bearbeiten ist mit dem Microsoft Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupWindowScannerType))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New FormPrinter.Gui_FP.Gui.Controls.HideableTabControl()
        Me.TP_Type = New System.Windows.Forms.TabPage()
        Me.SP_Type = New FormPrinter.Gui_FP.Gui.Controls.SetupPage()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.T1_P_Content = New System.Windows.Forms.Panel()
        Me.T1_P_PaperFeedScanner = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.T1_P_FlatbedScanner = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TP_FeedSheetScannerAlign = New System.Windows.Forms.TabPage()
        Me.SP_FeedSheetScannerAlign = New FormPrinter.Gui_FP.Gui.Controls.SetupPage()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.T2_P_Orientations = New System.Windows.Forms.Panel()
        Me.T2_P_AlignLeft = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.PictureBox15 = New System.Windows.Forms.PictureBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.T2_P_AlignCenter = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.T2_P_AlignRight = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.SelectablePanel1 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SelectablePanel2 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel40 = New System.Windows.Forms.Panel()
        Me.PictureBox35 = New System.Windows.Forms.PictureBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.SelectablePanel3 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SelectablePanel20 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.PictureBox36 = New System.Windows.Forms.PictureBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.SelectablePanel21 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel46 = New System.Windows.Forms.Panel()
        Me.PictureBox41 = New System.Windows.Forms.PictureBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.SelectablePanel22 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.PictureBox37 = New System.Windows.Forms.PictureBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.SelectablePanel26 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel47 = New System.Windows.Forms.Panel()
        Me.PictureBox42 = New System.Windows.Forms.PictureBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.SelectablePanel27 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel52 = New System.Windows.Forms.Panel()
        Me.PictureBox47 = New System.Windows.Forms.PictureBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.SelectablePanel28 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel48 = New System.Windows.Forms.Panel()
        Me.PictureBox43 = New System.Windows.Forms.PictureBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.SelectablePanel15 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.PictureBox30 = New System.Windows.Forms.PictureBox()
        Me.SelectablePanel11 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.PictureBox26 = New System.Windows.Forms.PictureBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.SelectablePanel14 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.PictureBox29 = New System.Windows.Forms.PictureBox()
        Me.SelectablePanel12 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.PictureBox27 = New System.Windows.Forms.PictureBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.SelectablePanel13 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.PictureBox28 = New System.Windows.Forms.PictureBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.SelectablePanel6 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.PictureBox21 = New System.Windows.Forms.PictureBox()
        Me.SelectablePanel7 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.PictureBox22 = New System.Windows.Forms.PictureBox()
        Me.SelectablePanel10 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.PictureBox25 = New System.Windows.Forms.PictureBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.SelectablePanel8 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.PictureBox23 = New System.Windows.Forms.PictureBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.SelectablePanel9 = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.PictureBox24 = New System.Windows.Forms.PictureBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.T2_P_FaceUp = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.PictureBox14 = New System.Windows.Forms.PictureBox()
        Me.T2_P_FaceDown = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.PictureBox16 = New System.Windows.Forms.PictureBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TP_DeskScannerAlignVertical = New System.Windows.Forms.TabPage()
        Me.SP_DeskScannerAlignVertical = New FormPrinter.Gui_FP.Gui.Controls.SetupPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.T3_P_TopRightV = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.T3_P_TopLeftV = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.T3_P_BottomRightV = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.T3_P_BottomLeftV = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.PB_BottomLeft = New System.Windows.Forms.PictureBox()
        Me.L_BottomLeft = New System.Windows.Forms.Label()
        Me.T3_P_TopRightH = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PictureBox17 = New System.Windows.Forms.PictureBox()
        Me.T3_P_BottomRightH = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        Me.T3_P_TopLeftH = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PictureBox18 = New System.Windows.Forms.PictureBox()
        Me.T3_P_BottomLeftH = New FormPrinter.Gui_FP.Gui.Controls.SelectablePanel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.PB_TopLeft = New System.Windows.Forms.PictureBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TP_Type.SuspendLayout()
        Me.SP_Type.SuspendLayout()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.T1_P_Content.SuspendLayout()
        Me.T1_P_PaperFeedScanner.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T1_P_FlatbedScanner.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_FeedSheetScannerAlign.SuspendLayout()
        Me.SP_FeedSheetScannerAlign.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.T2_P_Orientations.SuspendLayout()
        Me.T2_P_AlignLeft.SuspendLayout()
        Me.Panel8.SuspendLayout()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T2_P_AlignCenter.SuspendLayout()
        Me.Panel33.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T2_P_AlignRight.SuspendLayout()
        Me.Panel10.SuspendLayout()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel1.SuspendLayout()
        Me.Panel9.SuspendLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel2.SuspendLayout()
        Me.Panel40.SuspendLayout()
        CType(Me.PictureBox35, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel3.SuspendLayout()
        Me.Panel34.SuspendLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel20.SuspendLayout()
        Me.Panel41.SuspendLayout()
        CType(Me.PictureBox36, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel21.SuspendLayout()
        Me.Panel46.SuspendLayout()
        CType(Me.PictureBox41, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel22.SuspendLayout()
        Me.Panel42.SuspendLayout()
        CType(Me.PictureBox37, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel26.SuspendLayout()
        Me.Panel47.SuspendLayout()
        CType(Me.PictureBox42, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel27.SuspendLayout()
        Me.Panel52.SuspendLayout()
        CType(Me.PictureBox47, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel28.SuspendLayout()
        Me.Panel48.SuspendLayout()
        CType(Me.PictureBox43, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel16.SuspendLayout()
        Me.SelectablePanel15.SuspendLayout()
        Me.Panel27.SuspendLayout()
        CType(Me.PictureBox30, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel11.SuspendLayout()
        Me.Panel23.SuspendLayout()
        CType(Me.PictureBox26, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel14.SuspendLayout()
        Me.Panel26.SuspendLayout()
        CType(Me.PictureBox29, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel12.SuspendLayout()
        Me.Panel24.SuspendLayout()
        CType(Me.PictureBox27, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel13.SuspendLayout()
        Me.Panel25.SuspendLayout()
        CType(Me.PictureBox28, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        Me.SelectablePanel6.SuspendLayout()
        Me.Panel17.SuspendLayout()
        CType(Me.PictureBox21, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel7.SuspendLayout()
        Me.Panel18.SuspendLayout()
        CType(Me.PictureBox22, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel10.SuspendLayout()
        Me.Panel21.SuspendLayout()
        CType(Me.PictureBox25, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel8.SuspendLayout()
        Me.Panel19.SuspendLayout()
        CType(Me.PictureBox23, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SelectablePanel9.SuspendLayout()
        Me.Panel20.SuspendLayout()
        CType(Me.PictureBox24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T2_P_FaceUp.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T2_P_FaceDown.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_DeskScannerAlignVertical.SuspendLayout()
        Me.SP_DeskScannerAlignVertical.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.T3_P_TopRightV.SuspendLayout()
        Me.Panel31.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T3_P_TopLeftV.SuspendLayout()
        Me.Panel30.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T3_P_BottomRightV.SuspendLayout()
        Me.Panel29.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T3_P_BottomLeftV.SuspendLayout()
        Me.Panel15.SuspendLayout()
        CType(Me.PB_BottomLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T3_P_TopRightH.SuspendLayout()
        Me.Panel13.SuspendLayout()
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T3_P_BottomRightH.SuspendLayout()
        Me.Panel12.SuspendLayout()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T3_P_TopLeftH.SuspendLayout()
        Me.Panel14.SuspendLayout()
        CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.T3_P_BottomLeftH.SuspendLayout()
        Me.Panel11.SuspendLayout()
        CType(Me.PB_TopLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Location = New System.Drawing.Point(1, 41)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(612, 409)
        Me.Panel1.TabIndex = 13
        Me.Panel1.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TP_Type)
        Me.TabControl1.Controls.Add(Me.TP_FeedSheetScannerAlign)
        Me.TabControl1.Controls.Add(Me.TP_DeskScannerAlignVertical)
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
        'TP_Type
        '
        Me.TP_Type.Controls.Add(Me.SP_Type)
        Me.TP_Type.Location = New System.Drawing.Point(4, 27)
        Me.TP_Type.Name = "TP_Type"
        Me.TP_Type.Size = New System.Drawing.Size(604, 378)
        Me.TP_Type.TabIndex = 7
        Me.TP_Type.Text = "Type"
        Me.TP_Type.UseVisualStyleBackColor = True
        '
        'SP_Type
        '
        Me.SP_Type.Controls.Add(Me.TableLayoutPanel10)
        Me.SP_Type.Location = New System.Drawing.Point(0, 0)
        Me.SP_Type.Name = "SP_Type"
        Me.SP_Type.Size = New System.Drawing.Size(604, 378)
        Me.SP_Type.TabIndex = 4
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.ColumnCount = 3
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel10.Controls.Add(Me.Label13, 1, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.TableLayoutPanel11, 1, 2)
        Me.TableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 3
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(604, 378)
        Me.TableLayoutPanel10.TabIndex = 10
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(31, 15)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(229, 21)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Welche Bauart hat der Scanner?"
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 2
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.T1_P_Content, 1, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.Label14, 1, 1)
        Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 3
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(532, 332)
        Me.TableLayoutPanel11.TabIndex = 3
        '
        'T1_P_Content
        '
        Me.T1_P_Content.Controls.Add(Me.T1_P_PaperFeedScanner)
        Me.T1_P_Content.Controls.Add(Me.T1_P_FlatbedScanner)
        Me.T1_P_Content.Dock = System.Windows.Forms.DockStyle.Fill
        Me.T1_P_Content.Location = New System.Drawing.Point(23, 63)
        Me.T1_P_Content.Name = "T1_P_Content"
        Me.T1_P_Content.Size = New System.Drawing.Size(506, 266)
        Me.T1_P_Content.TabIndex = 0
        '
        'T1_P_PaperFeedScanner
        '
        Me.T1_P_PaperFeedScanner.Controls.Add(Me.TableLayoutPanel8)
        Me.T1_P_PaperFeedScanner.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T1_P_PaperFeedScanner.Location = New System.Drawing.Point(44, 153)
        Me.T1_P_PaperFeedScanner.Name = "T1_P_PaperFeedScanner"
        Me.T1_P_PaperFeedScanner.Padding = New System.Windows.Forms.Padding(1)
        Me.T1_P_PaperFeedScanner.Size = New System.Drawing.Size(334, 92)
        Me.T1_P_PaperFeedScanner.TabIndex = 52
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.70423!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 69.29578!))
        Me.TableLayoutPanel8.Controls.Add(Me.FlowLayoutPanel2, 1, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.PictureBox5, 0, 0)
        Me.TableLayoutPanel8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.Padding = New System.Windows.Forms.Padding(5)
        Me.TableLayoutPanel8.RowCount = 1
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 29.0!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(332, 90)
        Me.TableLayoutPanel8.TabIndex = 50
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.Label4)
        Me.FlowLayoutPanel2.Controls.Add(Me.Label2)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(106, 8)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(218, 74)
        Me.FlowLayoutPanel2.TabIndex = 47
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(117, 16)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Einzugsscanner"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(165, 55)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "Das Dokument wird durch ein Gerät gezogen."
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Resources.FeedSheetScanner
        Me.PictureBox5.Location = New System.Drawing.Point(5, 5)
        Me.PictureBox5.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(94, 80)
        Me.PictureBox5.TabIndex = 43
        Me.PictureBox5.TabStop = False
        '
        'T1_P_FlatbedScanner
        '
        Me.T1_P_FlatbedScanner.Controls.Add(Me.TableLayoutPanel7)
        Me.T1_P_FlatbedScanner.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T1_P_FlatbedScanner.Location = New System.Drawing.Point(43, 40)
        Me.T1_P_FlatbedScanner.Name = "T1_P_FlatbedScanner"
        Me.T1_P_FlatbedScanner.Padding = New System.Windows.Forms.Padding(1)
        Me.T1_P_FlatbedScanner.Size = New System.Drawing.Size(334, 92)
        Me.T1_P_FlatbedScanner.TabIndex = 51
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 2
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.70423!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 69.29578!))
        Me.TableLayoutPanel7.Controls.Add(Me.FlowLayoutPanel1, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.PictureBox2, 0, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.Padding = New System.Windows.Forms.Padding(5)
        Me.TableLayoutPanel7.RowCount = 1
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 29.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(332, 90)
        Me.TableLayoutPanel7.TabIndex = 49
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.Label5)
        Me.FlowLayoutPanel1.Controls.Add(Me.Label3)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(106, 8)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(218, 74)
        Me.FlowLayoutPanel1.TabIndex = 47
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 5)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(127, 16)
        Me.Label5.TabIndex = 47
        Me.Label5.Text = "Flachbettscanner"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(215, 55)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "Das Dokument wird auf eine Glasplatte gelegt."
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.FlatbedScanner
        Me.PictureBox2.Location = New System.Drawing.Point(18, 8)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(13, 3, 0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(74, 75)
        Me.PictureBox2.TabIndex = 46
        Me.PictureBox2.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(23, 19)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(503, 34)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Um das Formular später optimal bedrucken zu können, benötigt der FormPrinter ein " & _
    "paar Informationen zum Scanner. Bitte klicken Sie auf die zutreffende Zeichnung."
        '
        'TP_FeedSheetScannerAlign
        '
        Me.TP_FeedSheetScannerAlign.Controls.Add(Me.SP_FeedSheetScannerAlign)
        Me.TP_FeedSheetScannerAlign.Location = New System.Drawing.Point(4, 27)
        Me.TP_FeedSheetScannerAlign.Name = "TP_FeedSheetScannerAlign"
        Me.TP_FeedSheetScannerAlign.Size = New System.Drawing.Size(604, 378)
        Me.TP_FeedSheetScannerAlign.TabIndex = 9
        Me.TP_FeedSheetScannerAlign.Text = "FeedSheetScannerAlign"
        Me.TP_FeedSheetScannerAlign.UseVisualStyleBackColor = True
        '
        'SP_FeedSheetScannerAlign
        '
        Me.SP_FeedSheetScannerAlign.Controls.Add(Me.TableLayoutPanel3)
        Me.SP_FeedSheetScannerAlign.Location = New System.Drawing.Point(0, 0)
        Me.SP_FeedSheetScannerAlign.Name = "SP_FeedSheetScannerAlign"
        Me.SP_FeedSheetScannerAlign.Size = New System.Drawing.Size(604, 378)
        Me.SP_FeedSheetScannerAlign.TabIndex = 4
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Label18, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 1, 2)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(604, 378)
        Me.TableLayoutPanel3.TabIndex = 11
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(31, 15)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(375, 21)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Wie wird das Dokument in den Scanner eingezogen?"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.Panel5, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.Label23, 1, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 3
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(532, 332)
        Me.TableLayoutPanel4.TabIndex = 3
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label24)
        Me.Panel5.Controls.Add(Me.T2_P_Orientations)
        Me.Panel5.Controls.Add(Me.Panel16)
        Me.Panel5.Controls.Add(Me.Panel7)
        Me.Panel5.Controls.Add(Me.PictureBox12)
        Me.Panel5.Controls.Add(Me.PictureBox9)
        Me.Panel5.Controls.Add(Me.T2_P_FaceUp)
        Me.Panel5.Controls.Add(Me.T2_P_FaceDown)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(23, 63)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(506, 266)
        Me.Panel5.TabIndex = 0
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(2, 122)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(219, 17)
        Me.Label24.TabIndex = 78
        Me.Label24.Text = "Wählen Sie aus den 12 Zeichnungen:"
        '
        'T2_P_Orientations
        '
        Me.T2_P_Orientations.AutoScroll = True
        Me.T2_P_Orientations.Controls.Add(Me.T2_P_AlignLeft)
        Me.T2_P_Orientations.Controls.Add(Me.T2_P_AlignCenter)
        Me.T2_P_Orientations.Controls.Add(Me.T2_P_AlignRight)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel1)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel2)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel3)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel20)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel21)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel22)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel26)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel27)
        Me.T2_P_Orientations.Controls.Add(Me.SelectablePanel28)
        Me.T2_P_Orientations.Location = New System.Drawing.Point(60, 146)
        Me.T2_P_Orientations.Name = "T2_P_Orientations"
        Me.T2_P_Orientations.Size = New System.Drawing.Size(409, 147)
        Me.T2_P_Orientations.TabIndex = 77
        '
        'T2_P_AlignLeft
        '
        Me.T2_P_AlignLeft.Controls.Add(Me.Panel8)
        Me.T2_P_AlignLeft.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T2_P_AlignLeft.Location = New System.Drawing.Point(7, 9)
        Me.T2_P_AlignLeft.Name = "T2_P_AlignLeft"
        Me.T2_P_AlignLeft.Padding = New System.Windows.Forms.Padding(1)
        Me.T2_P_AlignLeft.Size = New System.Drawing.Size(111, 111)
        Me.T2_P_AlignLeft.TabIndex = 32
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.PictureBox15)
        Me.Panel8.Controls.Add(Me.Label17)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(1, 1)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(109, 109)
        Me.Panel8.TabIndex = 0
        '
        'PictureBox15
        '
        Me.PictureBox15.Location = New System.Drawing.Point(13, 8)
        Me.PictureBox15.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox15.Name = "PictureBox15"
        Me.PictureBox15.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox15.TabIndex = 46
        Me.PictureBox15.TabStop = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(12, 88)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(85, 15)
        Me.Label17.TabIndex = 60
        Me.Label17.Text = "Linksbündig"
        '
        'T2_P_AlignCenter
        '
        Me.T2_P_AlignCenter.Controls.Add(Me.Panel33)
        Me.T2_P_AlignCenter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T2_P_AlignCenter.Location = New System.Drawing.Point(119, 9)
        Me.T2_P_AlignCenter.Name = "T2_P_AlignCenter"
        Me.T2_P_AlignCenter.Padding = New System.Windows.Forms.Padding(1)
        Me.T2_P_AlignCenter.Size = New System.Drawing.Size(111, 111)
        Me.T2_P_AlignCenter.TabIndex = 33
        '
        'Panel33
        '
        Me.Panel33.Controls.Add(Me.PictureBox7)
        Me.Panel33.Controls.Add(Me.Label10)
        Me.Panel33.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel33.Location = New System.Drawing.Point(1, 1)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(109, 109)
        Me.Panel33.TabIndex = 0
        '
        'PictureBox7
        '
        Me.PictureBox7.Location = New System.Drawing.Point(13, 8)
        Me.PictureBox7.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox7.TabIndex = 46
        Me.PictureBox7.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 88)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 15)
        Me.Label10.TabIndex = 60
        Me.Label10.Text = "Zentriert"
        '
        'T2_P_AlignRight
        '
        Me.T2_P_AlignRight.Controls.Add(Me.Panel10)
        Me.T2_P_AlignRight.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T2_P_AlignRight.Location = New System.Drawing.Point(231, 9)
        Me.T2_P_AlignRight.Name = "T2_P_AlignRight"
        Me.T2_P_AlignRight.Padding = New System.Windows.Forms.Padding(1)
        Me.T2_P_AlignRight.Size = New System.Drawing.Size(111, 111)
        Me.T2_P_AlignRight.TabIndex = 34
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.PictureBox11)
        Me.Panel10.Controls.Add(Me.Label27)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(1, 1)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(109, 109)
        Me.Panel10.TabIndex = 0
        '
        'PictureBox11
        '
        Me.PictureBox11.Location = New System.Drawing.Point(15, 8)
        Me.PictureBox11.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox11.TabIndex = 46
        Me.PictureBox11.TabStop = False
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(6, 89)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(95, 15)
        Me.Label27.TabIndex = 60
        Me.Label27.Text = "Rechtsbündig"
        '
        'SelectablePanel1
        '
        Me.SelectablePanel1.Controls.Add(Me.Panel9)
        Me.SelectablePanel1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel1.Location = New System.Drawing.Point(343, 9)
        Me.SelectablePanel1.Name = "SelectablePanel1"
        Me.SelectablePanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel1.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel1.TabIndex = 35
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.PictureBox8)
        Me.Panel9.Controls.Add(Me.Label12)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(1, 1)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(109, 109)
        Me.Panel9.TabIndex = 0
        '
        'PictureBox8
        '
        Me.PictureBox8.Location = New System.Drawing.Point(13, 8)
        Me.PictureBox8.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox8.TabIndex = 46
        Me.PictureBox8.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 88)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 15)
        Me.Label12.TabIndex = 60
        Me.Label12.Text = "Linksbündig"
        '
        'SelectablePanel2
        '
        Me.SelectablePanel2.Controls.Add(Me.Panel40)
        Me.SelectablePanel2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel2.Location = New System.Drawing.Point(455, 9)
        Me.SelectablePanel2.Name = "SelectablePanel2"
        Me.SelectablePanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel2.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel2.TabIndex = 36
        '
        'Panel40
        '
        Me.Panel40.Controls.Add(Me.PictureBox35)
        Me.Panel40.Controls.Add(Me.Label42)
        Me.Panel40.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel40.Location = New System.Drawing.Point(1, 1)
        Me.Panel40.Name = "Panel40"
        Me.Panel40.Size = New System.Drawing.Size(109, 109)
        Me.Panel40.TabIndex = 0
        '
        'PictureBox35
        '
        Me.PictureBox35.Location = New System.Drawing.Point(13, 8)
        Me.PictureBox35.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox35.Name = "PictureBox35"
        Me.PictureBox35.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox35.TabIndex = 46
        Me.PictureBox35.TabStop = False
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(12, 88)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(61, 15)
        Me.Label42.TabIndex = 60
        Me.Label42.Text = "Zentriert"
        '
        'SelectablePanel3
        '
        Me.SelectablePanel3.Controls.Add(Me.Panel34)
        Me.SelectablePanel3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel3.Location = New System.Drawing.Point(567, 9)
        Me.SelectablePanel3.Name = "SelectablePanel3"
        Me.SelectablePanel3.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel3.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel3.TabIndex = 37
        '
        'Panel34
        '
        Me.Panel34.Controls.Add(Me.PictureBox10)
        Me.Panel34.Controls.Add(Me.Label21)
        Me.Panel34.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel34.Location = New System.Drawing.Point(1, 1)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(109, 109)
        Me.Panel34.TabIndex = 0
        '
        'PictureBox10
        '
        Me.PictureBox10.Location = New System.Drawing.Point(15, 8)
        Me.PictureBox10.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox10.TabIndex = 46
        Me.PictureBox10.TabStop = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(6, 89)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(95, 15)
        Me.Label21.TabIndex = 60
        Me.Label21.Text = "Rechtsbündig"
        '
        'SelectablePanel20
        '
        Me.SelectablePanel20.Controls.Add(Me.Panel41)
        Me.SelectablePanel20.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel20.Location = New System.Drawing.Point(679, 9)
        Me.SelectablePanel20.Name = "SelectablePanel20"
        Me.SelectablePanel20.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel20.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel20.TabIndex = 38
        '
        'Panel41
        '
        Me.Panel41.Controls.Add(Me.PictureBox36)
        Me.Panel41.Controls.Add(Me.Label43)
        Me.Panel41.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel41.Location = New System.Drawing.Point(1, 1)
        Me.Panel41.Name = "Panel41"
        Me.Panel41.Size = New System.Drawing.Size(109, 109)
        Me.Panel41.TabIndex = 0
        '
        'PictureBox36
        '
        Me.PictureBox36.Location = New System.Drawing.Point(13, 8)
        Me.PictureBox36.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox36.Name = "PictureBox36"
        Me.PictureBox36.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox36.TabIndex = 46
        Me.PictureBox36.TabStop = False
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(12, 88)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(85, 15)
        Me.Label43.TabIndex = 60
        Me.Label43.Text = "Linksbündig"
        '
        'SelectablePanel21
        '
        Me.SelectablePanel21.Controls.Add(Me.Panel46)
        Me.SelectablePanel21.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel21.Location = New System.Drawing.Point(791, 9)
        Me.SelectablePanel21.Name = "SelectablePanel21"
        Me.SelectablePanel21.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel21.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel21.TabIndex = 39
        '
        'Panel46
        '
        Me.Panel46.Controls.Add(Me.PictureBox41)
        Me.Panel46.Controls.Add(Me.Label48)
        Me.Panel46.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel46.Location = New System.Drawing.Point(1, 1)
        Me.Panel46.Name = "Panel46"
        Me.Panel46.Size = New System.Drawing.Size(109, 109)
        Me.Panel46.TabIndex = 0
        '
        'PictureBox41
        '
        Me.PictureBox41.Location = New System.Drawing.Point(13, 8)
        Me.PictureBox41.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox41.Name = "PictureBox41"
        Me.PictureBox41.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox41.TabIndex = 46
        Me.PictureBox41.TabStop = False
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(12, 88)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(61, 15)
        Me.Label48.TabIndex = 60
        Me.Label48.Text = "Zentriert"
        '
        'SelectablePanel22
        '
        Me.SelectablePanel22.Controls.Add(Me.Panel42)
        Me.SelectablePanel22.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel22.Location = New System.Drawing.Point(903, 9)
        Me.SelectablePanel22.Name = "SelectablePanel22"
        Me.SelectablePanel22.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel22.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel22.TabIndex = 40
        '
        'Panel42
        '
        Me.Panel42.Controls.Add(Me.PictureBox37)
        Me.Panel42.Controls.Add(Me.Label44)
        Me.Panel42.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel42.Location = New System.Drawing.Point(1, 1)
        Me.Panel42.Name = "Panel42"
        Me.Panel42.Size = New System.Drawing.Size(109, 109)
        Me.Panel42.TabIndex = 0
        '
        'PictureBox37
        '
        Me.PictureBox37.Location = New System.Drawing.Point(15, 8)
        Me.PictureBox37.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox37.Name = "PictureBox37"
        Me.PictureBox37.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox37.TabIndex = 46
        Me.PictureBox37.TabStop = False
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(6, 89)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(95, 15)
        Me.Label44.TabIndex = 60
        Me.Label44.Text = "Rechtsbündig"
        '
        'SelectablePanel26
        '
        Me.SelectablePanel26.Controls.Add(Me.Panel47)
        Me.SelectablePanel26.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel26.Location = New System.Drawing.Point(1015, 9)
        Me.SelectablePanel26.Name = "SelectablePanel26"
        Me.SelectablePanel26.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel26.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel26.TabIndex = 41
        '
        'Panel47
        '
        Me.Panel47.Controls.Add(Me.PictureBox42)
        Me.Panel47.Controls.Add(Me.Label49)
        Me.Panel47.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel47.Location = New System.Drawing.Point(1, 1)
        Me.Panel47.Name = "Panel47"
        Me.Panel47.Size = New System.Drawing.Size(109, 109)
        Me.Panel47.TabIndex = 0
        '
        'PictureBox42
        '
        Me.PictureBox42.Location = New System.Drawing.Point(13, 8)
        Me.PictureBox42.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox42.Name = "PictureBox42"
        Me.PictureBox42.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox42.TabIndex = 46
        Me.PictureBox42.TabStop = False
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(12, 88)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(85, 15)
        Me.Label49.TabIndex = 60
        Me.Label49.Text = "Linksbündig"
        '
        'SelectablePanel27
        '
        Me.SelectablePanel27.Controls.Add(Me.Panel52)
        Me.SelectablePanel27.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel27.Location = New System.Drawing.Point(1127, 9)
        Me.SelectablePanel27.Name = "SelectablePanel27"
        Me.SelectablePanel27.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel27.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel27.TabIndex = 42
        '
        'Panel52
        '
        Me.Panel52.Controls.Add(Me.PictureBox47)
        Me.Panel52.Controls.Add(Me.Label54)
        Me.Panel52.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel52.Location = New System.Drawing.Point(1, 1)
        Me.Panel52.Name = "Panel52"
        Me.Panel52.Size = New System.Drawing.Size(109, 109)
        Me.Panel52.TabIndex = 0
        '
        'PictureBox47
        '
        Me.PictureBox47.Location = New System.Drawing.Point(13, 8)
        Me.PictureBox47.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox47.Name = "PictureBox47"
        Me.PictureBox47.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox47.TabIndex = 46
        Me.PictureBox47.TabStop = False
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(12, 88)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(61, 15)
        Me.Label54.TabIndex = 60
        Me.Label54.Text = "Zentriert"
        '
        'SelectablePanel28
        '
        Me.SelectablePanel28.Controls.Add(Me.Panel48)
        Me.SelectablePanel28.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel28.Location = New System.Drawing.Point(1239, 9)
        Me.SelectablePanel28.Name = "SelectablePanel28"
        Me.SelectablePanel28.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel28.Size = New System.Drawing.Size(111, 111)
        Me.SelectablePanel28.TabIndex = 43
        '
        'Panel48
        '
        Me.Panel48.Controls.Add(Me.PictureBox43)
        Me.Panel48.Controls.Add(Me.Label50)
        Me.Panel48.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel48.Location = New System.Drawing.Point(1, 1)
        Me.Panel48.Name = "Panel48"
        Me.Panel48.Size = New System.Drawing.Size(109, 109)
        Me.Panel48.TabIndex = 0
        '
        'PictureBox43
        '
        Me.PictureBox43.Location = New System.Drawing.Point(15, 8)
        Me.PictureBox43.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox43.Name = "PictureBox43"
        Me.PictureBox43.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox43.TabIndex = 46
        Me.PictureBox43.TabStop = False
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(6, 89)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(95, 15)
        Me.Label50.TabIndex = 60
        Me.Label50.Text = "Rechtsbündig"
        '
        'Panel16
        '
        Me.Panel16.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.Panel16.Controls.Add(Me.Panel28)
        Me.Panel16.Controls.Add(Me.SelectablePanel15)
        Me.Panel16.Controls.Add(Me.SelectablePanel11)
        Me.Panel16.Controls.Add(Me.SelectablePanel14)
        Me.Panel16.Controls.Add(Me.SelectablePanel12)
        Me.Panel16.Controls.Add(Me.SelectablePanel13)
        Me.Panel16.Location = New System.Drawing.Point(37, 131)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(430, 1)
        Me.Panel16.TabIndex = 75
        '
        'Panel28
        '
        Me.Panel28.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel28.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.Panel28.Location = New System.Drawing.Point(-24, 0)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(430, 1)
        Me.Panel28.TabIndex = 74
        '
        'SelectablePanel15
        '
        Me.SelectablePanel15.Controls.Add(Me.Panel27)
        Me.SelectablePanel15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel15.Location = New System.Drawing.Point(235, -133)
        Me.SelectablePanel15.Name = "SelectablePanel15"
        Me.SelectablePanel15.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel15.Size = New System.Drawing.Size(165, 104)
        Me.SelectablePanel15.TabIndex = 69
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.Label36)
        Me.Panel27.Controls.Add(Me.PictureBox30)
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel27.Location = New System.Drawing.Point(1, 1)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(163, 102)
        Me.Panel27.TabIndex = 0
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(6, 78)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(150, 16)
        Me.Label36.TabIndex = 66
        Me.Label36.Text = "Textseite nach unten"
        '
        'PictureBox30
        '
        Me.PictureBox30.Image = CType(resources.GetObject("PictureBox30.Image"), System.Drawing.Image)
        Me.PictureBox30.Location = New System.Drawing.Point(32, 3)
        Me.PictureBox30.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox30.Name = "PictureBox30"
        Me.PictureBox30.Size = New System.Drawing.Size(91, 70)
        Me.PictureBox30.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox30.TabIndex = 46
        Me.PictureBox30.TabStop = False
        '
        'SelectablePanel11
        '
        Me.SelectablePanel11.Controls.Add(Me.Panel23)
        Me.SelectablePanel11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel11.Location = New System.Drawing.Point(142, 27)
        Me.SelectablePanel11.Name = "SelectablePanel11"
        Me.SelectablePanel11.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel11.Size = New System.Drawing.Size(119, 111)
        Me.SelectablePanel11.TabIndex = 72
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.PictureBox26)
        Me.Panel23.Controls.Add(Me.Label32)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel23.Location = New System.Drawing.Point(1, 1)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(117, 109)
        Me.Panel23.TabIndex = 0
        '
        'PictureBox26
        '
        Me.PictureBox26.Image = CType(resources.GetObject("PictureBox26.Image"), System.Drawing.Image)
        Me.PictureBox26.Location = New System.Drawing.Point(18, 8)
        Me.PictureBox26.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox26.Name = "PictureBox26"
        Me.PictureBox26.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox26.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox26.TabIndex = 46
        Me.PictureBox26.TabStop = False
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(27, 89)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(65, 16)
        Me.Label32.TabIndex = 60
        Me.Label32.Text = "Zentriert"
        '
        'SelectablePanel14
        '
        Me.SelectablePanel14.Controls.Add(Me.Panel26)
        Me.SelectablePanel14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel14.Location = New System.Drawing.Point(3, -134)
        Me.SelectablePanel14.Name = "SelectablePanel14"
        Me.SelectablePanel14.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel14.Size = New System.Drawing.Size(165, 104)
        Me.SelectablePanel14.TabIndex = 70
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.Label35)
        Me.Panel26.Controls.Add(Me.PictureBox29)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel26.Location = New System.Drawing.Point(1, 1)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(163, 102)
        Me.Panel26.TabIndex = 0
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(7, 78)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(148, 16)
        Me.Label35.TabIndex = 66
        Me.Label35.Text = "Textseite nach oben"
        '
        'PictureBox29
        '
        Me.PictureBox29.Image = CType(resources.GetObject("PictureBox29.Image"), System.Drawing.Image)
        Me.PictureBox29.Location = New System.Drawing.Point(32, 3)
        Me.PictureBox29.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox29.Name = "PictureBox29"
        Me.PictureBox29.Size = New System.Drawing.Size(90, 71)
        Me.PictureBox29.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox29.TabIndex = 46
        Me.PictureBox29.TabStop = False
        '
        'SelectablePanel12
        '
        Me.SelectablePanel12.Controls.Add(Me.Panel24)
        Me.SelectablePanel12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel12.Location = New System.Drawing.Point(2, 26)
        Me.SelectablePanel12.Name = "SelectablePanel12"
        Me.SelectablePanel12.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel12.Size = New System.Drawing.Size(119, 111)
        Me.SelectablePanel12.TabIndex = 71
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.PictureBox27)
        Me.Panel24.Controls.Add(Me.Label33)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel24.Location = New System.Drawing.Point(1, 1)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(117, 109)
        Me.Panel24.TabIndex = 0
        '
        'PictureBox27
        '
        Me.PictureBox27.Image = CType(resources.GetObject("PictureBox27.Image"), System.Drawing.Image)
        Me.PictureBox27.Location = New System.Drawing.Point(21, 8)
        Me.PictureBox27.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox27.Name = "PictureBox27"
        Me.PictureBox27.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox27.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox27.TabIndex = 46
        Me.PictureBox27.TabStop = False
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(17, 88)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(91, 16)
        Me.Label33.TabIndex = 60
        Me.Label33.Text = "Linksbündig"
        '
        'SelectablePanel13
        '
        Me.SelectablePanel13.Controls.Add(Me.Panel25)
        Me.SelectablePanel13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel13.Location = New System.Drawing.Point(281, 27)
        Me.SelectablePanel13.Name = "SelectablePanel13"
        Me.SelectablePanel13.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel13.Size = New System.Drawing.Size(119, 111)
        Me.SelectablePanel13.TabIndex = 72
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.PictureBox28)
        Me.Panel25.Controls.Add(Me.Label34)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel25.Location = New System.Drawing.Point(1, 1)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(117, 109)
        Me.Panel25.TabIndex = 0
        '
        'PictureBox28
        '
        Me.PictureBox28.Image = CType(resources.GetObject("PictureBox28.Image"), System.Drawing.Image)
        Me.PictureBox28.Location = New System.Drawing.Point(19, 8)
        Me.PictureBox28.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox28.Name = "PictureBox28"
        Me.PictureBox28.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox28.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox28.TabIndex = 46
        Me.PictureBox28.TabStop = False
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(8, 89)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(103, 16)
        Me.Label34.TabIndex = 60
        Me.Label34.Text = "Rechtsbündig"
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.Panel7.Controls.Add(Me.Panel22)
        Me.Panel7.Controls.Add(Me.SelectablePanel6)
        Me.Panel7.Controls.Add(Me.SelectablePanel7)
        Me.Panel7.Controls.Add(Me.SelectablePanel10)
        Me.Panel7.Controls.Add(Me.SelectablePanel8)
        Me.Panel7.Controls.Add(Me.SelectablePanel9)
        Me.Panel7.Location = New System.Drawing.Point(37, 131)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(430, 1)
        Me.Panel7.TabIndex = 76
        '
        'Panel22
        '
        Me.Panel22.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel22.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.Panel22.Location = New System.Drawing.Point(0, 0)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(430, 1)
        Me.Panel22.TabIndex = 74
        '
        'SelectablePanel6
        '
        Me.SelectablePanel6.Controls.Add(Me.Panel17)
        Me.SelectablePanel6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel6.Location = New System.Drawing.Point(259, -133)
        Me.SelectablePanel6.Name = "SelectablePanel6"
        Me.SelectablePanel6.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel6.Size = New System.Drawing.Size(165, 104)
        Me.SelectablePanel6.TabIndex = 69
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.Label25)
        Me.Panel17.Controls.Add(Me.PictureBox21)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel17.Location = New System.Drawing.Point(1, 1)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(163, 102)
        Me.Panel17.TabIndex = 0
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(6, 78)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(150, 16)
        Me.Label25.TabIndex = 66
        Me.Label25.Text = "Textseite nach unten"
        '
        'PictureBox21
        '
        Me.PictureBox21.Image = CType(resources.GetObject("PictureBox21.Image"), System.Drawing.Image)
        Me.PictureBox21.Location = New System.Drawing.Point(32, 3)
        Me.PictureBox21.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox21.Name = "PictureBox21"
        Me.PictureBox21.Size = New System.Drawing.Size(91, 70)
        Me.PictureBox21.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox21.TabIndex = 46
        Me.PictureBox21.TabStop = False
        '
        'SelectablePanel7
        '
        Me.SelectablePanel7.Controls.Add(Me.Panel18)
        Me.SelectablePanel7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel7.Location = New System.Drawing.Point(27, -134)
        Me.SelectablePanel7.Name = "SelectablePanel7"
        Me.SelectablePanel7.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel7.Size = New System.Drawing.Size(165, 104)
        Me.SelectablePanel7.TabIndex = 70
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.Label28)
        Me.Panel18.Controls.Add(Me.PictureBox22)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel18.Location = New System.Drawing.Point(1, 1)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(163, 102)
        Me.Panel18.TabIndex = 0
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(7, 78)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(148, 16)
        Me.Label28.TabIndex = 66
        Me.Label28.Text = "Textseite nach oben"
        '
        'PictureBox22
        '
        Me.PictureBox22.Image = CType(resources.GetObject("PictureBox22.Image"), System.Drawing.Image)
        Me.PictureBox22.Location = New System.Drawing.Point(32, 3)
        Me.PictureBox22.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox22.Name = "PictureBox22"
        Me.PictureBox22.Size = New System.Drawing.Size(90, 71)
        Me.PictureBox22.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox22.TabIndex = 46
        Me.PictureBox22.TabStop = False
        '
        'SelectablePanel10
        '
        Me.SelectablePanel10.Controls.Add(Me.Panel21)
        Me.SelectablePanel10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel10.Location = New System.Drawing.Point(305, 27)
        Me.SelectablePanel10.Name = "SelectablePanel10"
        Me.SelectablePanel10.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel10.Size = New System.Drawing.Size(119, 111)
        Me.SelectablePanel10.TabIndex = 72
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.PictureBox25)
        Me.Panel21.Controls.Add(Me.Label31)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel21.Location = New System.Drawing.Point(1, 1)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(117, 109)
        Me.Panel21.TabIndex = 0
        '
        'PictureBox25
        '
        Me.PictureBox25.Image = CType(resources.GetObject("PictureBox25.Image"), System.Drawing.Image)
        Me.PictureBox25.Location = New System.Drawing.Point(19, 8)
        Me.PictureBox25.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox25.Name = "PictureBox25"
        Me.PictureBox25.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox25.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox25.TabIndex = 46
        Me.PictureBox25.TabStop = False
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(8, 89)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(103, 16)
        Me.Label31.TabIndex = 60
        Me.Label31.Text = "Rechtsbündig"
        '
        'SelectablePanel8
        '
        Me.SelectablePanel8.Controls.Add(Me.Panel19)
        Me.SelectablePanel8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel8.Location = New System.Drawing.Point(26, 26)
        Me.SelectablePanel8.Name = "SelectablePanel8"
        Me.SelectablePanel8.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel8.Size = New System.Drawing.Size(119, 111)
        Me.SelectablePanel8.TabIndex = 71
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.PictureBox23)
        Me.Panel19.Controls.Add(Me.Label29)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel19.Location = New System.Drawing.Point(1, 1)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(117, 109)
        Me.Panel19.TabIndex = 0
        '
        'PictureBox23
        '
        Me.PictureBox23.Image = CType(resources.GetObject("PictureBox23.Image"), System.Drawing.Image)
        Me.PictureBox23.Location = New System.Drawing.Point(21, 8)
        Me.PictureBox23.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox23.Name = "PictureBox23"
        Me.PictureBox23.Size = New System.Drawing.Size(81, 80)
        Me.PictureBox23.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox23.TabIndex = 46
        Me.PictureBox23.TabStop = False
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(17, 88)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(91, 16)
        Me.Label29.TabIndex = 60
        Me.Label29.Text = "Linksbündig"
        '
        'SelectablePanel9
        '
        Me.SelectablePanel9.Controls.Add(Me.Panel20)
        Me.SelectablePanel9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectablePanel9.Location = New System.Drawing.Point(166, 27)
        Me.SelectablePanel9.Name = "SelectablePanel9"
        Me.SelectablePanel9.Padding = New System.Windows.Forms.Padding(1)
        Me.SelectablePanel9.Size = New System.Drawing.Size(119, 111)
        Me.SelectablePanel9.TabIndex = 72
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.PictureBox24)
        Me.Panel20.Controls.Add(Me.Label30)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel20.Location = New System.Drawing.Point(1, 1)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(117, 109)
        Me.Panel20.TabIndex = 0
        '
        'PictureBox24
        '
        Me.PictureBox24.Image = CType(resources.GetObject("PictureBox24.Image"), System.Drawing.Image)
        Me.PictureBox24.Location = New System.Drawing.Point(18, 8)
        Me.PictureBox24.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox24.Name = "PictureBox24"
        Me.PictureBox24.Size = New System.Drawing.Size(80, 80)
        Me.PictureBox24.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox24.TabIndex = 46
        Me.PictureBox24.TabStop = False
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(27, 89)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(65, 16)
        Me.Label30.TabIndex = 60
        Me.Label30.Text = "Zentriert"
        '
        'PictureBox12
        '
        Me.PictureBox12.Image = My.Resources.Resources.ArrowOrangeBig
        Me.PictureBox12.Location = New System.Drawing.Point(3, 204)
        Me.PictureBox12.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(42, 32)
        Me.PictureBox12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox12.TabIndex = 73
        Me.PictureBox12.TabStop = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = My.Resources.Resources.ArrowOrangeBig
        Me.PictureBox9.Location = New System.Drawing.Point(3, 29)
        Me.PictureBox9.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(42, 32)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox9.TabIndex = 67
        Me.PictureBox9.TabStop = False
        '
        'T2_P_FaceUp
        '
        Me.T2_P_FaceUp.Controls.Add(Me.Panel6)
        Me.T2_P_FaceUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T2_P_FaceUp.Location = New System.Drawing.Point(73, 2)
        Me.T2_P_FaceUp.Name = "T2_P_FaceUp"
        Me.T2_P_FaceUp.Padding = New System.Windows.Forms.Padding(1)
        Me.T2_P_FaceUp.Size = New System.Drawing.Size(165, 104)
        Me.T2_P_FaceUp.TabIndex = 30
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label26)
        Me.Panel6.Controls.Add(Me.PictureBox14)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(1, 1)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(163, 102)
        Me.Panel6.TabIndex = 0
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(7, 78)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(148, 16)
        Me.Label26.TabIndex = 66
        Me.Label26.Text = "Textseite nach oben"
        '
        'PictureBox14
        '
        Me.PictureBox14.Image = My.Resources.Resources.PaperRightSide
        Me.PictureBox14.Location = New System.Drawing.Point(32, 3)
        Me.PictureBox14.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(90, 71)
        Me.PictureBox14.TabIndex = 46
        Me.PictureBox14.TabStop = False
        '
        'T2_P_FaceDown
        '
        Me.T2_P_FaceDown.Controls.Add(Me.Panel2)
        Me.T2_P_FaceDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T2_P_FaceDown.Location = New System.Drawing.Point(305, 3)
        Me.T2_P_FaceDown.Name = "T2_P_FaceDown"
        Me.T2_P_FaceDown.Padding = New System.Windows.Forms.Padding(1)
        Me.T2_P_FaceDown.Size = New System.Drawing.Size(165, 104)
        Me.T2_P_FaceDown.TabIndex = 31
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label22)
        Me.Panel2.Controls.Add(Me.PictureBox16)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(1, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(163, 102)
        Me.Panel2.TabIndex = 0
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(6, 78)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(150, 16)
        Me.Label22.TabIndex = 66
        Me.Label22.Text = "Textseite nach unten"
        '
        'PictureBox16
        '
        Me.PictureBox16.Image = My.Resources.Resources.PaperLeftSide
        Me.PictureBox16.Location = New System.Drawing.Point(32, 3)
        Me.PictureBox16.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox16.Name = "PictureBox16"
        Me.PictureBox16.Size = New System.Drawing.Size(91, 70)
        Me.PictureBox16.TabIndex = 46
        Me.PictureBox16.TabStop = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(23, 19)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(471, 34)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Bitte klicken Sie in den beiden Kategorien jeweils auf die zutreffende Zeichnung " & _
    "(manche Zeichnungen führen zum gleichen Ergebnis)."
        '
        'TP_DeskScannerAlignVertical
        '
        Me.TP_DeskScannerAlignVertical.Controls.Add(Me.SP_DeskScannerAlignVertical)
        Me.TP_DeskScannerAlignVertical.Location = New System.Drawing.Point(4, 27)
        Me.TP_DeskScannerAlignVertical.Name = "TP_DeskScannerAlignVertical"
        Me.TP_DeskScannerAlignVertical.Size = New System.Drawing.Size(604, 378)
        Me.TP_DeskScannerAlignVertical.TabIndex = 10
        Me.TP_DeskScannerAlignVertical.Text = "DeskScanner Align V."
        Me.TP_DeskScannerAlignVertical.UseVisualStyleBackColor = True
        '
        'SP_DeskScannerAlignVertical
        '
        Me.SP_DeskScannerAlignVertical.Controls.Add(Me.TableLayoutPanel1)
        Me.SP_DeskScannerAlignVertical.Location = New System.Drawing.Point(0, 0)
        Me.SP_DeskScannerAlignVertical.Name = "SP_DeskScannerAlignVertical"
        Me.SP_DeskScannerAlignVertical.Size = New System.Drawing.Size(604, 378)
        Me.SP_DeskScannerAlignVertical.TabIndex = 4
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(604, 378)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(31, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(466, 21)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "In welche Ecke wird das Dokument auf der Glasplatte positioniert?"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel4, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label11, 1, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(31, 43)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(532, 332)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.T3_P_TopRightV)
        Me.Panel4.Controls.Add(Me.T3_P_TopLeftV)
        Me.Panel4.Controls.Add(Me.T3_P_BottomRightV)
        Me.Panel4.Controls.Add(Me.T3_P_BottomLeftV)
        Me.Panel4.Controls.Add(Me.T3_P_TopRightH)
        Me.Panel4.Controls.Add(Me.T3_P_BottomRightH)
        Me.Panel4.Controls.Add(Me.T3_P_TopLeftH)
        Me.Panel4.Controls.Add(Me.T3_P_BottomLeftH)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(23, 63)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(506, 266)
        Me.Panel4.TabIndex = 0
        '
        'T3_P_TopRightV
        '
        Me.T3_P_TopRightV.Controls.Add(Me.Panel31)
        Me.T3_P_TopRightV.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T3_P_TopRightV.Location = New System.Drawing.Point(396, 131)
        Me.T3_P_TopRightV.Name = "T3_P_TopRightV"
        Me.T3_P_TopRightV.Padding = New System.Windows.Forms.Padding(1)
        Me.T3_P_TopRightV.Size = New System.Drawing.Size(102, 159)
        Me.T3_P_TopRightV.TabIndex = 34
        '
        'Panel31
        '
        Me.Panel31.Controls.Add(Me.PictureBox6)
        Me.Panel31.Controls.Add(Me.Label9)
        Me.Panel31.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel31.Location = New System.Drawing.Point(1, 1)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(100, 157)
        Me.Panel31.TabIndex = 0
        '
        'PictureBox6
        '
        Me.PictureBox6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox6.Location = New System.Drawing.Point(14, 9)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(73, 106)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox6.TabIndex = 24
        Me.PictureBox6.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(4, 118)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(95, 32)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Rechts oben" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Vertikal)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'T3_P_TopLeftV
        '
        Me.T3_P_TopLeftV.Controls.Add(Me.Panel30)
        Me.T3_P_TopLeftV.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T3_P_TopLeftV.Location = New System.Drawing.Point(270, 129)
        Me.T3_P_TopLeftV.Name = "T3_P_TopLeftV"
        Me.T3_P_TopLeftV.Padding = New System.Windows.Forms.Padding(1)
        Me.T3_P_TopLeftV.Size = New System.Drawing.Size(102, 159)
        Me.T3_P_TopLeftV.TabIndex = 36
        '
        'Panel30
        '
        Me.Panel30.Controls.Add(Me.PictureBox4)
        Me.Panel30.Controls.Add(Me.Label8)
        Me.Panel30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel30.Location = New System.Drawing.Point(1, 1)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(100, 157)
        Me.Panel30.TabIndex = 0
        '
        'PictureBox4
        '
        Me.PictureBox4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox4.Location = New System.Drawing.Point(14, 9)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(73, 106)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 24
        Me.PictureBox4.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(10, 118)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(83, 32)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Links oben" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Vertikal)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'T3_P_BottomRightV
        '
        Me.T3_P_BottomRightV.Controls.Add(Me.Panel29)
        Me.T3_P_BottomRightV.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T3_P_BottomRightV.Location = New System.Drawing.Point(141, 130)
        Me.T3_P_BottomRightV.Name = "T3_P_BottomRightV"
        Me.T3_P_BottomRightV.Padding = New System.Windows.Forms.Padding(1)
        Me.T3_P_BottomRightV.Size = New System.Drawing.Size(104, 159)
        Me.T3_P_BottomRightV.TabIndex = 34
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.PictureBox3)
        Me.Panel29.Controls.Add(Me.Label7)
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel29.Location = New System.Drawing.Point(1, 1)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(102, 157)
        Me.Panel29.TabIndex = 0
        '
        'PictureBox3
        '
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox3.Location = New System.Drawing.Point(14, 9)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(73, 106)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 24
        Me.PictureBox3.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(2, 118)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 32)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Rechts unten" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Vertikal)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'T3_P_BottomLeftV
        '
        Me.T3_P_BottomLeftV.Controls.Add(Me.Panel15)
        Me.T3_P_BottomLeftV.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T3_P_BottomLeftV.Location = New System.Drawing.Point(12, 129)
        Me.T3_P_BottomLeftV.Name = "T3_P_BottomLeftV"
        Me.T3_P_BottomLeftV.Padding = New System.Windows.Forms.Padding(1)
        Me.T3_P_BottomLeftV.Size = New System.Drawing.Size(102, 159)
        Me.T3_P_BottomLeftV.TabIndex = 33
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.PB_BottomLeft)
        Me.Panel15.Controls.Add(Me.L_BottomLeft)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel15.Location = New System.Drawing.Point(1, 1)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(100, 157)
        Me.Panel15.TabIndex = 0
        '
        'PB_BottomLeft
        '
        Me.PB_BottomLeft.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_BottomLeft.Location = New System.Drawing.Point(14, 9)
        Me.PB_BottomLeft.Name = "PB_BottomLeft"
        Me.PB_BottomLeft.Size = New System.Drawing.Size(73, 106)
        Me.PB_BottomLeft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_BottomLeft.TabIndex = 24
        Me.PB_BottomLeft.TabStop = False
        '
        'L_BottomLeft
        '
        Me.L_BottomLeft.AutoSize = True
        Me.L_BottomLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_BottomLeft.Location = New System.Drawing.Point(10, 118)
        Me.L_BottomLeft.Name = "L_BottomLeft"
        Me.L_BottomLeft.Size = New System.Drawing.Size(85, 32)
        Me.L_BottomLeft.TabIndex = 25
        Me.L_BottomLeft.Text = "Links unten" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Vertikal)"
        Me.L_BottomLeft.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'T3_P_TopRightH
        '
        Me.T3_P_TopRightH.Controls.Add(Me.Panel13)
        Me.T3_P_TopRightH.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T3_P_TopRightH.Location = New System.Drawing.Point(385, 2)
        Me.T3_P_TopRightH.Name = "T3_P_TopRightH"
        Me.T3_P_TopRightH.Padding = New System.Windows.Forms.Padding(1)
        Me.T3_P_TopRightH.Size = New System.Drawing.Size(124, 108)
        Me.T3_P_TopRightH.TabIndex = 35
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.Label19)
        Me.Panel13.Controls.Add(Me.PictureBox17)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel13.Location = New System.Drawing.Point(1, 1)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(122, 106)
        Me.Panel13.TabIndex = 0
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(13, 85)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(95, 16)
        Me.Label19.TabIndex = 66
        Me.Label19.Text = "Rechts oben"
        '
        'PictureBox17
        '
        Me.PictureBox17.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox17.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox17.Name = "PictureBox17"
        Me.PictureBox17.Size = New System.Drawing.Size(106, 73)
        Me.PictureBox17.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox17.TabIndex = 13
        Me.PictureBox17.TabStop = False
        '
        'T3_P_BottomRightH
        '
        Me.T3_P_BottomRightH.Controls.Add(Me.Panel12)
        Me.T3_P_BottomRightH.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T3_P_BottomRightH.Location = New System.Drawing.Point(129, 3)
        Me.T3_P_BottomRightH.Name = "T3_P_BottomRightH"
        Me.T3_P_BottomRightH.Padding = New System.Windows.Forms.Padding(1)
        Me.T3_P_BottomRightH.Size = New System.Drawing.Size(124, 108)
        Me.T3_P_BottomRightH.TabIndex = 33
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.Label16)
        Me.Panel12.Controls.Add(Me.PictureBox13)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel12.Location = New System.Drawing.Point(1, 1)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(122, 106)
        Me.Panel12.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(13, 85)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(97, 16)
        Me.Label16.TabIndex = 66
        Me.Label16.Text = "Rechts unten"
        '
        'PictureBox13
        '
        Me.PictureBox13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox13.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(106, 73)
        Me.PictureBox13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox13.TabIndex = 13
        Me.PictureBox13.TabStop = False
        '
        'T3_P_TopLeftH
        '
        Me.T3_P_TopLeftH.Controls.Add(Me.Panel14)
        Me.T3_P_TopLeftH.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T3_P_TopLeftH.Location = New System.Drawing.Point(257, 3)
        Me.T3_P_TopLeftH.Name = "T3_P_TopLeftH"
        Me.T3_P_TopLeftH.Padding = New System.Windows.Forms.Padding(1)
        Me.T3_P_TopLeftH.Size = New System.Drawing.Size(124, 108)
        Me.T3_P_TopLeftH.TabIndex = 34
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Label20)
        Me.Panel14.Controls.Add(Me.PictureBox18)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel14.Location = New System.Drawing.Point(1, 1)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(122, 106)
        Me.Panel14.TabIndex = 0
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(18, 85)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(83, 16)
        Me.Label20.TabIndex = 66
        Me.Label20.Text = "Links oben"
        '
        'PictureBox18
        '
        Me.PictureBox18.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox18.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox18.Name = "PictureBox18"
        Me.PictureBox18.Size = New System.Drawing.Size(106, 73)
        Me.PictureBox18.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox18.TabIndex = 13
        Me.PictureBox18.TabStop = False
        '
        'T3_P_BottomLeftH
        '
        Me.T3_P_BottomLeftH.Controls.Add(Me.Panel11)
        Me.T3_P_BottomLeftH.Cursor = System.Windows.Forms.Cursors.Hand
        Me.T3_P_BottomLeftH.Location = New System.Drawing.Point(1, 3)
        Me.T3_P_BottomLeftH.Name = "T3_P_BottomLeftH"
        Me.T3_P_BottomLeftH.Padding = New System.Windows.Forms.Padding(1)
        Me.T3_P_BottomLeftH.Size = New System.Drawing.Size(124, 108)
        Me.T3_P_BottomLeftH.TabIndex = 32
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.Label15)
        Me.Panel11.Controls.Add(Me.PB_TopLeft)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel11.Location = New System.Drawing.Point(1, 1)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(122, 106)
        Me.Panel11.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(18, 85)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(85, 16)
        Me.Label15.TabIndex = 66
        Me.Label15.Text = "Links unten"
        '
        'PB_TopLeft
        '
        Me.PB_TopLeft.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_TopLeft.Location = New System.Drawing.Point(8, 8)
        Me.PB_TopLeft.Name = "PB_TopLeft"
        Me.PB_TopLeft.Size = New System.Drawing.Size(106, 73)
        Me.PB_TopLeft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_TopLeft.TabIndex = 13
        Me.PB_TopLeft.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(23, 19)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(488, 34)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Klicken Sie auf die zutreffende Zeichnung (einige Zeichnungen führen zum gleichen" & _
    " Ergebnis)."
        '
        'SetupWindowScannerType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 489)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "SetupWindowScannerType"
        Me.Title = ""
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TP_Type.ResumeLayout(False)
        Me.SP_Type.ResumeLayout(False)
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.TableLayoutPanel10.PerformLayout()
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.T1_P_Content.ResumeLayout(False)
        Me.T1_P_PaperFeedScanner.ResumeLayout(False)
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T1_P_FlatbedScanner.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_FeedSheetScannerAlign.ResumeLayout(False)
        Me.SP_FeedSheetScannerAlign.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.T2_P_Orientations.ResumeLayout(False)
        Me.T2_P_AlignLeft.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T2_P_AlignCenter.ResumeLayout(False)
        Me.Panel33.ResumeLayout(False)
        Me.Panel33.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T2_P_AlignRight.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel1.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel2.ResumeLayout(False)
        Me.Panel40.ResumeLayout(False)
        Me.Panel40.PerformLayout()
        CType(Me.PictureBox35, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel3.ResumeLayout(False)
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel20.ResumeLayout(False)
        Me.Panel41.ResumeLayout(False)
        Me.Panel41.PerformLayout()
        CType(Me.PictureBox36, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel21.ResumeLayout(False)
        Me.Panel46.ResumeLayout(False)
        Me.Panel46.PerformLayout()
        CType(Me.PictureBox41, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel22.ResumeLayout(False)
        Me.Panel42.ResumeLayout(False)
        Me.Panel42.PerformLayout()
        CType(Me.PictureBox37, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel26.ResumeLayout(False)
        Me.Panel47.ResumeLayout(False)
        Me.Panel47.PerformLayout()
        CType(Me.PictureBox42, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel27.ResumeLayout(False)
        Me.Panel52.ResumeLayout(False)
        Me.Panel52.PerformLayout()
        CType(Me.PictureBox47, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel28.ResumeLayout(False)
        Me.Panel48.ResumeLayout(False)
        Me.Panel48.PerformLayout()
        CType(Me.PictureBox43, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel16.ResumeLayout(False)
        Me.SelectablePanel15.ResumeLayout(False)
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        CType(Me.PictureBox30, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel11.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        CType(Me.PictureBox26, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel14.ResumeLayout(False)
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        CType(Me.PictureBox29, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel12.ResumeLayout(False)
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        CType(Me.PictureBox27, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel13.ResumeLayout(False)
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        CType(Me.PictureBox28, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.SelectablePanel6.ResumeLayout(False)
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        CType(Me.PictureBox21, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel7.ResumeLayout(False)
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        CType(Me.PictureBox22, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel10.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        CType(Me.PictureBox25, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel8.ResumeLayout(False)
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        CType(Me.PictureBox23, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SelectablePanel9.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        CType(Me.PictureBox24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T2_P_FaceUp.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T2_P_FaceDown.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_DeskScannerAlignVertical.ResumeLayout(False)
        Me.SP_DeskScannerAlignVertical.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.T3_P_TopRightV.ResumeLayout(False)
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T3_P_TopLeftV.ResumeLayout(False)
        Me.Panel30.ResumeLayout(False)
        Me.Panel30.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T3_P_BottomRightV.ResumeLayout(False)
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T3_P_BottomLeftV.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        CType(Me.PB_BottomLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T3_P_TopRightH.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T3_P_BottomRightH.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T3_P_TopLeftH.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).EndInit()
        Me.T3_P_BottomLeftH.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        CType(Me.PB_TopLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
