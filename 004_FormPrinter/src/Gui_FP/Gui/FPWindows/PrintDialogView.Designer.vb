Namespace Gui_FP.Gui.FPWindows
Partial Class PrintDialogView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintDialogView))
        Me.B_Print = New System.Windows.Forms.Button()
        Me.B_Cancel = New System.Windows.Forms.Button()
        Me.BgWorkerPrintStatus = New System.ComponentModel.BackgroundWorker()
        Me.LL_NativePrintDialog = New System.Windows.Forms.LinkLabel()
        Me.L_Pages = New System.Windows.Forms.Label()
        Me.TB_PageArea = New System.Windows.Forms.TextBox()
        Me.P_Warnings = New System.Windows.Forms.Panel()
        Me.P_WarningScrollbarContainer = New System.Windows.Forms.Panel()
        Me.L_WarningMsgs = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.TT_Info = New System.Windows.Forms.ToolTip(Me.components)
        Me.PB_VirtualPaperSize = New System.Windows.Forms.PictureBox()
        Me.CB_PrintOnHardMargin = New System.Windows.Forms.CheckBox()
        Me.CB_PrintPagesIndividually = New System.Windows.Forms.CheckBox()
        Me.CB_PrintRecordsIndividually = New System.Windows.Forms.CheckBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.LL_PrintInStageConfig = New System.Windows.Forms.LinkLabel()
        Me.L_PaperSize = New System.Windows.Forms.Label()
        Me.PB_PaperAlignInstruction = New System.Windows.Forms.PictureBox()
        Me.L_TextualPaperAlignInstruction = New System.Windows.Forms.Label()
        Me.LL_SwitchPaperFeedForwardOrBackward = New System.Windows.Forms.LinkLabel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.P_SwitchPaperFeedForwardOrBackward = New System.Windows.Forms.Panel()
        Me.P_PageRange = New System.Windows.Forms.Panel()
        Me.RC_SelectedPages = New FormPrinter.Gui_FP.Gui.Controls.RibbonCombo()
        Me.PrintRangeItemAllPages = New FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem()
        Me.PrintRangeItemCurrentPage = New FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem()
        Me.PrintRangeItemCustom = New FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem()
        Me.FLP_PrintInStages_HorizontalHelper = New System.Windows.Forms.FlowLayoutPanel()
        Me.NUP_CopyCount = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FPL_PrintLine = New System.Windows.Forms.FlowLayoutPanel()
        Me.P_LeftTopConfig = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RC_Landscape = New FormPrinter.Gui_FP.Gui.Controls.RibbonCombo()
        Me.RibbonComboItem5 = New FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem()
        Me.RibbonComboItem6 = New FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem()
        Me.P_PrintModus = New System.Windows.Forms.Panel()
        Me.RC_PrintModus = New FormPrinter.Gui_FP.Gui.Controls.RibbonCombo()
        Me.RibbonComboItem3 = New FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem()
        Me.RibbonComboItem4 = New FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem()
        Me.P_Printer = New System.Windows.Forms.Panel()
        Me.RC_Printer = New FormPrinter.Gui_FP.Gui.Controls.RibbonCombo()
        Me.P_LeftSide = New System.Windows.Forms.Panel()
        Me.TLP_BaseLeftRight = New System.Windows.Forms.TableLayoutPanel()
        Me.FPL_RightTopBottom = New System.Windows.Forms.TableLayoutPanel()
        Me.P_TopRight = New System.Windows.Forms.Panel()
        Me.P_Warnings.SuspendLayout()
        Me.P_WarningScrollbarContainer.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_VirtualPaperSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_PaperAlignInstruction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.P_SwitchPaperFeedForwardOrBackward.SuspendLayout()
        Me.P_PageRange.SuspendLayout()
        Me.FLP_PrintInStages_HorizontalHelper.SuspendLayout()
        CType(Me.NUP_CopyCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FPL_PrintLine.SuspendLayout()
        Me.P_LeftTopConfig.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.P_PrintModus.SuspendLayout()
        Me.P_Printer.SuspendLayout()
        Me.P_LeftSide.SuspendLayout()
        Me.TLP_BaseLeftRight.SuspendLayout()
        Me.FPL_RightTopBottom.SuspendLayout()
        Me.P_TopRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'B_Print
        '
        Me.B_Print.AutoEllipsis = True
        Me.B_Print.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Print.Location = New System.Drawing.Point(359, 0)
        Me.B_Print.Margin = New System.Windows.Forms.Padding(69, 0, 0, 0)
        Me.B_Print.Name = "B_Print"
        Me.B_Print.Size = New System.Drawing.Size(85, 30)
        Me.B_Print.TabIndex = 2
        Me.B_Print.Text = "&Drucken"
        Me.B_Print.UseVisualStyleBackColor = True
        '
        'B_Cancel
        '
        Me.B_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Cancel.Location = New System.Drawing.Point(455, 0)
        Me.B_Cancel.Margin = New System.Windows.Forms.Padding(11, 0, 0, 0)
        Me.B_Cancel.Name = "B_Cancel"
        Me.B_Cancel.Size = New System.Drawing.Size(99, 30)
        Me.B_Cancel.TabIndex = 3
        Me.B_Cancel.Text = "&Abbrechen"
        Me.B_Cancel.UseVisualStyleBackColor = True
        '
        'LL_NativePrintDialog
        '
        Me.LL_NativePrintDialog.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.LL_NativePrintDialog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LL_NativePrintDialog.AutoSize = True
        Me.LL_NativePrintDialog.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_NativePrintDialog.LinkColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.LL_NativePrintDialog.Location = New System.Drawing.Point(179, 43)
        Me.LL_NativePrintDialog.Name = "LL_NativePrintDialog"
        Me.LL_NativePrintDialog.Size = New System.Drawing.Size(139, 16)
        Me.LL_NativePrintDialog.TabIndex = 3
        Me.LL_NativePrintDialog.TabStop = True
        Me.LL_NativePrintDialog.Text = "Druckereigenschaften"
        Me.LL_NativePrintDialog.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LL_NativePrintDialog.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        '
        'L_Pages
        '
        Me.L_Pages.AutoSize = True
        Me.L_Pages.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Pages.Location = New System.Drawing.Point(-3, 49)
        Me.L_Pages.Name = "L_Pages"
        Me.L_Pages.Size = New System.Drawing.Size(49, 16)
        Me.L_Pages.TabIndex = 1
        Me.L_Pages.Text = "Seiten:"
        '
        'TB_PageArea
        '
        Me.TB_PageArea.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_PageArea.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_PageArea.Location = New System.Drawing.Point(48, 47)
        Me.TB_PageArea.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TB_PageArea.Name = "TB_PageArea"
        Me.TB_PageArea.Size = New System.Drawing.Size(139, 22)
        Me.TB_PageArea.TabIndex = 2
        '
        'P_Warnings
        '
        Me.P_Warnings.Controls.Add(Me.P_WarningScrollbarContainer)
        Me.P_Warnings.Controls.Add(Me.PictureBox1)
        Me.P_Warnings.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.P_Warnings.Location = New System.Drawing.Point(0, 410)
        Me.P_Warnings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.P_Warnings.Name = "P_Warnings"
        Me.P_Warnings.Padding = New System.Windows.Forms.Padding(0, 0, 24, 0)
        Me.P_Warnings.Size = New System.Drawing.Size(333, 139)
        Me.P_Warnings.TabIndex = 9
        '
        'P_WarningScrollbarContainer
        '
        Me.P_WarningScrollbarContainer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.P_WarningScrollbarContainer.AutoScroll = True
        Me.P_WarningScrollbarContainer.Controls.Add(Me.L_WarningMsgs)
        Me.P_WarningScrollbarContainer.Location = New System.Drawing.Point(37, 7)
        Me.P_WarningScrollbarContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.P_WarningScrollbarContainer.Name = "P_WarningScrollbarContainer"
        Me.P_WarningScrollbarContainer.Size = New System.Drawing.Size(270, 186)
        Me.P_WarningScrollbarContainer.TabIndex = 1
        '
        'L_WarningMsgs
        '
        Me.L_WarningMsgs.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_WarningMsgs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_WarningMsgs.Location = New System.Drawing.Point(0, 0)
        Me.L_WarningMsgs.Name = "L_WarningMsgs"
        Me.L_WarningMsgs.Size = New System.Drawing.Size(270, 186)
        Me.L_WarningMsgs.TabIndex = 1
        Me.L_WarningMsgs.Text = resources.GetString("L_WarningMsgs.Text")
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.StatusWarning_32x
        Me.PictureBox1.Location = New System.Drawing.Point(3, 2)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Image = My.Resources.Resources.Info_Small
        Me.PictureBox2.Location = New System.Drawing.Point(305, 54)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(11, 11)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        Me.TT_Info.SetToolTip(Me.PictureBox2, "Geben Sie hier den zu druckene" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Seite oder einen Seitenbereich ein, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "z.B: 2-5")
        '
        'TT_Info
        '
        Me.TT_Info.AutomaticDelay = 50000
        Me.TT_Info.AutoPopDelay = 30000
        Me.TT_Info.InitialDelay = 500
        Me.TT_Info.ReshowDelay = 100
        Me.TT_Info.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TT_Info.ToolTipTitle = "Info"
        '
        'PB_VirtualPaperSize
        '
        Me.PB_VirtualPaperSize.Image = My.Resources.Resources.StatusHelp_16x
        Me.PB_VirtualPaperSize.Location = New System.Drawing.Point(139, 62)
        Me.PB_VirtualPaperSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PB_VirtualPaperSize.Name = "PB_VirtualPaperSize"
        Me.PB_VirtualPaperSize.Size = New System.Drawing.Size(16, 16)
        Me.PB_VirtualPaperSize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_VirtualPaperSize.TabIndex = 14
        Me.PB_VirtualPaperSize.TabStop = False
        Me.TT_Info.SetToolTip(Me.PB_VirtualPaperSize, resources.GetString("PB_VirtualPaperSize.ToolTip"))
        '
        'CB_PrintOnHardMargin
        '
        Me.CB_PrintOnHardMargin.AutoSize = True
        Me.CB_PrintOnHardMargin.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_PrintOnHardMargin.Location = New System.Drawing.Point(0, 46)
        Me.CB_PrintOnHardMargin.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CB_PrintOnHardMargin.Name = "CB_PrintOnHardMargin"
        Me.CB_PrintOnHardMargin.Size = New System.Drawing.Size(248, 20)
        Me.CB_PrintOnHardMargin.TabIndex = 5
        Me.CB_PrintOnHardMargin.Text = "Erst ab druckbarem Bereich beginnen"
        Me.TT_Info.SetToolTip(Me.CB_PrintOnHardMargin, resources.GetString("CB_PrintOnHardMargin.ToolTip"))
        Me.CB_PrintOnHardMargin.UseVisualStyleBackColor = True
        Me.CB_PrintOnHardMargin.Visible = False
        '
        'CB_PrintPagesIndividually
        '
        Me.CB_PrintPagesIndividually.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_PrintPagesIndividually.AutoSize = True
        Me.CB_PrintPagesIndividually.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_PrintPagesIndividually.Location = New System.Drawing.Point(0, 2)
        Me.CB_PrintPagesIndividually.Margin = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.CB_PrintPagesIndividually.Name = "CB_PrintPagesIndividually"
        Me.CB_PrintPagesIndividually.Size = New System.Drawing.Size(183, 20)
        Me.CB_PrintPagesIndividually.TabIndex = 0
        Me.CB_PrintPagesIndividually.Text = "Seiten in Etappen drucken"
        Me.TT_Info.SetToolTip(Me.CB_PrintPagesIndividually, resources.GetString("CB_PrintPagesIndividually.ToolTip"))
        Me.CB_PrintPagesIndividually.UseVisualStyleBackColor = True
        '
        'CB_PrintRecordsIndividually
        '
        Me.CB_PrintRecordsIndividually.AutoSize = True
        Me.CB_PrintRecordsIndividually.Dock = System.Windows.Forms.DockStyle.Top
        Me.CB_PrintRecordsIndividually.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_PrintRecordsIndividually.Location = New System.Drawing.Point(0, 344)
        Me.CB_PrintRecordsIndividually.Margin = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.CB_PrintRecordsIndividually.Name = "CB_PrintRecordsIndividually"
        Me.CB_PrintRecordsIndividually.Size = New System.Drawing.Size(333, 20)
        Me.CB_PrintRecordsIndividually.TabIndex = 1
        Me.CB_PrintRecordsIndividually.Text = "Datensätze einzeln drucken"
        Me.TT_Info.SetToolTip(Me.CB_PrintRecordsIndividually, resources.GetString("CB_PrintRecordsIndividually.ToolTip"))
        Me.CB_PrintRecordsIndividually.UseVisualStyleBackColor = True
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox4.Image = My.Resources.Resources.Info_Small
        Me.PictureBox4.Location = New System.Drawing.Point(317, 14)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(11, 11)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 9
        Me.PictureBox4.TabStop = False
        Me.TT_Info.SetToolTip(Me.PictureBox4, resources.GetString("PictureBox4.ToolTip"))
        '
        'LL_PrintInStageConfig
        '
        Me.LL_PrintInStageConfig.ActiveLinkColor = System.Drawing.Color.Gray
        Me.LL_PrintInStageConfig.AutoSize = True
        Me.LL_PrintInStageConfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_PrintInStageConfig.LinkColor = System.Drawing.Color.Gray
        Me.LL_PrintInStageConfig.Location = New System.Drawing.Point(183, 2)
        Me.LL_PrintInStageConfig.Margin = New System.Windows.Forms.Padding(0, 2, 3, 0)
        Me.LL_PrintInStageConfig.Name = "LL_PrintInStageConfig"
        Me.LL_PrintInStageConfig.Size = New System.Drawing.Size(55, 16)
        Me.LL_PrintInStageConfig.TabIndex = 1
        Me.LL_PrintInStageConfig.TabStop = True
        Me.LL_PrintInStageConfig.Text = "[mehr...]"
        Me.TT_Info.SetToolTip(Me.LL_PrintInStageConfig, "Legen Sie hier detailiertere fest," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "wann Sie das Fortfahren des Druck-" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "vorgangs bestätigen möchten.")
        Me.LL_PrintInStageConfig.VisitedLinkColor = System.Drawing.Color.Gray
        '
        'L_PaperSize
        '
        Me.L_PaperSize.AutoSize = True
        Me.L_PaperSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_PaperSize.Location = New System.Drawing.Point(-3, 44)
        Me.L_PaperSize.Name = "L_PaperSize"
        Me.L_PaperSize.Size = New System.Drawing.Size(142, 32)
        Me.L_PaperSize.TabIndex = 7
        Me.L_PaperSize.Text = "Papierformat: 16 x 3cm" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(virtuell auf A4)"
        '
        'PB_PaperAlignInstruction
        '
        Me.PB_PaperAlignInstruction.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PB_PaperAlignInstruction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PB_PaperAlignInstruction.Location = New System.Drawing.Point(0, 0)
        Me.PB_PaperAlignInstruction.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PB_PaperAlignInstruction.Name = "PB_PaperAlignInstruction"
        Me.PB_PaperAlignInstruction.Size = New System.Drawing.Size(554, 494)
        Me.PB_PaperAlignInstruction.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_PaperAlignInstruction.TabIndex = 16
        Me.PB_PaperAlignInstruction.TabStop = False
        '
        'L_TextualPaperAlignInstruction
        '
        Me.L_TextualPaperAlignInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_TextualPaperAlignInstruction.Location = New System.Drawing.Point(12, 211)
        Me.L_TextualPaperAlignInstruction.Name = "L_TextualPaperAlignInstruction"
        Me.L_TextualPaperAlignInstruction.Size = New System.Drawing.Size(504, 66)
        Me.L_TextualPaperAlignInstruction.TabIndex = 11
        Me.L_TextualPaperAlignInstruction.Text = "Legen Sie das Papier horizontal in den Druckerschacht."
        Me.L_TextualPaperAlignInstruction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LL_SwitchPaperFeedForwardOrBackward
        '
        Me.LL_SwitchPaperFeedForwardOrBackward.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_SwitchPaperFeedForwardOrBackward.AutoSize = True
        Me.LL_SwitchPaperFeedForwardOrBackward.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LL_SwitchPaperFeedForwardOrBackward.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_SwitchPaperFeedForwardOrBackward.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LL_SwitchPaperFeedForwardOrBackward.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.LL_SwitchPaperFeedForwardOrBackward.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_SwitchPaperFeedForwardOrBackward.Location = New System.Drawing.Point(20, 2)
        Me.LL_SwitchPaperFeedForwardOrBackward.Name = "LL_SwitchPaperFeedForwardOrBackward"
        Me.LL_SwitchPaperFeedForwardOrBackward.Size = New System.Drawing.Size(132, 16)
        Me.LL_SwitchPaperFeedForwardOrBackward.TabIndex = 0
        Me.LL_SwitchPaperFeedForwardOrBackward.TabStop = True
        Me.LL_SwitchPaperFeedForwardOrBackward.Text = "Papiereinzug hinten?"
        Me.LL_SwitchPaperFeedForwardOrBackward.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.Arror_Right_Grey
        Me.PictureBox3.Location = New System.Drawing.Point(3, 2)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 19
        Me.PictureBox3.TabStop = False
        '
        'P_SwitchPaperFeedForwardOrBackward
        '
        Me.P_SwitchPaperFeedForwardOrBackward.Controls.Add(Me.LL_SwitchPaperFeedForwardOrBackward)
        Me.P_SwitchPaperFeedForwardOrBackward.Controls.Add(Me.PictureBox3)
        Me.P_SwitchPaperFeedForwardOrBackward.Location = New System.Drawing.Point(9, 22)
        Me.P_SwitchPaperFeedForwardOrBackward.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.P_SwitchPaperFeedForwardOrBackward.Name = "P_SwitchPaperFeedForwardOrBackward"
        Me.P_SwitchPaperFeedForwardOrBackward.Size = New System.Drawing.Size(185, 33)
        Me.P_SwitchPaperFeedForwardOrBackward.TabIndex = 10
        '
        'P_PageRange
        '
        Me.P_PageRange.Controls.Add(Me.RC_SelectedPages)
        Me.P_PageRange.Controls.Add(Me.L_Pages)
        Me.P_PageRange.Controls.Add(Me.TB_PageArea)
        Me.P_PageRange.Controls.Add(Me.PictureBox2)
        Me.P_PageRange.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_PageRange.Location = New System.Drawing.Point(0, 254)
        Me.P_PageRange.Margin = New System.Windows.Forms.Padding(0)
        Me.P_PageRange.Name = "P_PageRange"
        Me.P_PageRange.Size = New System.Drawing.Size(333, 90)
        Me.P_PageRange.TabIndex = 0
        '
        'RC_SelectedPages
        '
        Me.RC_SelectedPages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RC_SelectedPages.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.RC_SelectedPages.DropDownHeight = 1000
        Me.RC_SelectedPages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RC_SelectedPages.FormattingEnabled = True
        Me.RC_SelectedPages.IntegralHeight = False
        Me.RC_SelectedPages.Items.AddRange(New Object() {Me.PrintRangeItemAllPages, Me.PrintRangeItemCurrentPage, Me.PrintRangeItemCustom})
        Me.RC_SelectedPages.Location = New System.Drawing.Point(0, 0)
        Me.RC_SelectedPages.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RC_SelectedPages.Name = "RC_SelectedPages"
        Me.RC_SelectedPages.Size = New System.Drawing.Size(316, 41)
        Me.RC_SelectedPages.TabIndex = 0
        '
        'PrintRangeItemAllPages
        '
        Me.PrintRangeItemAllPages.Description = "Alle Seiten des Formulars drucken"
        Me.PrintRangeItemAllPages.Image = My.Resources.Resources.MutiplePages
        Me.PrintRangeItemAllPages.Tag = Nothing
        Me.PrintRangeItemAllPages.Title = "Alle Seiten drucken"
        '
        'PrintRangeItemCurrentPage
        '
        Me.PrintRangeItemCurrentPage.Description = "Nur die aktuelle Seite drucken"
        Me.PrintRangeItemCurrentPage.Image = My.Resources.Resources.OnePage
        Me.PrintRangeItemCurrentPage.Tag = Nothing
        Me.PrintRangeItemCurrentPage.Title = "Aktuelle Seite drucken"
        '
        'PrintRangeItemCustom
        '
        Me.PrintRangeItemCustom.Description = "Bestimmten Bereich für den Druck eingeben "
        Me.PrintRangeItemCustom.Image = Nothing
        Me.PrintRangeItemCustom.Tag = Nothing
        Me.PrintRangeItemCustom.Title = "Benutzerdefinierten Bereich drucken"
        '
        'FLP_PrintInStages_HorizontalHelper
        '
        Me.FLP_PrintInStages_HorizontalHelper.Controls.Add(Me.CB_PrintPagesIndividually)
        Me.FLP_PrintInStages_HorizontalHelper.Controls.Add(Me.LL_PrintInStageConfig)
        Me.FLP_PrintInStages_HorizontalHelper.Dock = System.Windows.Forms.DockStyle.Top
        Me.FLP_PrintInStages_HorizontalHelper.Location = New System.Drawing.Point(0, 364)
        Me.FLP_PrintInStages_HorizontalHelper.Margin = New System.Windows.Forms.Padding(0)
        Me.FLP_PrintInStages_HorizontalHelper.Name = "FLP_PrintInStages_HorizontalHelper"
        Me.FLP_PrintInStages_HorizontalHelper.Size = New System.Drawing.Size(333, 34)
        Me.FLP_PrintInStages_HorizontalHelper.TabIndex = 2
        '
        'NUP_CopyCount
        '
        Me.NUP_CopyCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUP_CopyCount.Location = New System.Drawing.Point(236, 1)
        Me.NUP_CopyCount.Margin = New System.Windows.Forms.Padding(0, 1, 3, 0)
        Me.NUP_CopyCount.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NUP_CopyCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUP_CopyCount.Name = "NUP_CopyCount"
        Me.NUP_CopyCount.Size = New System.Drawing.Size(51, 22)
        Me.NUP_CopyCount.TabIndex = 1
        Me.NUP_CopyCount.ThousandsSeparator = True
        Me.NUP_CopyCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(160, 6)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Exemplare:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FPL_PrintLine
        '
        Me.FPL_PrintLine.Controls.Add(Me.B_Cancel)
        Me.FPL_PrintLine.Controls.Add(Me.B_Print)
        Me.FPL_PrintLine.Controls.Add(Me.NUP_CopyCount)
        Me.FPL_PrintLine.Controls.Add(Me.Label1)
        Me.FPL_PrintLine.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FPL_PrintLine.Location = New System.Drawing.Point(0, 519)
        Me.FPL_PrintLine.Margin = New System.Windows.Forms.Padding(0)
        Me.FPL_PrintLine.Name = "FPL_PrintLine"
        Me.FPL_PrintLine.Size = New System.Drawing.Size(554, 30)
        Me.FPL_PrintLine.TabIndex = 0
        Me.FPL_PrintLine.WrapContents = False
        '
        'P_LeftTopConfig
        '
        Me.P_LeftTopConfig.AutoScroll = True
        Me.P_LeftTopConfig.Controls.Add(Me.FLP_PrintInStages_HorizontalHelper)
        Me.P_LeftTopConfig.Controls.Add(Me.CB_PrintRecordsIndividually)
        Me.P_LeftTopConfig.Controls.Add(Me.P_PageRange)
        Me.P_LeftTopConfig.Controls.Add(Me.Panel2)
        Me.P_LeftTopConfig.Controls.Add(Me.P_PrintModus)
        Me.P_LeftTopConfig.Controls.Add(Me.P_Printer)
        Me.P_LeftTopConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_LeftTopConfig.Location = New System.Drawing.Point(0, 0)
        Me.P_LeftTopConfig.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.P_LeftTopConfig.Name = "P_LeftTopConfig"
        Me.P_LeftTopConfig.Size = New System.Drawing.Size(333, 410)
        Me.P_LeftTopConfig.TabIndex = 17
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RC_Landscape)
        Me.Panel2.Controls.Add(Me.L_PaperSize)
        Me.Panel2.Controls.Add(Me.PB_VirtualPaperSize)
        Me.Panel2.Controls.Add(Me.PictureBox4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 162)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(333, 92)
        Me.Panel2.TabIndex = 22
        '
        'RC_Landscape
        '
        Me.RC_Landscape.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RC_Landscape.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.RC_Landscape.DropDownHeight = 1000
        Me.RC_Landscape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RC_Landscape.FormattingEnabled = True
        Me.RC_Landscape.IntegralHeight = False
        Me.RC_Landscape.Items.AddRange(New Object() {Me.RibbonComboItem5, Me.RibbonComboItem6})
        Me.RC_Landscape.Location = New System.Drawing.Point(0, 0)
        Me.RC_Landscape.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RC_Landscape.Name = "RC_Landscape"
        Me.RC_Landscape.Size = New System.Drawing.Size(316, 41)
        Me.RC_Landscape.TabIndex = 6
        '
        'RibbonComboItem5
        '
        Me.RibbonComboItem5.Description = ""
        Me.RibbonComboItem5.Image = Nothing
        Me.RibbonComboItem5.Tag = Nothing
        Me.RibbonComboItem5.Title = "Vertikal in den Drucker legen"
        '
        'RibbonComboItem6
        '
        Me.RibbonComboItem6.Description = ""
        Me.RibbonComboItem6.Image = Nothing
        Me.RibbonComboItem6.Tag = Nothing
        Me.RibbonComboItem6.Title = "Horizontal in den Drucker legen"
        '
        'P_PrintModus
        '
        Me.P_PrintModus.Controls.Add(Me.RC_PrintModus)
        Me.P_PrintModus.Controls.Add(Me.CB_PrintOnHardMargin)
        Me.P_PrintModus.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_PrintModus.Location = New System.Drawing.Point(0, 81)
        Me.P_PrintModus.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.P_PrintModus.Name = "P_PrintModus"
        Me.P_PrintModus.Size = New System.Drawing.Size(333, 81)
        Me.P_PrintModus.TabIndex = 20
        '
        'RC_PrintModus
        '
        Me.RC_PrintModus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RC_PrintModus.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.RC_PrintModus.DropDownHeight = 1000
        Me.RC_PrintModus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RC_PrintModus.FormattingEnabled = True
        Me.RC_PrintModus.IntegralHeight = False
        Me.RC_PrintModus.Items.AddRange(New Object() {Me.RibbonComboItem3, Me.RibbonComboItem4})
        Me.RC_PrintModus.Location = New System.Drawing.Point(0, 0)
        Me.RC_PrintModus.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RC_PrintModus.Name = "RC_PrintModus"
        Me.RC_PrintModus.Size = New System.Drawing.Size(316, 41)
        Me.RC_PrintModus.TabIndex = 4
        '
        'RibbonComboItem3
        '
        Me.RibbonComboItem3.Description = "Nur den Text drucken"
        Me.RibbonComboItem3.Image = Nothing
        Me.RibbonComboItem3.Tag = Nothing
        Me.RibbonComboItem3.Title = "Leeren Formulardruck bedrucken"
        '
        'RibbonComboItem4
        '
        Me.RibbonComboItem4.Description = "Text und Hintergrund drucken"
        Me.RibbonComboItem4.Image = Nothing
        Me.RibbonComboItem4.Tag = Nothing
        Me.RibbonComboItem4.Title = "Auf weißem Papier ausdrucken"
        '
        'P_Printer
        '
        Me.P_Printer.Controls.Add(Me.RC_Printer)
        Me.P_Printer.Controls.Add(Me.LL_NativePrintDialog)
        Me.P_Printer.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Printer.Location = New System.Drawing.Point(0, 0)
        Me.P_Printer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.P_Printer.Name = "P_Printer"
        Me.P_Printer.Size = New System.Drawing.Size(333, 81)
        Me.P_Printer.TabIndex = 19
        '
        'RC_Printer
        '
        Me.RC_Printer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RC_Printer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.RC_Printer.DropDownHeight = 1000
        Me.RC_Printer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RC_Printer.FormattingEnabled = True
        Me.RC_Printer.IntegralHeight = False
        Me.RC_Printer.Location = New System.Drawing.Point(0, 0)
        Me.RC_Printer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.RC_Printer.Name = "RC_Printer"
        Me.RC_Printer.Size = New System.Drawing.Size(316, 41)
        Me.RC_Printer.TabIndex = 2
        '
        'P_LeftSide
        '
        Me.P_LeftSide.Controls.Add(Me.P_LeftTopConfig)
        Me.P_LeftSide.Controls.Add(Me.P_Warnings)
        Me.P_LeftSide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_LeftSide.Location = New System.Drawing.Point(21, 21)
        Me.P_LeftSide.Margin = New System.Windows.Forms.Padding(21, 21, 3, 21)
        Me.P_LeftSide.Name = "P_LeftSide"
        Me.P_LeftSide.Size = New System.Drawing.Size(333, 549)
        Me.P_LeftSide.TabIndex = 18
        '
        'TLP_BaseLeftRight
        '
        Me.TLP_BaseLeftRight.ColumnCount = 2
        Me.TLP_BaseLeftRight.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 357.0!))
        Me.TLP_BaseLeftRight.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_BaseLeftRight.Controls.Add(Me.P_LeftSide, 0, 0)
        Me.TLP_BaseLeftRight.Controls.Add(Me.FPL_RightTopBottom, 1, 0)
        Me.TLP_BaseLeftRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_BaseLeftRight.Location = New System.Drawing.Point(0, 0)
        Me.TLP_BaseLeftRight.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_BaseLeftRight.Name = "TLP_BaseLeftRight"
        Me.TLP_BaseLeftRight.RowCount = 1
        Me.TLP_BaseLeftRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_BaseLeftRight.Size = New System.Drawing.Size(945, 591)
        Me.TLP_BaseLeftRight.TabIndex = 19
        '
        'FPL_RightTopBottom
        '
        Me.FPL_RightTopBottom.ColumnCount = 1
        Me.FPL_RightTopBottom.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FPL_RightTopBottom.Controls.Add(Me.P_TopRight, 0, 0)
        Me.FPL_RightTopBottom.Controls.Add(Me.FPL_PrintLine, 0, 1)
        Me.FPL_RightTopBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FPL_RightTopBottom.Location = New System.Drawing.Point(370, 21)
        Me.FPL_RightTopBottom.Margin = New System.Windows.Forms.Padding(13, 21, 21, 21)
        Me.FPL_RightTopBottom.Name = "FPL_RightTopBottom"
        Me.FPL_RightTopBottom.RowCount = 2
        Me.FPL_RightTopBottom.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FPL_RightTopBottom.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.FPL_RightTopBottom.Size = New System.Drawing.Size(554, 549)
        Me.FPL_RightTopBottom.TabIndex = 19
        '
        'P_TopRight
        '
        Me.P_TopRight.Controls.Add(Me.L_TextualPaperAlignInstruction)
        Me.P_TopRight.Controls.Add(Me.P_SwitchPaperFeedForwardOrBackward)
        Me.P_TopRight.Controls.Add(Me.PB_PaperAlignInstruction)
        Me.P_TopRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_TopRight.Location = New System.Drawing.Point(0, 0)
        Me.P_TopRight.Margin = New System.Windows.Forms.Padding(0, 0, 0, 25)
        Me.P_TopRight.Name = "P_TopRight"
        Me.P_TopRight.Size = New System.Drawing.Size(554, 494)
        Me.P_TopRight.TabIndex = 0
        '
        'PrintDialogView
        '
        Me.AcceptButton = Me.B_Print
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.B_Cancel
        Me.ClientSize = New System.Drawing.Size(945, 591)
        Me.Controls.Add(Me.TLP_BaseLeftRight)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintDialogView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Drucken"
        Me.P_Warnings.ResumeLayout(False)
        Me.P_WarningScrollbarContainer.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_VirtualPaperSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_PaperAlignInstruction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.P_SwitchPaperFeedForwardOrBackward.ResumeLayout(False)
        Me.P_SwitchPaperFeedForwardOrBackward.PerformLayout()
        Me.P_PageRange.ResumeLayout(False)
        Me.P_PageRange.PerformLayout()
        Me.FLP_PrintInStages_HorizontalHelper.ResumeLayout(False)
        Me.FLP_PrintInStages_HorizontalHelper.PerformLayout()
        CType(Me.NUP_CopyCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FPL_PrintLine.ResumeLayout(False)
        Me.FPL_PrintLine.PerformLayout()
        Me.P_LeftTopConfig.ResumeLayout(False)
        Me.P_LeftTopConfig.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.P_PrintModus.ResumeLayout(False)
        Me.P_PrintModus.PerformLayout()
        Me.P_Printer.ResumeLayout(False)
        Me.P_Printer.PerformLayout()
        Me.P_LeftSide.ResumeLayout(False)
        Me.TLP_BaseLeftRight.ResumeLayout(False)
        Me.FPL_RightTopBottom.ResumeLayout(False)
        Me.P_TopRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents B_Print As System.Windows.Forms.Button
    Friend WithEvents B_Cancel As System.Windows.Forms.Button
    Friend WithEvents RC_Printer As FormPrinter.Gui_FP.Gui.Controls.RibbonCombo
    Friend WithEvents BgWorkerPrintStatus As System.ComponentModel.BackgroundWorker
    Friend WithEvents LL_NativePrintDialog As System.Windows.Forms.LinkLabel
    Friend WithEvents RC_PrintModus As FormPrinter.Gui_FP.Gui.Controls.RibbonCombo
    Friend WithEvents RC_Landscape As FormPrinter.Gui_FP.Gui.Controls.RibbonCombo
    Friend WithEvents L_Pages As System.Windows.Forms.Label
    Friend WithEvents TB_PageArea As System.Windows.Forms.TextBox
    Friend WithEvents RC_SelectedPages As FormPrinter.Gui_FP.Gui.Controls.RibbonCombo
    Friend WithEvents PrintRangeItemAllPages As FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem
    Friend WithEvents PrintRangeItemCurrentPage As FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem
    Friend WithEvents RibbonComboItem3 As FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem
    Friend WithEvents RibbonComboItem4 As FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem
    Friend WithEvents RibbonComboItem5 As FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem
    Friend WithEvents RibbonComboItem6 As FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem
    Friend WithEvents P_Warnings As System.Windows.Forms.Panel
    Friend WithEvents L_WarningMsgs As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TT_Info As System.Windows.Forms.ToolTip
    Friend WithEvents CB_PrintPagesIndividually As System.Windows.Forms.CheckBox
    Friend WithEvents PrintRangeItemCustom As FormPrinter.Gui_FP.Gui.Controls.RibbonComboItem
    Friend WithEvents L_PaperSize As System.Windows.Forms.Label
    Friend WithEvents PB_VirtualPaperSize As System.Windows.Forms.PictureBox
    Friend WithEvents P_WarningScrollbarContainer As System.Windows.Forms.Panel
    Friend WithEvents CB_PrintOnHardMargin As System.Windows.Forms.CheckBox
    Friend WithEvents PB_PaperAlignInstruction As System.Windows.Forms.PictureBox
    Friend WithEvents L_TextualPaperAlignInstruction As System.Windows.Forms.Label
    Friend WithEvents LL_SwitchPaperFeedForwardOrBackward As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents P_SwitchPaperFeedForwardOrBackward As System.Windows.Forms.Panel
    Friend WithEvents P_PageRange As System.Windows.Forms.Panel
    Friend WithEvents CB_PrintRecordsIndividually As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents FLP_PrintInStages_HorizontalHelper As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LL_PrintInStageConfig As System.Windows.Forms.LinkLabel
    Friend WithEvents NUP_CopyCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FPL_PrintLine As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents P_LeftTopConfig As System.Windows.Forms.Panel
    Friend WithEvents P_LeftSide As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents P_PrintModus As Panel
    Friend WithEvents P_Printer As Panel
    Friend WithEvents TLP_BaseLeftRight As TableLayoutPanel
    Friend WithEvents FPL_RightTopBottom As TableLayoutPanel
    Friend WithEvents P_TopRight As Panel
End Class
End Namespace
