Namespace Gui_FP.Gui.FPWindows
Partial Class SetupWindowPrintResultOptimization
	Inherits Gui.SetupWindow.SetupWindowBase

	'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupWindowPrintResultOptimization))
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.TabControl1 = New Controls.HideableTabControl()
		Me.TP_Init = New System.Windows.Forms.TabPage()
		Me.SP_Init = New Controls.SetupPage()
		Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel6 = New System.Windows.Forms.Panel()
		Me.T1_CL_AllRight = New Controls.CommandLink()
		Me.T1_CL_PrintProblems = New Controls.CommandLink()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.TP_MenuInit = New System.Windows.Forms.TabPage()
		Me.SP_MenuInit = New Controls.SetupPage()
		Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label34 = New System.Windows.Forms.Label()
		Me.Panel9 = New System.Windows.Forms.Panel()
		Me.PictureBox9 = New System.Windows.Forms.PictureBox()
		Me.Label35 = New System.Windows.Forms.Label()
		Me.TP_ErrorInit = New System.Windows.Forms.TabPage()
		Me.SP_ErrorInit = New Controls.SetupPage()
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.CL_NeedAdjustContent = New Controls.CommandLink()
		Me.CommandLink4 = New Controls.CommandLink()
		Me.CommandLink2 = New Controls.CommandLink()
		Me.CommandLink3 = New Controls.CommandLink()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.TP_BorderMissing = New System.Windows.Forms.TabPage()
		Me.SP_BorderMissing = New Controls.SetupPage()
		Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel4 = New System.Windows.Forms.Panel()
		Me.CommandLink6 = New Controls.CommandLink()
		Me.CommandLink11 = New Controls.CommandLink()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.TP_SolPrintBorder = New System.Windows.Forms.TabPage()
		Me.SP_SolPrintBorder = New Controls.SetupPage()
		Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Panel5 = New System.Windows.Forms.Panel()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.L_SolBorderChangePageAlign = New System.Windows.Forms.Label()
		Me.Label16 = New System.Windows.Forms.Label()
		Me.Label17 = New System.Windows.Forms.Label()
		Me.Label30 = New System.Windows.Forms.Label()
		Me.PictureBox4 = New System.Windows.Forms.PictureBox()
		Me.Label27 = New System.Windows.Forms.Label()
		Me.Label28 = New System.Windows.Forms.Label()
		Me.Label29 = New System.Windows.Forms.Label()
		Me.TP_GenNoSolution = New System.Windows.Forms.TabPage()
		Me.SP_GenNoSolution = New Controls.SetupPage()
		Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.PictureBox2 = New System.Windows.Forms.PictureBox()
		Me.Panel8 = New System.Windows.Forms.Panel()
		Me.Label15 = New System.Windows.Forms.Label()
		Me.CL_AdditionalErrorHandling = New Controls.CommandLink()
		Me.TP_PrintWrong = New System.Windows.Forms.TabPage()
		Me.SP_PrintWrong = New Controls.SetupPage()
		Me.TableLayoutPanel15 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label19 = New System.Windows.Forms.Label()
		Me.Panel11 = New System.Windows.Forms.Panel()
		Me.CommandLink10 = New Controls.CommandLink()
		Me.CommandLink8 = New Controls.CommandLink()
		Me.CommandLink7 = New Controls.CommandLink()
		Me.TP_SolRot = New System.Windows.Forms.TabPage()
		Me.SP_SolRot = New Controls.SetupPage()
		Me.TableLayoutPanel16 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel12 = New System.Windows.Forms.Panel()
		Me.PictureBox3 = New System.Windows.Forms.PictureBox()
		Me.Label25 = New System.Windows.Forms.Label()
		Me.Label26 = New System.Windows.Forms.Label()
		Me.L_SolChangePageAlign = New System.Windows.Forms.Label()
		Me.Label22 = New System.Windows.Forms.Label()
		Me.Label23 = New System.Windows.Forms.Label()
		Me.Label24 = New System.Windows.Forms.Label()
		Me.Label20 = New System.Windows.Forms.Label()
		Me.TP_NoPrint = New System.Windows.Forms.TabPage()
		Me.SP_NoPrint = New Controls.SetupPage()
		Me.TableLayoutPanel17 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label36 = New System.Windows.Forms.Label()
		Me.Panel14 = New System.Windows.Forms.Panel()
		Me.CommandLink14 = New Controls.CommandLink()
		Me.CommandLink15 = New Controls.CommandLink()
		Me.Label38 = New System.Windows.Forms.Label()
		Me.Label37 = New System.Windows.Forms.Label()
		Me.TP_NoPrint2 = New System.Windows.Forms.TabPage()
		Me.SP_NoPrint2 = New Controls.SetupPage()
		Me.TableLayoutPanel18 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label40 = New System.Windows.Forms.Label()
		Me.Panel17 = New System.Windows.Forms.Panel()
		Me.CommandLink13 = New Controls.CommandLink()
		Me.CommandLink12 = New Controls.CommandLink()
		Me.Label41 = New System.Windows.Forms.Label()
		Me.TP_KalibrationTopLeft = New System.Windows.Forms.TabPage()
		Me.SP_KalibrationTopLeft = New Controls.SetupPage()
		Me.TableLayoutPanel19 = New System.Windows.Forms.TableLayoutPanel()
		Me.KalibTL_L_Header = New System.Windows.Forms.Label()
		Me.Panel18 = New System.Windows.Forms.Panel()
		Me.CP_TopLeft = New Gui.SetupWindow.CalibrationPanel()
		Me.Label46 = New System.Windows.Forms.Label()
		Me.TP_KalibrationTopRight = New System.Windows.Forms.TabPage()
		Me.SP_KalibrationTopRight = New Controls.SetupPage()
		Me.TableLayoutPanel20 = New System.Windows.Forms.TableLayoutPanel()
		Me.KalibTR_L_Header = New System.Windows.Forms.Label()
		Me.Panel15 = New System.Windows.Forms.Panel()
		Me.CP_TopRight = New Gui.SetupWindow.CalibrationPanel()
		Me.Label42 = New System.Windows.Forms.Label()
		Me.TP_KalibrationBottom = New System.Windows.Forms.TabPage()
		Me.SP_KalibrationBottom = New Controls.SetupPage()
		Me.TableLayoutPanel21 = New System.Windows.Forms.TableLayoutPanel()
		Me.KalibBottom_L_Header = New System.Windows.Forms.Label()
		Me.Panel16 = New System.Windows.Forms.Panel()
		Me.CP_Bottom = New Gui.SetupWindow.CalibrationPanel()
		Me.Label44 = New System.Windows.Forms.Label()
		Me.TP_KalibrationFinished = New System.Windows.Forms.TabPage()
		Me.SP_KalibrationFinished = New Controls.SetupPage()
		Me.P_AdjustShouldPos = New System.Windows.Forms.Panel()
		Me.CB_AdjustShouldPos = New System.Windows.Forms.CheckBox()
		Me.PB_InfoAdjustShouldPos = New System.Windows.Forms.PictureBox()
		Me.P_SuccessfullCalibration = New System.Windows.Forms.Panel()
		Me.PictureBox7 = New System.Windows.Forms.PictureBox()
		Me.Label50 = New System.Windows.Forms.Label()
		Me.Label49 = New System.Windows.Forms.Label()
		Me.P_NoChangesInAdjustment = New System.Windows.Forms.Panel()
		Me.P_MatrixCalculationError = New System.Windows.Forms.Panel()
		Me.PictureBox5 = New System.Windows.Forms.PictureBox()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.PictureBox6 = New System.Windows.Forms.PictureBox()
		Me.Label39 = New System.Windows.Forms.Label()
		Me.Label43 = New System.Windows.Forms.Label()
		Me.P_NoCalibrationPossible = New System.Windows.Forms.Panel()
		Me.PictureBox8 = New System.Windows.Forms.PictureBox()
		Me.Label51 = New System.Windows.Forms.Label()
		Me.Label52 = New System.Windows.Forms.Label()
		Me.TP_GenCauseFound = New System.Windows.Forms.TabPage()
		Me.SP_GenCauseFound = New Controls.SetupPage()
		Me.TableLayoutPanel22 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label45 = New System.Windows.Forms.Label()
		Me.Panel19 = New System.Windows.Forms.Panel()
		Me.L_SolutionMsg = New System.Windows.Forms.Label()
		Me.PictureBox10 = New System.Windows.Forms.PictureBox()
		Me.TP_PaperFormat = New System.Windows.Forms.TabPage()
		Me.SP_PaperFormat = New Controls.SetupPage()
		Me.TableLayoutPanel23 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label47 = New System.Windows.Forms.Label()
		Me.Panel20 = New System.Windows.Forms.Panel()
		Me.CommandLink5 = New Controls.CommandLink()
		Me.CommandLink16 = New Controls.CommandLink()
		Me.L_PrintedPageHasFormat = New System.Windows.Forms.Label()
		Me.TP_SolCheckFitToPage = New System.Windows.Forms.TabPage()
		Me.SP_SolCheckFitToPage = New Controls.SetupPage()
		Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel7 = New System.Windows.Forms.Panel()
		Me.PictureBox11 = New System.Windows.Forms.PictureBox()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label31 = New System.Windows.Forms.Label()
		Me.Label32 = New System.Windows.Forms.Label()
		Me.Label33 = New System.Windows.Forms.Label()
		Me.TP_ResetCalibration = New System.Windows.Forms.TabPage()
		Me.SP_ResetCalibration = New Controls.SetupPage()
		Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label48 = New System.Windows.Forms.Label()
		Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel10 = New System.Windows.Forms.Panel()
		Me.CommandLink1 = New Controls.CommandLink()
		Me.CommandLink9 = New Controls.CommandLink()
		Me.Label53 = New System.Windows.Forms.Label()
		Me.TP_CalibrationInitialization = New System.Windows.Forms.TabPage()
		Me.SP_CalibrationInitialization = New Controls.SetupPage()
		Me.TableLayoutPanel13 = New System.Windows.Forms.TableLayoutPanel()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Panel13 = New System.Windows.Forms.Panel()
		Me.Label54 = New System.Windows.Forms.Label()
		Me.B_StartCalibration = New System.Windows.Forms.Button()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.TP_SolMissElem = New System.Windows.Forms.TabPage()
		Me.SP_SolMissElem = New Controls.SetupPage()
		Me.TableLayoutPanel14 = New System.Windows.Forms.TableLayoutPanel()
		Me.Panel21 = New System.Windows.Forms.Panel()
		Me.PictureBox12 = New System.Windows.Forms.PictureBox()
		Me.PictureBox1 = New System.Windows.Forms.PictureBox()
		Me.Label55 = New System.Windows.Forms.Label()
		Me.Label56 = New System.Windows.Forms.Label()
		Me.Label57 = New System.Windows.Forms.Label()
		Me.Label58 = New System.Windows.Forms.Label()
		Me.Label61 = New System.Windows.Forms.Label()
		Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
		Me.Panel1.SuspendLayout()
		Me.TabControl1.SuspendLayout()
		Me.TP_Init.SuspendLayout()
		Me.SP_Init.SuspendLayout()
		Me.TableLayoutPanel10.SuspendLayout()
		Me.TableLayoutPanel11.SuspendLayout()
		Me.Panel6.SuspendLayout()
		Me.TP_MenuInit.SuspendLayout()
		Me.SP_MenuInit.SuspendLayout()
		Me.TableLayoutPanel7.SuspendLayout()
		Me.Panel9.SuspendLayout()
		CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TP_ErrorInit.SuspendLayout()
		Me.SP_ErrorInit.SuspendLayout()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.TableLayoutPanel2.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.TP_BorderMissing.SuspendLayout()
		Me.SP_BorderMissing.SuspendLayout()
		Me.TableLayoutPanel3.SuspendLayout()
		Me.TableLayoutPanel4.SuspendLayout()
		Me.Panel4.SuspendLayout()
		Me.TP_SolPrintBorder.SuspendLayout()
		Me.SP_SolPrintBorder.SuspendLayout()
		Me.TableLayoutPanel5.SuspendLayout()
		Me.Panel5.SuspendLayout()
		CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TP_GenNoSolution.SuspendLayout()
		Me.SP_GenNoSolution.SuspendLayout()
		Me.TableLayoutPanel9.SuspendLayout()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel8.SuspendLayout()
		Me.TP_PrintWrong.SuspendLayout()
		Me.SP_PrintWrong.SuspendLayout()
		Me.TableLayoutPanel15.SuspendLayout()
		Me.Panel11.SuspendLayout()
		Me.TP_SolRot.SuspendLayout()
		Me.SP_SolRot.SuspendLayout()
		Me.TableLayoutPanel16.SuspendLayout()
		Me.Panel12.SuspendLayout()
		CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TP_NoPrint.SuspendLayout()
		Me.SP_NoPrint.SuspendLayout()
		Me.TableLayoutPanel17.SuspendLayout()
		Me.Panel14.SuspendLayout()
		Me.TP_NoPrint2.SuspendLayout()
		Me.SP_NoPrint2.SuspendLayout()
		Me.TableLayoutPanel18.SuspendLayout()
		Me.Panel17.SuspendLayout()
		Me.TP_KalibrationTopLeft.SuspendLayout()
		Me.SP_KalibrationTopLeft.SuspendLayout()
		Me.TableLayoutPanel19.SuspendLayout()
		Me.Panel18.SuspendLayout()
		Me.TP_KalibrationTopRight.SuspendLayout()
		Me.SP_KalibrationTopRight.SuspendLayout()
		Me.TableLayoutPanel20.SuspendLayout()
		Me.Panel15.SuspendLayout()
		Me.TP_KalibrationBottom.SuspendLayout()
		Me.SP_KalibrationBottom.SuspendLayout()
		Me.TableLayoutPanel21.SuspendLayout()
		Me.Panel16.SuspendLayout()
		Me.TP_KalibrationFinished.SuspendLayout()
		Me.SP_KalibrationFinished.SuspendLayout()
		Me.P_AdjustShouldPos.SuspendLayout()
		CType(Me.PB_InfoAdjustShouldPos, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.P_SuccessfullCalibration.SuspendLayout()
		CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.P_NoChangesInAdjustment.SuspendLayout()
		Me.P_MatrixCalculationError.SuspendLayout()
		CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.P_NoCalibrationPossible.SuspendLayout()
		CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TP_GenCauseFound.SuspendLayout()
		Me.SP_GenCauseFound.SuspendLayout()
		Me.TableLayoutPanel22.SuspendLayout()
		Me.Panel19.SuspendLayout()
		CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TP_PaperFormat.SuspendLayout()
		Me.SP_PaperFormat.SuspendLayout()
		Me.TableLayoutPanel23.SuspendLayout()
		Me.Panel20.SuspendLayout()
		Me.TP_SolCheckFitToPage.SuspendLayout()
		Me.SP_SolCheckFitToPage.SuspendLayout()
		Me.TableLayoutPanel6.SuspendLayout()
		Me.Panel7.SuspendLayout()
		CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TP_ResetCalibration.SuspendLayout()
		Me.SP_ResetCalibration.SuspendLayout()
		Me.TableLayoutPanel8.SuspendLayout()
		Me.TableLayoutPanel12.SuspendLayout()
		Me.Panel10.SuspendLayout()
		Me.TP_CalibrationInitialization.SuspendLayout()
		Me.SP_CalibrationInitialization.SuspendLayout()
		Me.TableLayoutPanel13.SuspendLayout()
		Me.Panel13.SuspendLayout()
		Me.TP_SolMissElem.SuspendLayout()
		Me.SP_SolMissElem.SuspendLayout()
		Me.TableLayoutPanel14.SuspendLayout()
		Me.Panel21.SuspendLayout()
		CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.TabControl1)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel1.Location = New System.Drawing.Point(0, 41)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(641, 446)
		Me.Panel1.TabIndex = 12
		Me.Panel1.Visible = False
		'
		'TabControl1
		'
		Me.TabControl1.Controls.Add(Me.TP_Init)
		Me.TabControl1.Controls.Add(Me.TP_MenuInit)
		Me.TabControl1.Controls.Add(Me.TP_ErrorInit)
		Me.TabControl1.Controls.Add(Me.TP_BorderMissing)
		Me.TabControl1.Controls.Add(Me.TP_SolPrintBorder)
		Me.TabControl1.Controls.Add(Me.TP_GenNoSolution)
		Me.TabControl1.Controls.Add(Me.TP_PrintWrong)
		Me.TabControl1.Controls.Add(Me.TP_SolRot)
		Me.TabControl1.Controls.Add(Me.TP_NoPrint)
		Me.TabControl1.Controls.Add(Me.TP_NoPrint2)
		Me.TabControl1.Controls.Add(Me.TP_KalibrationTopLeft)
		Me.TabControl1.Controls.Add(Me.TP_KalibrationTopRight)
		Me.TabControl1.Controls.Add(Me.TP_KalibrationBottom)
		Me.TabControl1.Controls.Add(Me.TP_KalibrationFinished)
		Me.TabControl1.Controls.Add(Me.TP_GenCauseFound)
		Me.TabControl1.Controls.Add(Me.TP_PaperFormat)
		Me.TabControl1.Controls.Add(Me.TP_SolCheckFitToPage)
		Me.TabControl1.Controls.Add(Me.TP_ResetCalibration)
		Me.TabControl1.Controls.Add(Me.TP_CalibrationInitialization)
		Me.TabControl1.Controls.Add(Me.TP_SolMissElem)
		Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TabControl1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TabControl1.Location = New System.Drawing.Point(0, 0)
		Me.TabControl1.Multiline = True
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(641, 446)
		Me.TabControl1.TabIndex = 8
		Me.TabControl1.TabStop = False
		'
		'TP_Init
		'
		Me.TP_Init.Controls.Add(Me.SP_Init)
		Me.TP_Init.Location = New System.Drawing.Point(4, 71)
		Me.TP_Init.Name = "TP_Init"
		Me.TP_Init.Size = New System.Drawing.Size(633, 371)
		Me.TP_Init.TabIndex = 7
		Me.TP_Init.Text = "Init"
		Me.TP_Init.UseVisualStyleBackColor = True
		'
		'SP_Init
		'
		Me.SP_Init.Controls.Add(Me.TableLayoutPanel10)
		Me.SP_Init.Location = New System.Drawing.Point(0, 0)
		Me.SP_Init.Name = "SP_Init"
		Me.SP_Init.Size = New System.Drawing.Size(633, 371)
		Me.SP_Init.TabIndex = 4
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
		Me.TableLayoutPanel10.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel10.TabIndex = 10
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label13.Location = New System.Drawing.Point(31, 15)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(301, 21)
		Me.Label13.TabIndex = 2
		Me.Label13.Text = "War das Druckergebnis zufriedenstellend?"
		'
		'TableLayoutPanel11
		'
		Me.TableLayoutPanel11.ColumnCount = 1
		Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel11.Controls.Add(Me.Panel6, 0, 2)
		Me.TableLayoutPanel11.Controls.Add(Me.Label14, 0, 1)
		Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel11.Location = New System.Drawing.Point(31, 43)
		Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
		Me.TableLayoutPanel11.RowCount = 3
		Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
		Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
		Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel11.Size = New System.Drawing.Size(561, 325)
		Me.TableLayoutPanel11.TabIndex = 3
		'
		'Panel6
		'
		Me.Panel6.Controls.Add(Me.T1_CL_AllRight)
		Me.Panel6.Controls.Add(Me.T1_CL_PrintProblems)
		Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel6.Location = New System.Drawing.Point(3, 63)
		Me.Panel6.Name = "Panel6"
		Me.Panel6.Size = New System.Drawing.Size(555, 259)
		Me.Panel6.TabIndex = 0
		'
		'T1_CL_AllRight
		'
		Me.T1_CL_AllRight.Description = "Das Druckergebnis war einwandfrei."
		Me.T1_CL_AllRight.Font = New System.Drawing.Font("Segoe UI", 9.0!)
		Me.T1_CL_AllRight.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.T1_CL_AllRight.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.T1_CL_AllRight.Image = My.Resources.Resources.arrow
		Me.T1_CL_AllRight.Location = New System.Drawing.Point(0, 52)
		Me.T1_CL_AllRight.Name = "T1_CL_AllRight"
		Me.T1_CL_AllRight.Size = New System.Drawing.Size(532, 70)
		Me.T1_CL_AllRight.TabIndex = 7
		Me.T1_CL_AllRight.Tag = "SuccessfulPrint"
		Me.T1_CL_AllRight.Text = "Ja, alles OK"
		Me.T1_CL_AllRight.Title = "Ja, alles OK"
		Me.T1_CL_AllRight.UseVisualStyleBackColor = True
		'
		'T1_CL_PrintProblems
		'
		Me.T1_CL_PrintProblems.Description = "Problem lösen, damit das Druckergebnis besser wird"
		Me.T1_CL_PrintProblems.Font = New System.Drawing.Font("Segoe UI", 9.0!)
		Me.T1_CL_PrintProblems.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.T1_CL_PrintProblems.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.T1_CL_PrintProblems.Image = My.Resources.Resources.arrow
		Me.T1_CL_PrintProblems.Location = New System.Drawing.Point(0, 128)
		Me.T1_CL_PrintProblems.Name = "T1_CL_PrintProblems"
		Me.T1_CL_PrintProblems.Size = New System.Drawing.Size(532, 70)
		Me.T1_CL_PrintProblems.TabIndex = 8
		Me.T1_CL_PrintProblems.Tag = "ErrorInit"
		Me.T1_CL_PrintProblems.Text = "Nein, es gab Probleme"
		Me.T1_CL_PrintProblems.Title = "Nein, es gab Probleme"
		Me.T1_CL_PrintProblems.UseVisualStyleBackColor = True
		'
		'Label14
		'
		Me.Label14.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Label14.Location = New System.Drawing.Point(3, 19)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(555, 41)
		Me.Label14.TabIndex = 1
		Me.Label14.Text = "Sie haben das Formular mit diesem Drucker noch nie / noch nie erfolgreich gedruckt" &
    "." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Hier haben Sie die Möglichkeit, eventuelle Fehler zu korrigieren."
		'
		'TP_MenuInit
		'
		Me.TP_MenuInit.Controls.Add(Me.SP_MenuInit)
		Me.TP_MenuInit.Location = New System.Drawing.Point(4, 71)
		Me.TP_MenuInit.Name = "TP_MenuInit"
		Me.TP_MenuInit.Size = New System.Drawing.Size(633, 371)
		Me.TP_MenuInit.TabIndex = 27
		Me.TP_MenuInit.Text = "MenuInit"
		Me.TP_MenuInit.UseVisualStyleBackColor = True
		'
		'SP_MenuInit
		'
		Me.SP_MenuInit.Controls.Add(Me.TableLayoutPanel7)
		Me.SP_MenuInit.Location = New System.Drawing.Point(0, 0)
		Me.SP_MenuInit.Name = "SP_MenuInit"
		Me.SP_MenuInit.Size = New System.Drawing.Size(633, 371)
		Me.SP_MenuInit.TabIndex = 4
		'
		'TableLayoutPanel7
		'
		Me.TableLayoutPanel7.ColumnCount = 2
		Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TableLayoutPanel7.Controls.Add(Me.Label34, 1, 1)
		Me.TableLayoutPanel7.Controls.Add(Me.Panel9, 1, 2)
		Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel7.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
		Me.TableLayoutPanel7.RowCount = 3
		Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel7.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel7.TabIndex = 11
		'
		'Label34
		'
		Me.Label34.AutoSize = True
		Me.Label34.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label34.Location = New System.Drawing.Point(31, 15)
		Me.Label34.Name = "Label34"
		Me.Label34.Size = New System.Drawing.Size(243, 21)
		Me.Label34.TabIndex = 2
		Me.Label34.Text = "Letztes Druckergebnis optimieren"
		'
		'Panel9
		'
		Me.Panel9.Controls.Add(Me.PictureBox9)
		Me.Panel9.Controls.Add(Me.Label35)
		Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel9.Location = New System.Drawing.Point(28, 40)
		Me.Panel9.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel9.Name = "Panel9"
		Me.Panel9.Size = New System.Drawing.Size(605, 331)
		Me.Panel9.TabIndex = 3
		'
		'PictureBox9
		'
		Me.PictureBox9.Image = My.Resources.Resources.PrintOptimization
		Me.PictureBox9.Location = New System.Drawing.Point(207, 141)
		Me.PictureBox9.Name = "PictureBox9"
		Me.PictureBox9.Size = New System.Drawing.Size(379, 232)
		Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox9.TabIndex = 5
		Me.PictureBox9.TabStop = False
		'
		'Label35
		'
		Me.Label35.Location = New System.Drawing.Point(4, 6)
		Me.Label35.Name = "Label35"
		Me.Label35.Size = New System.Drawing.Size(550, 68)
		Me.Label35.TabIndex = 4
		Me.Label35.Text = "Hier haben Sie die Möglichkeit, das Druckergebnis des letzten Druckvorgangs zu ve" &
    "rbessern und grundlegende Probleme beim Druck zu beheben." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Klicken S" &
    "ie auf ""Weiter"" zum Fortfahren."
		'
		'TP_ErrorInit
		'
		Me.TP_ErrorInit.Controls.Add(Me.SP_ErrorInit)
		Me.TP_ErrorInit.Location = New System.Drawing.Point(4, 71)
		Me.TP_ErrorInit.Name = "TP_ErrorInit"
		Me.TP_ErrorInit.Size = New System.Drawing.Size(633, 371)
		Me.TP_ErrorInit.TabIndex = 8
		Me.TP_ErrorInit.Text = "ErrorInit"
		Me.TP_ErrorInit.UseVisualStyleBackColor = True
		'
		'SP_ErrorInit
		'
		Me.SP_ErrorInit.Controls.Add(Me.TableLayoutPanel1)
		Me.SP_ErrorInit.Location = New System.Drawing.Point(0, 0)
		Me.SP_ErrorInit.Name = "SP_ErrorInit"
		Me.SP_ErrorInit.Size = New System.Drawing.Size(633, 371)
		Me.SP_ErrorInit.TabIndex = 4
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.ColumnCount = 3
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 2)
		Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 3
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel1.TabIndex = 11
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(31, 15)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(282, 21)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Welches Druckproblem ist aufgetreten?"
		'
		'TableLayoutPanel2
		'
		Me.TableLayoutPanel2.ColumnCount = 1
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 0, 2)
		Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 1)
		Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel2.Location = New System.Drawing.Point(31, 43)
		Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
		Me.TableLayoutPanel2.RowCount = 3
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel2.Size = New System.Drawing.Size(561, 325)
		Me.TableLayoutPanel2.TabIndex = 3
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.CL_NeedAdjustContent)
		Me.Panel2.Controls.Add(Me.CommandLink4)
		Me.Panel2.Controls.Add(Me.CommandLink2)
		Me.Panel2.Controls.Add(Me.CommandLink3)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(3, 63)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(555, 259)
		Me.Panel2.TabIndex = 0
		'
		'CL_NeedAdjustContent
		'
		Me.CL_NeedAdjustContent.Description = "Der Text ist überall oder an manchen Stellen etwas verschoben (max. 1" & Global.Microsoft.VisualBasic.ChrW(160) & "cm Abweich" &
    "ung). Z.B. ist der Text nicht genau auf einer Linie"
		Me.CL_NeedAdjustContent.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CL_NeedAdjustContent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CL_NeedAdjustContent.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CL_NeedAdjustContent.Image = My.Resources.Resources.arrow
		Me.CL_NeedAdjustContent.Location = New System.Drawing.Point(0, 164)
		Me.CL_NeedAdjustContent.Name = "CL_NeedAdjustContent"
		Me.CL_NeedAdjustContent.Size = New System.Drawing.Size(549, 70)
		Me.CL_NeedAdjustContent.TabIndex = 2
		Me.CL_NeedAdjustContent.Tag = "PrintedAtWrongPosition"
		Me.CL_NeedAdjustContent.Text = "Der Text wurde nicht an der richtigen Position gedruckt"
		Me.CL_NeedAdjustContent.Title = "Der Text wurde nicht an der richtigen Position gedruckt"
		Me.CL_NeedAdjustContent.UseVisualStyleBackColor = True
		'
		'CommandLink4
		'
		Me.CommandLink4.Description = "Der gedruckte Text ist an der richtigen Stelle, allerdings fehlt ein Teil des zu " &
    "druckenden Textes"
		Me.CommandLink4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink4.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink4.Image = My.Resources.Resources.arrow
		Me.CommandLink4.Location = New System.Drawing.Point(0, 243)
		Me.CommandLink4.Name = "CommandLink4"
		Me.CommandLink4.Size = New System.Drawing.Size(549, 70)
		Me.CommandLink4.TabIndex = 3
		Me.CommandLink4.Tag = "NotAllPrinted"
		Me.CommandLink4.Text = "Ein Teil des zu druckenden Textes fehlte"
		Me.CommandLink4.Title = "Ein Teil des zu druckenden Textes fehlte"
		Me.CommandLink4.UseVisualStyleBackColor = True
		'
		'CommandLink2
		'
		Me.CommandLink2.Description = "Der Druckvorgang wurde nicht gestartet oder das Formular wurde nur leer durch den" &
    " Drucker durchgezogen"
		Me.CommandLink2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink2.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink2.Image = My.Resources.Resources.arrow
		Me.CommandLink2.Location = New System.Drawing.Point(0, 6)
		Me.CommandLink2.Name = "CommandLink2"
		Me.CommandLink2.Size = New System.Drawing.Size(549, 70)
		Me.CommandLink2.TabIndex = 0
		Me.CommandLink2.Tag = "NothingPrinted"
		Me.CommandLink2.Text = "Der Drucker hat nichts gedruckt"
		Me.CommandLink2.Title = "Der Drucker hat nichts gedruckt"
		Me.CommandLink2.UseVisualStyleBackColor = True
		'
		'CommandLink3
		'
		Me.CommandLink3.Description = "Z.B. horizontal statt vertikal, falsche Schriftgröße, Abweichung zur Soll-Position" &
    " größer als 1" & Global.Microsoft.VisualBasic.ChrW(160) & "cm"
		Me.CommandLink3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink3.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink3.Image = My.Resources.Resources.arrow
		Me.CommandLink3.Location = New System.Drawing.Point(0, 85)
		Me.CommandLink3.Name = "CommandLink3"
		Me.CommandLink3.Size = New System.Drawing.Size(549, 70)
		Me.CommandLink3.TabIndex = 1
		Me.CommandLink3.Tag = "PrintTotallyWrong"
		Me.CommandLink3.Text = "Das Formular wurde vollkommen verkehrt bedruckt"
		Me.CommandLink3.Title = "Das Formular wurde vollkommen verkehrt bedruckt"
		Me.CommandLink3.UseVisualStyleBackColor = True
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(3, 19)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(294, 17)
		Me.Label3.TabIndex = 1
		Me.Label3.Text = "Bitte wählen Sie, welches Problem aufgetreten ist."
		'
		'TP_BorderMissing
		'
		Me.TP_BorderMissing.Controls.Add(Me.SP_BorderMissing)
		Me.TP_BorderMissing.Location = New System.Drawing.Point(4, 71)
		Me.TP_BorderMissing.Name = "TP_BorderMissing"
		Me.TP_BorderMissing.Size = New System.Drawing.Size(633, 371)
		Me.TP_BorderMissing.TabIndex = 9
		Me.TP_BorderMissing.Text = "Border"
		Me.TP_BorderMissing.UseVisualStyleBackColor = True
		'
		'SP_BorderMissing
		'
		Me.SP_BorderMissing.Controls.Add(Me.TableLayoutPanel3)
		Me.SP_BorderMissing.Location = New System.Drawing.Point(0, 0)
		Me.SP_BorderMissing.Name = "SP_BorderMissing"
		Me.SP_BorderMissing.Size = New System.Drawing.Size(633, 371)
		Me.SP_BorderMissing.TabIndex = 4
		'
		'TableLayoutPanel3
		'
		Me.TableLayoutPanel3.ColumnCount = 3
		Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TableLayoutPanel3.Controls.Add(Me.Label4, 1, 1)
		Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 1, 2)
		Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
		Me.TableLayoutPanel3.RowCount = 3
		Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel3.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel3.TabIndex = 12
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(31, 15)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(170, 21)
		Me.Label4.TabIndex = 2
		Me.Label4.Text = "Wo vermissen Sie Text?"
		'
		'TableLayoutPanel4
		'
		Me.TableLayoutPanel4.ColumnCount = 1
		Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel4.Controls.Add(Me.Panel4, 0, 2)
		Me.TableLayoutPanel4.Controls.Add(Me.Label5, 0, 1)
		Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel4.Location = New System.Drawing.Point(31, 43)
		Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
		Me.TableLayoutPanel4.RowCount = 3
		Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
		Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
		Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel4.Size = New System.Drawing.Size(561, 325)
		Me.TableLayoutPanel4.TabIndex = 3
		'
		'Panel4
		'
		Me.Panel4.Controls.Add(Me.CommandLink6)
		Me.Panel4.Controls.Add(Me.CommandLink11)
		Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel4.Location = New System.Drawing.Point(3, 63)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(555, 259)
		Me.Panel4.TabIndex = 0
		'
		'CommandLink6
		'
		Me.CommandLink6.Description = "Nur ein bestimmter Text im Formular fehlt."
		Me.CommandLink6.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink6.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink6.Image = CType(resources.GetObject("CommandLink6.Image"), System.Drawing.Image)
		Me.CommandLink6.Location = New System.Drawing.Point(18, 140)
		Me.CommandLink6.Name = "CommandLink6"
		Me.CommandLink6.Size = New System.Drawing.Size(527, 70)
		Me.CommandLink6.TabIndex = 18
		Me.CommandLink6.Tag = "MissingTextInFormularMiddle"
		Me.CommandLink6.Text = "Nicht am Rand, sondern in der Mitte fehlt Text"
		Me.CommandLink6.Title = "Nicht am Rand, sondern in der Mitte fehlt Text"
		Me.CommandLink6.UseVisualStyleBackColor = True
		'
		'CommandLink11
		'
		Me.CommandLink11.Description = "Entweder abgeschnitten oder gar nicht sichtbar."
		Me.CommandLink11.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink11.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink11.Image = CType(resources.GetObject("CommandLink11.Image"), System.Drawing.Image)
		Me.CommandLink11.Location = New System.Drawing.Point(18, 64)
		Me.CommandLink11.Name = "CommandLink11"
		Me.CommandLink11.Size = New System.Drawing.Size(527, 70)
		Me.CommandLink11.TabIndex = 17
		Me.CommandLink11.Tag = "MissingTextAtBorder"
		Me.CommandLink11.Text = "Am Rand des Formulars fehlt Text"
		Me.CommandLink11.Title = "Am Rand des Formulars fehlt Text"
		Me.CommandLink11.UseVisualStyleBackColor = True
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(3, 19)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(537, 34)
		Me.Label5.TabIndex = 1
		Me.Label5.Text = "Der gedruckte Text ist an der richtigen Stelle, jedoch fehlt ein Teil des Textes o" &
    "der etwas Text ist abgeschnitten. Bitte wählen Sie, wo das der Fall ist."
		'
		'TP_SolPrintBorder
		'
		Me.TP_SolPrintBorder.Controls.Add(Me.SP_SolPrintBorder)
		Me.TP_SolPrintBorder.Location = New System.Drawing.Point(4, 71)
		Me.TP_SolPrintBorder.Name = "TP_SolPrintBorder"
		Me.TP_SolPrintBorder.Size = New System.Drawing.Size(633, 371)
		Me.TP_SolPrintBorder.TabIndex = 10
		Me.TP_SolPrintBorder.Text = "SolBorder"
		Me.TP_SolPrintBorder.UseVisualStyleBackColor = True
		'
		'SP_SolPrintBorder
		'
		Me.SP_SolPrintBorder.Controls.Add(Me.TableLayoutPanel5)
		Me.SP_SolPrintBorder.Location = New System.Drawing.Point(0, 0)
		Me.SP_SolPrintBorder.Name = "SP_SolPrintBorder"
		Me.SP_SolPrintBorder.Size = New System.Drawing.Size(633, 371)
		Me.SP_SolPrintBorder.TabIndex = 4
		'
		'TableLayoutPanel5
		'
		Me.TableLayoutPanel5.ColumnCount = 2
		Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel5.Controls.Add(Me.Label6, 1, 1)
		Me.TableLayoutPanel5.Controls.Add(Me.Panel5, 1, 2)
		Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
		Me.TableLayoutPanel5.RowCount = 3
		Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel5.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel5.TabIndex = 13
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(31, 15)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(241, 21)
		Me.Label6.TabIndex = 2
		Me.Label6.Text = "So können Sie das Problem lösen"
		'
		'Panel5
		'
		Me.Panel5.Controls.Add(Me.Label18)
		Me.Panel5.Controls.Add(Me.L_SolBorderChangePageAlign)
		Me.Panel5.Controls.Add(Me.Label16)
		Me.Panel5.Controls.Add(Me.Label17)
		Me.Panel5.Controls.Add(Me.Label30)
		Me.Panel5.Controls.Add(Me.PictureBox4)
		Me.Panel5.Controls.Add(Me.Label27)
		Me.Panel5.Controls.Add(Me.Label28)
		Me.Panel5.Controls.Add(Me.Label29)
		Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel5.Location = New System.Drawing.Point(31, 43)
		Me.Panel5.Name = "Panel5"
		Me.Panel5.Size = New System.Drawing.Size(599, 325)
		Me.Panel5.TabIndex = 3
		'
		'Label18
		'
		Me.Label18.Location = New System.Drawing.Point(4, 236)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(412, 68)
		Me.Label18.TabIndex = 16
		Me.Label18.Text = "Gestalten Sie das Formular anders. Platzieren Sie die Textfelder so, dass deren Te" &
    "xt vom Drucker gedruckt werden kann und verzichten Sie auf Text nahe am Rand."
		'
		'L_SolBorderChangePageAlign
		'
		Me.L_SolBorderChangePageAlign.Location = New System.Drawing.Point(4, 117)
		Me.L_SolBorderChangePageAlign.Name = "L_SolBorderChangePageAlign"
		Me.L_SolBorderChangePageAlign.Size = New System.Drawing.Size(414, 88)
		Me.L_SolBorderChangePageAlign.TabIndex = 9
		Me.L_SolBorderChangePageAlign.Text = resources.GetString("L_SolBorderChangePageAlign.Text")
		'
		'Label16
		'
		Me.Label16.Location = New System.Drawing.Point(4, 331)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(450, 56)
		Me.Label16.TabIndex = 18
		Me.Label16.Text = "Falls möglich, verwenden Sie einen anderen Drucker, welcher idealerweise randlos d" &
    "rucken kann."
		'
		'Label17
		'
		Me.Label17.AutoSize = True
		Me.Label17.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label17.Location = New System.Drawing.Point(3, 310)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(82, 21)
		Me.Label17.TabIndex = 17
		Me.Label17.Text = "Lösung 3:"
		'
		'Label30
		'
		Me.Label30.AutoSize = True
		Me.Label30.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label30.Location = New System.Drawing.Point(3, 215)
		Me.Label30.Name = "Label30"
		Me.Label30.Size = New System.Drawing.Size(82, 21)
		Me.Label30.TabIndex = 15
		Me.Label30.Text = "Lösung 2:"
		'
		'PictureBox4
		'
		Me.PictureBox4.Image = My.Resources.Resources.Druckdialog_Seitenausrichtung
		Me.PictureBox4.Location = New System.Drawing.Point(415, 94)
		Me.PictureBox4.Name = "PictureBox4"
		Me.PictureBox4.Size = New System.Drawing.Size(190, 211)
		Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox4.TabIndex = 10
		Me.PictureBox4.TabStop = False
		'
		'Label27
		'
		Me.Label27.AutoSize = True
		Me.Label27.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label27.Location = New System.Drawing.Point(3, 96)
		Me.Label27.Name = "Label27"
		Me.Label27.Size = New System.Drawing.Size(82, 21)
		Me.Label27.TabIndex = 8
		Me.Label27.Text = "Lösung 1:"
		'
		'Label28
		'
		Me.Label28.Location = New System.Drawing.Point(4, 45)
		Me.Label28.Name = "Label28"
		Me.Label28.Size = New System.Drawing.Size(517, 41)
		Me.Label28.TabIndex = 7
		Me.Label28.Text = "Viele Drucker haben bauartbedingt einen nicht druckbaren Bereich. Nahe am Rand ein" &
    "er Seite können Sie nicht drucken."
		'
		'Label29
		'
		Me.Label29.AutoSize = True
		Me.Label29.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label29.Location = New System.Drawing.Point(3, 24)
		Me.Label29.Name = "Label29"
		Me.Label29.Size = New System.Drawing.Size(71, 21)
		Me.Label29.TabIndex = 6
		Me.Label29.Text = "Ursache"
		'
		'TP_GenNoSolution
		'
		Me.TP_GenNoSolution.Controls.Add(Me.SP_GenNoSolution)
		Me.TP_GenNoSolution.Location = New System.Drawing.Point(4, 71)
		Me.TP_GenNoSolution.Name = "TP_GenNoSolution"
		Me.TP_GenNoSolution.Size = New System.Drawing.Size(633, 371)
		Me.TP_GenNoSolution.TabIndex = 12
		Me.TP_GenNoSolution.Text = "GenNoSol"
		Me.TP_GenNoSolution.UseVisualStyleBackColor = True
		'
		'SP_GenNoSolution
		'
		Me.SP_GenNoSolution.Controls.Add(Me.TableLayoutPanel9)
		Me.SP_GenNoSolution.Location = New System.Drawing.Point(0, 0)
		Me.SP_GenNoSolution.Name = "SP_GenNoSolution"
		Me.SP_GenNoSolution.Size = New System.Drawing.Size(633, 371)
		Me.SP_GenNoSolution.TabIndex = 4
		'
		'TableLayoutPanel9
		'
		Me.TableLayoutPanel9.ColumnCount = 4
		Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TableLayoutPanel9.Controls.Add(Me.Label10, 2, 1)
		Me.TableLayoutPanel9.Controls.Add(Me.PictureBox2, 1, 1)
		Me.TableLayoutPanel9.Controls.Add(Me.Panel8, 2, 2)
		Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel9.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
		Me.TableLayoutPanel9.RowCount = 3
		Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel9.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel9.TabIndex = 11
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(56, 15)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(333, 21)
		Me.Label10.TabIndex = 2
		Me.Label10.Text = "Für Ihr Problem wurde keine Lösung gefunden"
		'
		'PictureBox2
		'
		Me.PictureBox2.Image = My.Resources.Resources.StatusCriticalError_24x
		Me.PictureBox2.Location = New System.Drawing.Point(28, 15)
		Me.PictureBox2.Margin = New System.Windows.Forms.Padding(0)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(24, 24)
		Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox2.TabIndex = 10
		Me.PictureBox2.TabStop = False
		'
		'Panel8
		'
		Me.Panel8.Controls.Add(Me.Label15)
		Me.Panel8.Controls.Add(Me.CL_AdditionalErrorHandling)
		Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel8.Location = New System.Drawing.Point(56, 43)
		Me.Panel8.Name = "Panel8"
		Me.Panel8.Size = New System.Drawing.Size(536, 325)
		Me.Panel8.TabIndex = 11
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.Location = New System.Drawing.Point(1, 11)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(460, 17)
		Me.Label15.TabIndex = 9
		Me.Label15.Text = "Bitte rufen Sie die Webseite auf, um weitere Lösungsmöglichkeiten zu erhalten"
		'
		'CL_AdditionalErrorHandling
		'
		Me.CL_AdditionalErrorHandling.Description = "Für weitere Lösungsmöglichkeiten oder dem Kontakt mit dem Support"
		Me.CL_AdditionalErrorHandling.Font = New System.Drawing.Font("Segoe UI", 9.0!)
		Me.CL_AdditionalErrorHandling.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CL_AdditionalErrorHandling.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CL_AdditionalErrorHandling.Image = My.Resources.Resources.arrow
		Me.CL_AdditionalErrorHandling.Location = New System.Drawing.Point(4, 143)
		Me.CL_AdditionalErrorHandling.Name = "CL_AdditionalErrorHandling"
		Me.CL_AdditionalErrorHandling.Size = New System.Drawing.Size(457, 70)
		Me.CL_AdditionalErrorHandling.TabIndex = 9
		Me.CL_AdditionalErrorHandling.Text = "Auf der Webseite nach weiteren Ursachen suchen"
		Me.CL_AdditionalErrorHandling.Title = "Auf der Webseite nach weiteren Ursachen suchen"
		Me.CL_AdditionalErrorHandling.UseVisualStyleBackColor = True
		'
		'TP_PrintWrong
		'
		Me.TP_PrintWrong.Controls.Add(Me.SP_PrintWrong)
		Me.TP_PrintWrong.Location = New System.Drawing.Point(4, 71)
		Me.TP_PrintWrong.Name = "TP_PrintWrong"
		Me.TP_PrintWrong.Size = New System.Drawing.Size(633, 371)
		Me.TP_PrintWrong.TabIndex = 15
		Me.TP_PrintWrong.Text = "PrintWrong"
		Me.TP_PrintWrong.UseVisualStyleBackColor = True
		'
		'SP_PrintWrong
		'
		Me.SP_PrintWrong.Controls.Add(Me.TableLayoutPanel15)
		Me.SP_PrintWrong.Location = New System.Drawing.Point(0, 0)
		Me.SP_PrintWrong.Name = "SP_PrintWrong"
		Me.SP_PrintWrong.Size = New System.Drawing.Size(633, 371)
		Me.SP_PrintWrong.TabIndex = 12
		'
		'TableLayoutPanel15
		'
		Me.TableLayoutPanel15.ColumnCount = 3
		Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel15.Controls.Add(Me.Label19, 1, 1)
		Me.TableLayoutPanel15.Controls.Add(Me.Panel11, 1, 2)
		Me.TableLayoutPanel15.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel15.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel15.Name = "TableLayoutPanel15"
		Me.TableLayoutPanel15.RowCount = 3
		Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel15.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel15.TabIndex = 13
		'
		'Label19
		'
		Me.Label19.AutoSize = True
		Me.Label19.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label19.Location = New System.Drawing.Point(31, 15)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(266, 21)
		Me.Label19.TabIndex = 2
		Me.Label19.Text = "Bitte wählen Sie das genaue Problem"
		'
		'Panel11
		'
		Me.Panel11.Controls.Add(Me.CommandLink10)
		Me.Panel11.Controls.Add(Me.CommandLink8)
		Me.Panel11.Controls.Add(Me.CommandLink7)
		Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel11.Location = New System.Drawing.Point(31, 43)
		Me.Panel11.Name = "Panel11"
		Me.Panel11.Size = New System.Drawing.Size(561, 325)
		Me.Panel11.TabIndex = 11
		'
		'CommandLink10
		'
		Me.CommandLink10.Description = "Der Text weicht horizontal oder vertikal um mind. 1" & Global.Microsoft.VisualBasic.ChrW(160) & "cm von der Zielposition ab"
		Me.CommandLink10.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink10.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink10.Image = CType(resources.GetObject("CommandLink10.Image"), System.Drawing.Image)
		Me.CommandLink10.Location = New System.Drawing.Point(9, 208)
		Me.CommandLink10.Name = "CommandLink10"
		Me.CommandLink10.Size = New System.Drawing.Size(535, 70)
		Me.CommandLink10.TabIndex = 16
		Me.CommandLink10.Tag = "TextTranslated"
		Me.CommandLink10.Text = "Das Ergebnis ist (nur) stark verschoben"
		Me.CommandLink10.Title = "Das Ergebnis ist (nur) stark verschoben"
		Me.CommandLink10.UseVisualStyleBackColor = True
		'
		'CommandLink8
		'
		Me.CommandLink8.Description = "Der Text wurde vertikal auf dem Formular gedruckt "
		Me.CommandLink8.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink8.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink8.Image = CType(resources.GetObject("CommandLink8.Image"), System.Drawing.Image)
		Me.CommandLink8.Location = New System.Drawing.Point(9, 132)
		Me.CommandLink8.Name = "CommandLink8"
		Me.CommandLink8.Size = New System.Drawing.Size(535, 70)
		Me.CommandLink8.TabIndex = 15
		Me.CommandLink8.Tag = "TextRotated"
		Me.CommandLink8.Text = "Der Text ist um 90° gedreht"
		Me.CommandLink8.Title = "Der Text ist um 90° gedreht"
		Me.CommandLink8.UseVisualStyleBackColor = True
		'
		'CommandLink7
		'
		Me.CommandLink7.Description = "Er befindet sich auch nicht an der erwarteten Stelle im Formular"
		Me.CommandLink7.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink7.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink7.Image = CType(resources.GetObject("CommandLink7.Image"), System.Drawing.Image)
		Me.CommandLink7.Location = New System.Drawing.Point(9, 56)
		Me.CommandLink7.Name = "CommandLink7"
		Me.CommandLink7.Size = New System.Drawing.Size(535, 70)
		Me.CommandLink7.TabIndex = 14
		Me.CommandLink7.Tag = "TextScaled"
		Me.CommandLink7.Text = "Der Text wurde stark vergrößert oder verkleinert gedruckt"
		Me.CommandLink7.Title = "Der Text wurde stark vergrößert oder verkleinert gedruckt"
		Me.CommandLink7.UseVisualStyleBackColor = True
		'
		'TP_SolRot
		'
		Me.TP_SolRot.Controls.Add(Me.SP_SolRot)
		Me.TP_SolRot.Location = New System.Drawing.Point(4, 71)
		Me.TP_SolRot.Name = "TP_SolRot"
		Me.TP_SolRot.Size = New System.Drawing.Size(633, 371)
		Me.TP_SolRot.TabIndex = 16
		Me.TP_SolRot.Text = "SolRot"
		Me.TP_SolRot.UseVisualStyleBackColor = True
		'
		'SP_SolRot
		'
		Me.SP_SolRot.Controls.Add(Me.TableLayoutPanel16)
		Me.SP_SolRot.Location = New System.Drawing.Point(0, 0)
		Me.SP_SolRot.Name = "SP_SolRot"
		Me.SP_SolRot.Size = New System.Drawing.Size(633, 371)
		Me.SP_SolRot.TabIndex = 12
		'
		'TableLayoutPanel16
		'
		Me.TableLayoutPanel16.ColumnCount = 2
		Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel16.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel16.Controls.Add(Me.Panel12, 1, 2)
		Me.TableLayoutPanel16.Controls.Add(Me.Label20, 1, 1)
		Me.TableLayoutPanel16.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel16.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel16.Name = "TableLayoutPanel16"
		Me.TableLayoutPanel16.RowCount = 3
		Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel16.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel16.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel16.TabIndex = 14
		'
		'Panel12
		'
		Me.Panel12.Controls.Add(Me.PictureBox3)
		Me.Panel12.Controls.Add(Me.Label25)
		Me.Panel12.Controls.Add(Me.Label26)
		Me.Panel12.Controls.Add(Me.L_SolChangePageAlign)
		Me.Panel12.Controls.Add(Me.Label22)
		Me.Panel12.Controls.Add(Me.Label23)
		Me.Panel12.Controls.Add(Me.Label24)
		Me.Panel12.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel12.Location = New System.Drawing.Point(28, 40)
		Me.Panel12.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel12.Name = "Panel12"
		Me.Panel12.Size = New System.Drawing.Size(605, 331)
		Me.Panel12.TabIndex = 11
		'
		'PictureBox3
		'
		Me.PictureBox3.Image = My.Resources.Resources.Druckdialog_Seitenausrichtung
		Me.PictureBox3.Location = New System.Drawing.Point(416, 95)
		Me.PictureBox3.Name = "PictureBox3"
		Me.PictureBox3.Size = New System.Drawing.Size(190, 211)
		Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox3.TabIndex = 8
		Me.PictureBox3.TabStop = False
		'
		'Label25
		'
		Me.Label25.Location = New System.Drawing.Point(6, 306)
		Me.Label25.Name = "Label25"
		Me.Label25.Size = New System.Drawing.Size(508, 40)
		Me.Label25.TabIndex = 7
		Me.Label25.Text = "Beachten Sie beim nächsten Ausdruck die Skizze, die darstellt, wie das Formular in" &
    " den Drucker gelegt werden muss."
		'
		'Label26
		'
		Me.Label26.AutoSize = True
		Me.Label26.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label26.Location = New System.Drawing.Point(5, 285)
		Me.Label26.Name = "Label26"
		Me.Label26.Size = New System.Drawing.Size(82, 21)
		Me.Label26.TabIndex = 6
		Me.Label26.Text = "Lösung 2:"
		'
		'L_SolChangePageAlign
		'
		Me.L_SolChangePageAlign.Location = New System.Drawing.Point(6, 122)
		Me.L_SolChangePageAlign.Name = "L_SolChangePageAlign"
		Me.L_SolChangePageAlign.Size = New System.Drawing.Size(404, 71)
		Me.L_SolChangePageAlign.TabIndex = 5
		Me.L_SolChangePageAlign.Text = "Ändern Sie die Ausrichtung der Seite beim Druck auf ""Vertikal in den Drucker legen""" &
    ""
		'
		'Label22
		'
		Me.Label22.AutoSize = True
		Me.Label22.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label22.Location = New System.Drawing.Point(5, 101)
		Me.Label22.Name = "Label22"
		Me.Label22.Size = New System.Drawing.Size(82, 21)
		Me.Label22.TabIndex = 4
		Me.Label22.Text = "Lösung 1:"
		'
		'Label23
		'
		Me.Label23.AutoSize = True
		Me.Label23.Location = New System.Drawing.Point(4, 60)
		Me.Label23.Name = "Label23"
		Me.Label23.Size = New System.Drawing.Size(371, 17)
		Me.Label23.TabIndex = 3
		Me.Label23.Text = "Sie haben das Formular verkehrt herum in den Drucker gelegt."
		'
		'Label24
		'
		Me.Label24.AutoSize = True
		Me.Label24.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label24.Location = New System.Drawing.Point(3, 39)
		Me.Label24.Name = "Label24"
		Me.Label24.Size = New System.Drawing.Size(71, 21)
		Me.Label24.TabIndex = 2
		Me.Label24.Text = "Ursache"
		'
		'Label20
		'
		Me.Label20.AutoSize = True
		Me.Label20.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label20.Location = New System.Drawing.Point(31, 15)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(241, 21)
		Me.Label20.TabIndex = 12
		Me.Label20.Text = "So können Sie das Problem lösen"
		'
		'TP_NoPrint
		'
		Me.TP_NoPrint.Controls.Add(Me.SP_NoPrint)
		Me.TP_NoPrint.Location = New System.Drawing.Point(4, 71)
		Me.TP_NoPrint.Name = "TP_NoPrint"
		Me.TP_NoPrint.Size = New System.Drawing.Size(633, 371)
		Me.TP_NoPrint.TabIndex = 18
		Me.TP_NoPrint.Text = "NoPrint"
		Me.TP_NoPrint.UseVisualStyleBackColor = True
		'
		'SP_NoPrint
		'
		Me.SP_NoPrint.Controls.Add(Me.TableLayoutPanel17)
		Me.SP_NoPrint.Location = New System.Drawing.Point(0, 0)
		Me.SP_NoPrint.Name = "SP_NoPrint"
		Me.SP_NoPrint.Size = New System.Drawing.Size(633, 371)
		Me.SP_NoPrint.TabIndex = 4
		'
		'TableLayoutPanel17
		'
		Me.TableLayoutPanel17.ColumnCount = 2
		Me.TableLayoutPanel17.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel17.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel17.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel17.Controls.Add(Me.Label36, 1, 1)
		Me.TableLayoutPanel17.Controls.Add(Me.Panel14, 1, 2)
		Me.TableLayoutPanel17.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel17.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel17.Name = "TableLayoutPanel17"
		Me.TableLayoutPanel17.RowCount = 3
		Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel17.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel17.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel17.TabIndex = 13
		'
		'Label36
		'
		Me.Label36.AutoSize = True
		Me.Label36.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label36.Location = New System.Drawing.Point(31, 15)
		Me.Label36.Name = "Label36"
		Me.Label36.Size = New System.Drawing.Size(364, 21)
		Me.Label36.TabIndex = 2
		Me.Label36.Text = "Folgende Fragen schränken das Problem weiter ein"
		'
		'Panel14
		'
		Me.Panel14.Controls.Add(Me.CommandLink14)
		Me.Panel14.Controls.Add(Me.CommandLink15)
		Me.Panel14.Controls.Add(Me.Label38)
		Me.Panel14.Controls.Add(Me.Label37)
		Me.Panel14.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel14.Location = New System.Drawing.Point(28, 40)
		Me.Panel14.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel14.Name = "Panel14"
		Me.Panel14.Size = New System.Drawing.Size(605, 331)
		Me.Panel14.TabIndex = 3
		'
		'CommandLink14
		'
		Me.CommandLink14.Description = "Auch über ein anderes Programm druckt der Drucker nicht mehr"
		Me.CommandLink14.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink14.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink14.Image = CType(resources.GetObject("CommandLink14.Image"), System.Drawing.Image)
		Me.CommandLink14.Location = New System.Drawing.Point(3, 251)
		Me.CommandLink14.Name = "CommandLink14"
		Me.CommandLink14.Size = New System.Drawing.Size(576, 70)
		Me.CommandLink14.TabIndex = 18
		Me.CommandLink14.Tag = "NoPrintInAnyProgram"
		Me.CommandLink14.Text = "Nein"
		Me.CommandLink14.Title = "Nein"
		Me.CommandLink14.UseVisualStyleBackColor = True
		'
		'CommandLink15
		'
		Me.CommandLink15.Description = "Ich habe es eben ausprobiert."
		Me.CommandLink15.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink15.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink15.Image = CType(resources.GetObject("CommandLink15.Image"), System.Drawing.Image)
		Me.CommandLink15.Location = New System.Drawing.Point(3, 175)
		Me.CommandLink15.Name = "CommandLink15"
		Me.CommandLink15.Size = New System.Drawing.Size(576, 70)
		Me.CommandLink15.TabIndex = 17
		Me.CommandLink15.Tag = "NoPrintButWithOtherProgramm"
		Me.CommandLink15.Text = "Mit einem anderen Programm funktioniert der Drucker"
		Me.CommandLink15.Title = "Mit einem anderen Programm funktioniert der Drucker"
		Me.CommandLink15.UseVisualStyleBackColor = True
		'
		'Label38
		'
		Me.Label38.AutoSize = True
		Me.Label38.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label38.Location = New System.Drawing.Point(3, 79)
		Me.Label38.Name = "Label38"
		Me.Label38.Size = New System.Drawing.Size(465, 20)
		Me.Label38.TabIndex = 4
		Me.Label38.Text = "Funktioniert der Drucker zur Zeit mit einem anderem Programm?"
		'
		'Label37
		'
		Me.Label37.Location = New System.Drawing.Point(4, 105)
		Me.Label37.Name = "Label37"
		Me.Label37.Size = New System.Drawing.Size(506, 40)
		Me.Label37.TabIndex = 5
		Me.Label37.Text = "Bitte lassen Sie den Drucker etwas Text über ein anderes Programm drucken, bevor " &
    "Sie mit der Beantwortung der Frage fortfahren."
		'
		'TP_NoPrint2
		'
		Me.TP_NoPrint2.Controls.Add(Me.SP_NoPrint2)
		Me.TP_NoPrint2.Location = New System.Drawing.Point(4, 71)
		Me.TP_NoPrint2.Name = "TP_NoPrint2"
		Me.TP_NoPrint2.Size = New System.Drawing.Size(633, 371)
		Me.TP_NoPrint2.TabIndex = 19
		Me.TP_NoPrint2.Text = "NoPrint2"
		Me.TP_NoPrint2.UseVisualStyleBackColor = True
		'
		'SP_NoPrint2
		'
		Me.SP_NoPrint2.Controls.Add(Me.TableLayoutPanel18)
		Me.SP_NoPrint2.Location = New System.Drawing.Point(0, 0)
		Me.SP_NoPrint2.Name = "SP_NoPrint2"
		Me.SP_NoPrint2.Size = New System.Drawing.Size(633, 371)
		Me.SP_NoPrint2.TabIndex = 4
		'
		'TableLayoutPanel18
		'
		Me.TableLayoutPanel18.ColumnCount = 2
		Me.TableLayoutPanel18.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel18.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel18.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel18.Controls.Add(Me.Label40, 1, 1)
		Me.TableLayoutPanel18.Controls.Add(Me.Panel17, 1, 2)
		Me.TableLayoutPanel18.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel18.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel18.Name = "TableLayoutPanel18"
		Me.TableLayoutPanel18.RowCount = 3
		Me.TableLayoutPanel18.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel18.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel18.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel18.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel18.TabIndex = 14
		'
		'Label40
		'
		Me.Label40.AutoSize = True
		Me.Label40.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label40.Location = New System.Drawing.Point(31, 15)
		Me.Label40.Name = "Label40"
		Me.Label40.Size = New System.Drawing.Size(364, 21)
		Me.Label40.TabIndex = 2
		Me.Label40.Text = "Folgende Fragen schränken das Problem weiter ein"
		'
		'Panel17
		'
		Me.Panel17.Controls.Add(Me.CommandLink13)
		Me.Panel17.Controls.Add(Me.CommandLink12)
		Me.Panel17.Controls.Add(Me.Label41)
		Me.Panel17.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel17.Location = New System.Drawing.Point(28, 40)
		Me.Panel17.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel17.Name = "Panel17"
		Me.Panel17.Size = New System.Drawing.Size(605, 331)
		Me.Panel17.TabIndex = 3
		'
		'CommandLink13
		'
		Me.CommandLink13.Description = "Der Drucker hat nichts gemacht oder das Papier nur leer durch den Drucker gezogen"
		Me.CommandLink13.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink13.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink13.Image = CType(resources.GetObject("CommandLink13.Image"), System.Drawing.Image)
		Me.CommandLink13.Location = New System.Drawing.Point(3, 214)
		Me.CommandLink13.Name = "CommandLink13"
		Me.CommandLink13.Size = New System.Drawing.Size(578, 70)
		Me.CommandLink13.TabIndex = 16
		Me.CommandLink13.Tag = "NotTriesToPrint"
		Me.CommandLink13.Text = "Nein"
		Me.CommandLink13.Title = "Nein"
		Me.CommandLink13.UseVisualStyleBackColor = True
		'
		'CommandLink12
		'
		Me.CommandLink12.Description = "Der Drucker hat beim FormPrinter-Formular so getan, als würde er drucken"
		Me.CommandLink12.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink12.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink12.Image = CType(resources.GetObject("CommandLink12.Image"), System.Drawing.Image)
		Me.CommandLink12.Location = New System.Drawing.Point(3, 138)
		Me.CommandLink12.Name = "CommandLink12"
		Me.CommandLink12.Size = New System.Drawing.Size(578, 70)
		Me.CommandLink12.TabIndex = 15
		Me.CommandLink12.Tag = "TriesToPrint"
		Me.CommandLink12.Text = "Ja"
		Me.CommandLink12.Title = "Ja"
		Me.CommandLink12.UseVisualStyleBackColor = True
		'
		'Label41
		'
		Me.Label41.AutoSize = True
		Me.Label41.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label41.Location = New System.Drawing.Point(3, 106)
		Me.Label41.Name = "Label41"
		Me.Label41.Size = New System.Drawing.Size(509, 20)
		Me.Label41.TabIndex = 4
		Me.Label41.Text = "Hat der Drucker (beim FormPrinter) typische Druckgeräusche gemacht?"
		'
		'TP_KalibrationTopLeft
		'
		Me.TP_KalibrationTopLeft.Controls.Add(Me.SP_KalibrationTopLeft)
		Me.TP_KalibrationTopLeft.Location = New System.Drawing.Point(4, 71)
		Me.TP_KalibrationTopLeft.Name = "TP_KalibrationTopLeft"
		Me.TP_KalibrationTopLeft.Size = New System.Drawing.Size(633, 371)
		Me.TP_KalibrationTopLeft.TabIndex = 20
		Me.TP_KalibrationTopLeft.Text = "Kalib TL"
		Me.TP_KalibrationTopLeft.UseVisualStyleBackColor = True
		'
		'SP_KalibrationTopLeft
		'
		Me.SP_KalibrationTopLeft.Controls.Add(Me.TableLayoutPanel19)
		Me.SP_KalibrationTopLeft.Location = New System.Drawing.Point(0, 0)
		Me.SP_KalibrationTopLeft.Name = "SP_KalibrationTopLeft"
		Me.SP_KalibrationTopLeft.Size = New System.Drawing.Size(633, 371)
		Me.SP_KalibrationTopLeft.TabIndex = 4
		'
		'TableLayoutPanel19
		'
		Me.TableLayoutPanel19.ColumnCount = 2
		Me.TableLayoutPanel19.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel19.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel19.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel19.Controls.Add(Me.KalibTL_L_Header, 1, 1)
		Me.TableLayoutPanel19.Controls.Add(Me.Panel18, 1, 2)
		Me.TableLayoutPanel19.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel19.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel19.Name = "TableLayoutPanel19"
		Me.TableLayoutPanel19.RowCount = 3
		Me.TableLayoutPanel19.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel19.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel19.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel19.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel19.TabIndex = 16
		'
		'KalibTL_L_Header
		'
		Me.KalibTL_L_Header.AutoSize = True
		Me.KalibTL_L_Header.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.KalibTL_L_Header.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.KalibTL_L_Header.Location = New System.Drawing.Point(31, 15)
		Me.KalibTL_L_Header.Name = "KalibTL_L_Header"
		Me.KalibTL_L_Header.Size = New System.Drawing.Size(387, 21)
		Me.KalibTL_L_Header.TabIndex = 2
		Me.KalibTL_L_Header.Text = "Zeigen Sie, wo der Text gedruckt wurde (Stelle 1 von 3)"
		'
		'Panel18
		'
		Me.Panel18.Controls.Add(Me.CP_TopLeft)
		Me.Panel18.Controls.Add(Me.Label46)
		Me.Panel18.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel18.Location = New System.Drawing.Point(28, 40)
		Me.Panel18.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel18.Name = "Panel18"
		Me.Panel18.Size = New System.Drawing.Size(605, 331)
		Me.Panel18.TabIndex = 3
		'
		'CP_TopLeft
		'
		Me.CP_TopLeft.Location = New System.Drawing.Point(18, 83)
		Me.CP_TopLeft.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.CP_TopLeft.Name = "CP_TopLeft"
		Me.CP_TopLeft.Size = New System.Drawing.Size(587, 315)
		Me.CP_TopLeft.TabIndex = 22
		'
		'Label46
		'
		Me.Label46.Location = New System.Drawing.Point(18, 14)
		Me.Label46.Name = "Label46"
		Me.Label46.Size = New System.Drawing.Size(530, 58)
		Me.Label46.TabIndex = 21
		Me.Label46.Text = "Der FormPrinter benötigt von bis zu drei Textstellen die tatsächliche Druckpositio" &
    "n, um der Abweichung im nächsten Druckvorgang entsprechend entgegenzuwirken." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'TP_KalibrationTopRight
		'
		Me.TP_KalibrationTopRight.Controls.Add(Me.SP_KalibrationTopRight)
		Me.TP_KalibrationTopRight.Location = New System.Drawing.Point(4, 71)
		Me.TP_KalibrationTopRight.Name = "TP_KalibrationTopRight"
		Me.TP_KalibrationTopRight.Size = New System.Drawing.Size(633, 371)
		Me.TP_KalibrationTopRight.TabIndex = 21
		Me.TP_KalibrationTopRight.Text = "Kalib TR"
		Me.TP_KalibrationTopRight.UseVisualStyleBackColor = True
		'
		'SP_KalibrationTopRight
		'
		Me.SP_KalibrationTopRight.Controls.Add(Me.TableLayoutPanel20)
		Me.SP_KalibrationTopRight.Location = New System.Drawing.Point(0, 0)
		Me.SP_KalibrationTopRight.Name = "SP_KalibrationTopRight"
		Me.SP_KalibrationTopRight.Size = New System.Drawing.Size(633, 371)
		Me.SP_KalibrationTopRight.TabIndex = 4
		'
		'TableLayoutPanel20
		'
		Me.TableLayoutPanel20.ColumnCount = 2
		Me.TableLayoutPanel20.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel20.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel20.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel20.Controls.Add(Me.KalibTR_L_Header, 1, 1)
		Me.TableLayoutPanel20.Controls.Add(Me.Panel15, 1, 2)
		Me.TableLayoutPanel20.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel20.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel20.Name = "TableLayoutPanel20"
		Me.TableLayoutPanel20.RowCount = 3
		Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel20.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel20.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel20.TabIndex = 17
		'
		'KalibTR_L_Header
		'
		Me.KalibTR_L_Header.AutoSize = True
		Me.KalibTR_L_Header.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.KalibTR_L_Header.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.KalibTR_L_Header.Location = New System.Drawing.Point(31, 15)
		Me.KalibTR_L_Header.Name = "KalibTR_L_Header"
		Me.KalibTR_L_Header.Size = New System.Drawing.Size(387, 21)
		Me.KalibTR_L_Header.TabIndex = 2
		Me.KalibTR_L_Header.Text = "Zeigen Sie, wo der Text gedruckt wurde (Stelle 2 von 3)"
		'
		'Panel15
		'
		Me.Panel15.Controls.Add(Me.CP_TopRight)
		Me.Panel15.Controls.Add(Me.Label42)
		Me.Panel15.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel15.Location = New System.Drawing.Point(28, 40)
		Me.Panel15.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel15.Name = "Panel15"
		Me.Panel15.Size = New System.Drawing.Size(605, 331)
		Me.Panel15.TabIndex = 3
		'
		'CP_TopRight
		'
		Me.CP_TopRight.Location = New System.Drawing.Point(18, 83)
		Me.CP_TopRight.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.CP_TopRight.Name = "CP_TopRight"
		Me.CP_TopRight.Size = New System.Drawing.Size(587, 315)
		Me.CP_TopRight.TabIndex = 22
		'
		'Label42
		'
		Me.Label42.Location = New System.Drawing.Point(18, 14)
		Me.Label42.Name = "Label42"
		Me.Label42.Size = New System.Drawing.Size(530, 58)
		Me.Label42.TabIndex = 21
		Me.Label42.Text = "Der FormPrinter benötigt von bis zu drei Textstellen die tatsächliche Druckpositio" &
    "n, um der Abweichung im nächsten Druckvorgang entsprechend entgegenzuwirken." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'TP_KalibrationBottom
		'
		Me.TP_KalibrationBottom.Controls.Add(Me.SP_KalibrationBottom)
		Me.TP_KalibrationBottom.Location = New System.Drawing.Point(4, 71)
		Me.TP_KalibrationBottom.Name = "TP_KalibrationBottom"
		Me.TP_KalibrationBottom.Size = New System.Drawing.Size(633, 371)
		Me.TP_KalibrationBottom.TabIndex = 22
		Me.TP_KalibrationBottom.Text = "Kalib B"
		Me.TP_KalibrationBottom.UseVisualStyleBackColor = True
		'
		'SP_KalibrationBottom
		'
		Me.SP_KalibrationBottom.Controls.Add(Me.TableLayoutPanel21)
		Me.SP_KalibrationBottom.Location = New System.Drawing.Point(0, 0)
		Me.SP_KalibrationBottom.Name = "SP_KalibrationBottom"
		Me.SP_KalibrationBottom.Size = New System.Drawing.Size(633, 371)
		Me.SP_KalibrationBottom.TabIndex = 4
		'
		'TableLayoutPanel21
		'
		Me.TableLayoutPanel21.ColumnCount = 2
		Me.TableLayoutPanel21.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel21.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel21.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel21.Controls.Add(Me.KalibBottom_L_Header, 1, 1)
		Me.TableLayoutPanel21.Controls.Add(Me.Panel16, 1, 2)
		Me.TableLayoutPanel21.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel21.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel21.Name = "TableLayoutPanel21"
		Me.TableLayoutPanel21.RowCount = 3
		Me.TableLayoutPanel21.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel21.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel21.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel21.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel21.TabIndex = 17
		'
		'KalibBottom_L_Header
		'
		Me.KalibBottom_L_Header.AutoSize = True
		Me.KalibBottom_L_Header.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.KalibBottom_L_Header.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.KalibBottom_L_Header.Location = New System.Drawing.Point(31, 15)
		Me.KalibBottom_L_Header.Name = "KalibBottom_L_Header"
		Me.KalibBottom_L_Header.Size = New System.Drawing.Size(387, 21)
		Me.KalibBottom_L_Header.TabIndex = 2
		Me.KalibBottom_L_Header.Text = "Zeigen Sie, wo der Text gedruckt wurde (Stelle 3 von 3)"
		'
		'Panel16
		'
		Me.Panel16.Controls.Add(Me.CP_Bottom)
		Me.Panel16.Controls.Add(Me.Label44)
		Me.Panel16.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel16.Location = New System.Drawing.Point(28, 40)
		Me.Panel16.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel16.Name = "Panel16"
		Me.Panel16.Size = New System.Drawing.Size(605, 331)
		Me.Panel16.TabIndex = 3
		'
		'CP_Bottom
		'
		Me.CP_Bottom.Location = New System.Drawing.Point(18, 83)
		Me.CP_Bottom.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.CP_Bottom.Name = "CP_Bottom"
		Me.CP_Bottom.Size = New System.Drawing.Size(587, 315)
		Me.CP_Bottom.TabIndex = 22
		'
		'Label44
		'
		Me.Label44.Location = New System.Drawing.Point(18, 14)
		Me.Label44.Name = "Label44"
		Me.Label44.Size = New System.Drawing.Size(530, 58)
		Me.Label44.TabIndex = 21
		Me.Label44.Text = "Der FormPrinter benötigt von bis zu drei Textstellen die tatsächliche Druckpositio" &
    "n, um der Abweichung im nächsten Druckvorgang entsprechend entgegenzuwirken." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'TP_KalibrationFinished
		'
		Me.TP_KalibrationFinished.Controls.Add(Me.SP_KalibrationFinished)
		Me.TP_KalibrationFinished.Location = New System.Drawing.Point(4, 71)
		Me.TP_KalibrationFinished.Name = "TP_KalibrationFinished"
		Me.TP_KalibrationFinished.Size = New System.Drawing.Size(633, 371)
		Me.TP_KalibrationFinished.TabIndex = 23
		Me.TP_KalibrationFinished.Text = "Kalib Fin"
		Me.TP_KalibrationFinished.UseVisualStyleBackColor = True
		'
		'SP_KalibrationFinished
		'
		Me.SP_KalibrationFinished.Controls.Add(Me.P_AdjustShouldPos)
		Me.SP_KalibrationFinished.Controls.Add(Me.P_SuccessfullCalibration)
		Me.SP_KalibrationFinished.Controls.Add(Me.P_NoChangesInAdjustment)
		Me.SP_KalibrationFinished.Controls.Add(Me.P_NoCalibrationPossible)
		Me.SP_KalibrationFinished.Location = New System.Drawing.Point(0, 0)
		Me.SP_KalibrationFinished.Name = "SP_KalibrationFinished"
		Me.SP_KalibrationFinished.Size = New System.Drawing.Size(633, 371)
		Me.SP_KalibrationFinished.TabIndex = 28
		'
		'P_AdjustShouldPos
		'
		Me.P_AdjustShouldPos.Controls.Add(Me.CB_AdjustShouldPos)
		Me.P_AdjustShouldPos.Controls.Add(Me.PB_InfoAdjustShouldPos)
		Me.P_AdjustShouldPos.Location = New System.Drawing.Point(67, 224)
		Me.P_AdjustShouldPos.Name = "P_AdjustShouldPos"
		Me.P_AdjustShouldPos.Size = New System.Drawing.Size(430, 60)
		Me.P_AdjustShouldPos.TabIndex = 27
		'
		'CB_AdjustShouldPos
		'
		Me.CB_AdjustShouldPos.AutoSize = True
		Me.CB_AdjustShouldPos.Location = New System.Drawing.Point(0, 0)
		Me.CB_AdjustShouldPos.Name = "CB_AdjustShouldPos"
		Me.CB_AdjustShouldPos.Size = New System.Drawing.Size(292, 21)
		Me.CB_AdjustShouldPos.TabIndex = 25
		Me.CB_AdjustShouldPos.Text = "Ich möchte auch die Soll-Positionen anpassen"
		Me.ToolTip_Style.SetToolTip(Me.CB_AdjustShouldPos, resources.GetString("CB_AdjustShouldPos.ToolTip"))
		Me.CB_AdjustShouldPos.UseVisualStyleBackColor = True
		'
		'PB_InfoAdjustShouldPos
		'
		Me.PB_InfoAdjustShouldPos.Image = My.Resources.Resources.StatusHelp_16x
		Me.PB_InfoAdjustShouldPos.Location = New System.Drawing.Point(298, 3)
		Me.PB_InfoAdjustShouldPos.Name = "PB_InfoAdjustShouldPos"
		Me.PB_InfoAdjustShouldPos.Size = New System.Drawing.Size(16, 16)
		Me.PB_InfoAdjustShouldPos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PB_InfoAdjustShouldPos.TabIndex = 26
		Me.PB_InfoAdjustShouldPos.TabStop = False
		Me.ToolTip_Style.SetToolTip(Me.PB_InfoAdjustShouldPos, resources.GetString("PB_InfoAdjustShouldPos.ToolTip"))
		'
		'P_SuccessfullCalibration
		'
		Me.P_SuccessfullCalibration.Controls.Add(Me.PictureBox7)
		Me.P_SuccessfullCalibration.Controls.Add(Me.Label50)
		Me.P_SuccessfullCalibration.Controls.Add(Me.Label49)
		Me.P_SuccessfullCalibration.Location = New System.Drawing.Point(23, 23)
		Me.P_SuccessfullCalibration.Name = "P_SuccessfullCalibration"
		Me.P_SuccessfullCalibration.Size = New System.Drawing.Size(515, 141)
		Me.P_SuccessfullCalibration.TabIndex = 23
		'
		'PictureBox7
		'
		Me.PictureBox7.Image = My.Resources.Resources.StatusOK_32x
		Me.PictureBox7.Location = New System.Drawing.Point(3, 3)
		Me.PictureBox7.Name = "PictureBox7"
		Me.PictureBox7.Size = New System.Drawing.Size(32, 32)
		Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox7.TabIndex = 4
		Me.PictureBox7.TabStop = False
		'
		'Label50
		'
		Me.Label50.Location = New System.Drawing.Point(41, 30)
		Me.Label50.Name = "Label50"
		Me.Label50.Size = New System.Drawing.Size(350, 58)
		Me.Label50.TabIndex = 22
		Me.Label50.Text = "Bei dem nächsten Druckvorgang wird der Abweichung entsprechend entgegengewirkt." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'Label49
		'
		Me.Label49.AutoSize = True
		Me.Label49.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label49.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label49.Location = New System.Drawing.Point(41, 3)
		Me.Label49.Name = "Label49"
		Me.Label49.Size = New System.Drawing.Size(265, 21)
		Me.Label49.TabIndex = 3
		Me.Label49.Text = "Die Korrekturen werden angewendet" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'P_NoChangesInAdjustment
		'
		Me.P_NoChangesInAdjustment.Controls.Add(Me.P_MatrixCalculationError)
		Me.P_NoChangesInAdjustment.Controls.Add(Me.PictureBox6)
		Me.P_NoChangesInAdjustment.Controls.Add(Me.Label39)
		Me.P_NoChangesInAdjustment.Controls.Add(Me.Label43)
		Me.P_NoChangesInAdjustment.Location = New System.Drawing.Point(23, 22)
		Me.P_NoChangesInAdjustment.Name = "P_NoChangesInAdjustment"
		Me.P_NoChangesInAdjustment.Size = New System.Drawing.Size(590, 141)
		Me.P_NoChangesInAdjustment.TabIndex = 24
		'
		'P_MatrixCalculationError
		'
		Me.P_MatrixCalculationError.Controls.Add(Me.PictureBox5)
		Me.P_MatrixCalculationError.Controls.Add(Me.Label8)
		Me.P_MatrixCalculationError.Controls.Add(Me.Label9)
		Me.P_MatrixCalculationError.Location = New System.Drawing.Point(-1, 0)
		Me.P_MatrixCalculationError.Name = "P_MatrixCalculationError"
		Me.P_MatrixCalculationError.Size = New System.Drawing.Size(591, 139)
		Me.P_MatrixCalculationError.TabIndex = 25
		'
		'PictureBox5
		'
		Me.PictureBox5.Image = My.Resources.Resources.StatusCriticalError_32x
		Me.PictureBox5.Location = New System.Drawing.Point(3, 3)
		Me.PictureBox5.Name = "PictureBox5"
		Me.PictureBox5.Size = New System.Drawing.Size(42, 32)
		Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.PictureBox5.TabIndex = 4
		Me.PictureBox5.TabStop = False
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(41, 30)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(518, 109)
		Me.Label8.TabIndex = 22
		Me.Label8.Text = resources.GetString("Label8.Text")
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(41, 3)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(503, 21)
		Me.Label9.TabIndex = 3
		Me.Label9.Text = "Beim Berechnen der optimalen Druckposition ist ein Fehler aufgetreten."
		'
		'PictureBox6
		'
		Me.PictureBox6.Image = My.Resources.Resources.StatusInformation_32x
		Me.PictureBox6.Location = New System.Drawing.Point(3, 3)
		Me.PictureBox6.Name = "PictureBox6"
		Me.PictureBox6.Size = New System.Drawing.Size(32, 32)
		Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox6.TabIndex = 4
		Me.PictureBox6.TabStop = False
		'
		'Label39
		'
		Me.Label39.Location = New System.Drawing.Point(41, 30)
		Me.Label39.Name = "Label39"
		Me.Label39.Size = New System.Drawing.Size(350, 74)
		Me.Label39.TabIndex = 22
		Me.Label39.Text = "Sie haben keine Textpositionen korrigiert. Der nächste Druckvorgang wird daher wa" &
    "hrscheinlich genauso aussehen, wie der Aktuelle."
		'
		'Label43
		'
		Me.Label43.AutoSize = True
		Me.Label43.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label43.Location = New System.Drawing.Point(41, 3)
		Me.Label43.Name = "Label43"
		Me.Label43.Size = New System.Drawing.Size(301, 21)
		Me.Label43.TabIndex = 3
		Me.Label43.Text = "Es wurden keine Veränderungen gemacht."
		'
		'P_NoCalibrationPossible
		'
		Me.P_NoCalibrationPossible.Controls.Add(Me.PictureBox8)
		Me.P_NoCalibrationPossible.Controls.Add(Me.Label51)
		Me.P_NoCalibrationPossible.Controls.Add(Me.Label52)
		Me.P_NoCalibrationPossible.Location = New System.Drawing.Point(23, 22)
		Me.P_NoCalibrationPossible.Name = "P_NoCalibrationPossible"
		Me.P_NoCalibrationPossible.Size = New System.Drawing.Size(593, 141)
		Me.P_NoCalibrationPossible.TabIndex = 24
		'
		'PictureBox8
		'
		Me.PictureBox8.Image = My.Resources.Resources.StatusCriticalError_32x
		Me.PictureBox8.Location = New System.Drawing.Point(3, 3)
		Me.PictureBox8.Name = "PictureBox8"
		Me.PictureBox8.Size = New System.Drawing.Size(32, 32)
		Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.PictureBox8.TabIndex = 4
		Me.PictureBox8.TabStop = False
		'
		'Label51
		'
		Me.Label51.Location = New System.Drawing.Point(41, 30)
		Me.Label51.Name = "Label51"
		Me.Label51.Size = New System.Drawing.Size(350, 58)
		Me.Label51.TabIndex = 22
		Me.Label51.Text = "Bitte füllen Sie Ihr Formular aus, damit etwas beim Ausdruck gedruckt wird." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
		'
		'Label52
		'
		Me.Label52.AutoSize = True
		Me.Label52.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label52.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label52.Location = New System.Drawing.Point(41, 3)
		Me.Label52.Name = "Label52"
		Me.Label52.Size = New System.Drawing.Size(394, 21)
		Me.Label52.TabIndex = 3
		Me.Label52.Text = "Für eine Korrektur muss das Formular bedruckt werden"
		'
		'TP_GenCauseFound
		'
		Me.TP_GenCauseFound.Controls.Add(Me.SP_GenCauseFound)
		Me.TP_GenCauseFound.Location = New System.Drawing.Point(4, 71)
		Me.TP_GenCauseFound.Name = "TP_GenCauseFound"
		Me.TP_GenCauseFound.Size = New System.Drawing.Size(633, 371)
		Me.TP_GenCauseFound.TabIndex = 24
		Me.TP_GenCauseFound.Text = "GenSol"
		Me.TP_GenCauseFound.UseVisualStyleBackColor = True
		'
		'SP_GenCauseFound
		'
		Me.SP_GenCauseFound.Controls.Add(Me.TableLayoutPanel22)
		Me.SP_GenCauseFound.Location = New System.Drawing.Point(0, 0)
		Me.SP_GenCauseFound.Name = "SP_GenCauseFound"
		Me.SP_GenCauseFound.Size = New System.Drawing.Size(633, 371)
		Me.SP_GenCauseFound.TabIndex = 13
		'
		'TableLayoutPanel22
		'
		Me.TableLayoutPanel22.ColumnCount = 4
		Me.TableLayoutPanel22.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel22.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel22.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel22.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TableLayoutPanel22.Controls.Add(Me.Label45, 2, 1)
		Me.TableLayoutPanel22.Controls.Add(Me.Panel19, 2, 2)
		Me.TableLayoutPanel22.Controls.Add(Me.PictureBox10, 1, 1)
		Me.TableLayoutPanel22.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel22.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel22.Name = "TableLayoutPanel22"
		Me.TableLayoutPanel22.RowCount = 3
		Me.TableLayoutPanel22.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel22.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel22.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel22.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel22.TabIndex = 13
		'
		'Label45
		'
		Me.Label45.AutoSize = True
		Me.Label45.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label45.Location = New System.Drawing.Point(56, 15)
		Me.Label45.Name = "Label45"
		Me.Label45.Size = New System.Drawing.Size(136, 21)
		Me.Label45.TabIndex = 2
		Me.Label45.Text = "Ursache gefunden"
		'
		'Panel19
		'
		Me.Panel19.Controls.Add(Me.L_SolutionMsg)
		Me.Panel19.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel19.Location = New System.Drawing.Point(56, 43)
		Me.Panel19.Name = "Panel19"
		Me.Panel19.Size = New System.Drawing.Size(536, 325)
		Me.Panel19.TabIndex = 11
		'
		'L_SolutionMsg
		'
		Me.L_SolutionMsg.Location = New System.Drawing.Point(1, 12)
		Me.L_SolutionMsg.Name = "L_SolutionMsg"
		Me.L_SolutionMsg.Size = New System.Drawing.Size(536, 261)
		Me.L_SolutionMsg.TabIndex = 9
		Me.L_SolutionMsg.Text = "[Die Ursachenmeldung erfolgt aus dem SetupFile]"
		'
		'PictureBox10
		'
		Me.PictureBox10.Image = My.Resources.Resources.StatusOK_24x
		Me.PictureBox10.Location = New System.Drawing.Point(28, 15)
		Me.PictureBox10.Margin = New System.Windows.Forms.Padding(0)
		Me.PictureBox10.Name = "PictureBox10"
		Me.PictureBox10.Size = New System.Drawing.Size(24, 24)
		Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox10.TabIndex = 12
		Me.PictureBox10.TabStop = False
		'
		'TP_PaperFormat
		'
		Me.TP_PaperFormat.Controls.Add(Me.SP_PaperFormat)
		Me.TP_PaperFormat.Location = New System.Drawing.Point(4, 71)
		Me.TP_PaperFormat.Name = "TP_PaperFormat"
		Me.TP_PaperFormat.Size = New System.Drawing.Size(633, 371)
		Me.TP_PaperFormat.TabIndex = 25
		Me.TP_PaperFormat.Text = "PFormat"
		Me.TP_PaperFormat.UseVisualStyleBackColor = True
		'
		'SP_PaperFormat
		'
		Me.SP_PaperFormat.Controls.Add(Me.TableLayoutPanel23)
		Me.SP_PaperFormat.Location = New System.Drawing.Point(0, 0)
		Me.SP_PaperFormat.Name = "SP_PaperFormat"
		Me.SP_PaperFormat.Size = New System.Drawing.Size(633, 371)
		Me.SP_PaperFormat.TabIndex = 4
		'
		'TableLayoutPanel23
		'
		Me.TableLayoutPanel23.ColumnCount = 2
		Me.TableLayoutPanel23.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel23.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel23.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel23.Controls.Add(Me.Label47, 1, 1)
		Me.TableLayoutPanel23.Controls.Add(Me.Panel20, 1, 2)
		Me.TableLayoutPanel23.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel23.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel23.Name = "TableLayoutPanel23"
		Me.TableLayoutPanel23.RowCount = 3
		Me.TableLayoutPanel23.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel23.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel23.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel23.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel23.TabIndex = 15
		'
		'Label47
		'
		Me.Label47.AutoSize = True
		Me.Label47.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label47.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label47.Location = New System.Drawing.Point(31, 15)
		Me.Label47.Name = "Label47"
		Me.Label47.Size = New System.Drawing.Size(237, 21)
		Me.Label47.TabIndex = 2
		Me.Label47.Text = "Überprüfen Sie das Papierformat"
		'
		'Panel20
		'
		Me.Panel20.Controls.Add(Me.CommandLink5)
		Me.Panel20.Controls.Add(Me.CommandLink16)
		Me.Panel20.Controls.Add(Me.L_PrintedPageHasFormat)
		Me.Panel20.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel20.Location = New System.Drawing.Point(28, 40)
		Me.Panel20.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel20.Name = "Panel20"
		Me.Panel20.Size = New System.Drawing.Size(605, 331)
		Me.Panel20.TabIndex = 3
		'
		'CommandLink5
		'
		Me.CommandLink5.Description = "Die Abmaße des Papiers waren anders."
		Me.CommandLink5.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink5.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink5.Image = CType(resources.GetObject("CommandLink5.Image"), System.Drawing.Image)
		Me.CommandLink5.Location = New System.Drawing.Point(3, 214)
		Me.CommandLink5.Name = "CommandLink5"
		Me.CommandLink5.Size = New System.Drawing.Size(578, 70)
		Me.CommandLink5.TabIndex = 16
		Me.CommandLink5.Tag = "WrongPaperFormat"
		Me.CommandLink5.Text = "Nein"
		Me.CommandLink5.Title = "Nein"
		Me.CommandLink5.UseVisualStyleBackColor = True
		'
		'CommandLink16
		'
		Me.CommandLink16.Description = "Das Papier hatte genau diese Abmaße."
		Me.CommandLink16.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink16.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink16.Image = CType(resources.GetObject("CommandLink16.Image"), System.Drawing.Image)
		Me.CommandLink16.Location = New System.Drawing.Point(3, 138)
		Me.CommandLink16.Name = "CommandLink16"
		Me.CommandLink16.Size = New System.Drawing.Size(578, 70)
		Me.CommandLink16.TabIndex = 15
		Me.CommandLink16.Tag = "CorrectPaperFormat"
		Me.CommandLink16.Text = "Ja"
		Me.CommandLink16.Title = "Ja"
		Me.CommandLink16.UseVisualStyleBackColor = True
		'
		'L_PrintedPageHasFormat
		'
		Me.L_PrintedPageHasFormat.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.L_PrintedPageHasFormat.Location = New System.Drawing.Point(3, 80)
		Me.L_PrintedPageHasFormat.Name = "L_PrintedPageHasFormat"
		Me.L_PrintedPageHasFormat.Size = New System.Drawing.Size(551, 55)
		Me.L_PrintedPageHasFormat.TabIndex = 4
		Me.L_PrintedPageHasFormat.Tag = ""
		Me.L_PrintedPageHasFormat.Text = "Ist das Papier, auf welchem gedruckt wurde, genau X cm breit und Y cm hoch?"
		'
		'TP_SolCheckFitToPage
		'
		Me.TP_SolCheckFitToPage.Controls.Add(Me.SP_SolCheckFitToPage)
		Me.TP_SolCheckFitToPage.Location = New System.Drawing.Point(4, 71)
		Me.TP_SolCheckFitToPage.Name = "TP_SolCheckFitToPage"
		Me.TP_SolCheckFitToPage.Size = New System.Drawing.Size(633, 371)
		Me.TP_SolCheckFitToPage.TabIndex = 26
		Me.TP_SolCheckFitToPage.Text = "SolCheckFitToPage"
		Me.TP_SolCheckFitToPage.UseVisualStyleBackColor = True
		'
		'SP_SolCheckFitToPage
		'
		Me.SP_SolCheckFitToPage.Controls.Add(Me.TableLayoutPanel6)
		Me.SP_SolCheckFitToPage.Location = New System.Drawing.Point(0, 0)
		Me.SP_SolCheckFitToPage.Name = "SP_SolCheckFitToPage"
		Me.SP_SolCheckFitToPage.Size = New System.Drawing.Size(633, 371)
		Me.SP_SolCheckFitToPage.TabIndex = 13
		'
		'TableLayoutPanel6
		'
		Me.TableLayoutPanel6.ColumnCount = 2
		Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel6.Controls.Add(Me.Panel7, 1, 2)
		Me.TableLayoutPanel6.Controls.Add(Me.Label33, 1, 1)
		Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
		Me.TableLayoutPanel6.RowCount = 3
		Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel6.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel6.TabIndex = 15
		'
		'Panel7
		'
		Me.Panel7.Controls.Add(Me.PictureBox11)
		Me.Panel7.Controls.Add(Me.Label11)
		Me.Panel7.Controls.Add(Me.Label12)
		Me.Panel7.Controls.Add(Me.Label31)
		Me.Panel7.Controls.Add(Me.Label32)
		Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel7.Location = New System.Drawing.Point(28, 40)
		Me.Panel7.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel7.Name = "Panel7"
		Me.Panel7.Size = New System.Drawing.Size(605, 331)
		Me.Panel7.TabIndex = 11
		'
		'PictureBox11
		'
		Me.PictureBox11.Image = My.Resources.Resources.Druckereigenschaften
		Me.PictureBox11.Location = New System.Drawing.Point(385, 122)
		Me.PictureBox11.Name = "PictureBox11"
		Me.PictureBox11.Size = New System.Drawing.Size(220, 273)
		Me.PictureBox11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.PictureBox11.TabIndex = 6
		Me.PictureBox11.TabStop = False
		'
		'Label11
		'
		Me.Label11.Location = New System.Drawing.Point(6, 136)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(378, 200)
		Me.Label11.TabIndex = 5
		Me.Label11.Text = resources.GetString("Label11.Text")
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.Location = New System.Drawing.Point(5, 115)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(65, 21)
		Me.Label12.TabIndex = 4
		Me.Label12.Text = "Lösung"
		'
		'Label31
		'
		Me.Label31.Location = New System.Drawing.Point(4, 63)
		Me.Label31.Name = "Label31"
		Me.Label31.Size = New System.Drawing.Size(567, 41)
		Me.Label31.TabIndex = 3
		Me.Label31.Text = "Vermutlich ist Ihr Drucker so konfiguriert, dass er den Seiteninhalt skaliert oder" &
    " an ein bestimmtes Format anpasst."
		'
		'Label32
		'
		Me.Label32.AutoSize = True
		Me.Label32.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label32.Location = New System.Drawing.Point(3, 42)
		Me.Label32.Name = "Label32"
		Me.Label32.Size = New System.Drawing.Size(71, 21)
		Me.Label32.TabIndex = 2
		Me.Label32.Text = "Ursache"
		'
		'Label33
		'
		Me.Label33.AutoSize = True
		Me.Label33.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label33.Location = New System.Drawing.Point(31, 15)
		Me.Label33.Name = "Label33"
		Me.Label33.Size = New System.Drawing.Size(241, 21)
		Me.Label33.TabIndex = 12
		Me.Label33.Text = "So können Sie das Problem lösen"
		'
		'TP_ResetCalibration
		'
		Me.TP_ResetCalibration.Controls.Add(Me.SP_ResetCalibration)
		Me.TP_ResetCalibration.Location = New System.Drawing.Point(4, 71)
		Me.TP_ResetCalibration.Name = "TP_ResetCalibration"
		Me.TP_ResetCalibration.Size = New System.Drawing.Size(633, 371)
		Me.TP_ResetCalibration.TabIndex = 28
		Me.TP_ResetCalibration.Text = "ResCalib"
		Me.TP_ResetCalibration.UseVisualStyleBackColor = True
		'
		'SP_ResetCalibration
		'
		Me.SP_ResetCalibration.Controls.Add(Me.TableLayoutPanel8)
		Me.SP_ResetCalibration.Location = New System.Drawing.Point(0, 0)
		Me.SP_ResetCalibration.Name = "SP_ResetCalibration"
		Me.SP_ResetCalibration.Size = New System.Drawing.Size(633, 371)
		Me.SP_ResetCalibration.TabIndex = 4
		'
		'TableLayoutPanel8
		'
		Me.TableLayoutPanel8.ColumnCount = 3
		Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TableLayoutPanel8.Controls.Add(Me.Label48, 1, 1)
		Me.TableLayoutPanel8.Controls.Add(Me.TableLayoutPanel12, 1, 2)
		Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel8.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
		Me.TableLayoutPanel8.RowCount = 3
		Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel8.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel8.TabIndex = 13
		'
		'Label48
		'
		Me.Label48.AutoSize = True
		Me.Label48.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label48.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label48.Location = New System.Drawing.Point(31, 15)
		Me.Label48.Name = "Label48"
		Me.Label48.Size = New System.Drawing.Size(199, 21)
		Me.Label48.TabIndex = 2
		Me.Label48.Text = "Mögliche Lösung gefunden"
		'
		'TableLayoutPanel12
		'
		Me.TableLayoutPanel12.ColumnCount = 1
		Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel12.Controls.Add(Me.Panel10, 0, 2)
		Me.TableLayoutPanel12.Controls.Add(Me.Label53, 0, 1)
		Me.TableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel12.Location = New System.Drawing.Point(31, 43)
		Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
		Me.TableLayoutPanel12.RowCount = 3
		Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
		Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 78.0!))
		Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel12.Size = New System.Drawing.Size(561, 325)
		Me.TableLayoutPanel12.TabIndex = 3
		'
		'Panel10
		'
		Me.Panel10.Controls.Add(Me.CommandLink1)
		Me.Panel10.Controls.Add(Me.CommandLink9)
		Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel10.Location = New System.Drawing.Point(3, 100)
		Me.Panel10.Name = "Panel10"
		Me.Panel10.Size = New System.Drawing.Size(555, 222)
		Me.Panel10.TabIndex = 0
		'
		'CommandLink1
		'
		Me.CommandLink1.Description = "Nach anderen möglichen Ursachen für das Problem suchen"
		Me.CommandLink1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink1.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink1.Image = My.Resources.Resources.arrow
		Me.CommandLink1.Location = New System.Drawing.Point(3, 128)
		Me.CommandLink1.Name = "CommandLink1"
		Me.CommandLink1.Size = New System.Drawing.Size(546, 70)
		Me.CommandLink1.TabIndex = 18
		Me.CommandLink1.Tag = "PrintTotallyWrongConcreteProblem"
		Me.CommandLink1.Text = "Ich möchte etwas anderes probieren"
		Me.CommandLink1.Title = "Ich möchte etwas anderes probieren"
		Me.CommandLink1.UseVisualStyleBackColor = True
		'
		'CommandLink9
		'
		Me.CommandLink9.Description = "Das Ergebnis wird vermutlich besser, evtl. aber noch nicht perfekt sein."
		Me.CommandLink9.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandLink9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
		Me.CommandLink9.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
		Me.CommandLink9.Image = My.Resources.Resources.arrow
		Me.CommandLink9.Location = New System.Drawing.Point(3, 52)
		Me.CommandLink9.Name = "CommandLink9"
		Me.CommandLink9.Size = New System.Drawing.Size(546, 70)
		Me.CommandLink9.TabIndex = 17
		Me.CommandLink9.Tag = "ResetCalibration"
		Me.CommandLink9.Text = "Korrektur der Druckposition zurücksetzen"
		Me.CommandLink9.Title = "Korrektur der Druckposition zurücksetzen"
		Me.CommandLink9.UseVisualStyleBackColor = True
		'
		'Label53
		'
		Me.Label53.AutoSize = True
		Me.Label53.Location = New System.Drawing.Point(3, 19)
		Me.Label53.Name = "Label53"
		Me.Label53.Size = New System.Drawing.Size(555, 68)
		Me.Label53.TabIndex = 1
		Me.Label53.Text = resources.GetString("Label53.Text")
		'
		'TP_CalibrationInitialization
		'
		Me.TP_CalibrationInitialization.Controls.Add(Me.SP_CalibrationInitialization)
		Me.TP_CalibrationInitialization.Location = New System.Drawing.Point(4, 71)
		Me.TP_CalibrationInitialization.Name = "TP_CalibrationInitialization"
		Me.TP_CalibrationInitialization.Size = New System.Drawing.Size(633, 371)
		Me.TP_CalibrationInitialization.TabIndex = 29
		Me.TP_CalibrationInitialization.Text = "Kalib Init"
		Me.TP_CalibrationInitialization.UseVisualStyleBackColor = True
		'
		'SP_CalibrationInitialization
		'
		Me.SP_CalibrationInitialization.Controls.Add(Me.TableLayoutPanel13)
		Me.SP_CalibrationInitialization.Location = New System.Drawing.Point(0, 0)
		Me.SP_CalibrationInitialization.Name = "SP_CalibrationInitialization"
		Me.SP_CalibrationInitialization.Size = New System.Drawing.Size(633, 371)
		Me.SP_CalibrationInitialization.TabIndex = 4
		'
		'TableLayoutPanel13
		'
		Me.TableLayoutPanel13.ColumnCount = 2
		Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
		Me.TableLayoutPanel13.Controls.Add(Me.Label7, 1, 1)
		Me.TableLayoutPanel13.Controls.Add(Me.Panel13, 1, 2)
		Me.TableLayoutPanel13.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel13.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel13.Name = "TableLayoutPanel13"
		Me.TableLayoutPanel13.RowCount = 3
		Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel13.Size = New System.Drawing.Size(633, 371)
		Me.TableLayoutPanel13.TabIndex = 12
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(31, 15)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(357, 21)
		Me.Label7.TabIndex = 2
		Me.Label7.Text = "Zeigen Sie, wo der Text tatsächlich gedruckt wurde"
		'
		'Panel13
		'
		Me.Panel13.Controls.Add(Me.Label54)
		Me.Panel13.Controls.Add(Me.B_StartCalibration)
		Me.Panel13.Controls.Add(Me.Label21)
		Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel13.Location = New System.Drawing.Point(28, 40)
		Me.Panel13.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel13.Name = "Panel13"
		Me.Panel13.Size = New System.Drawing.Size(605, 331)
		Me.Panel13.TabIndex = 3
		'
		'Label54
		'
		Me.Label54.AutoSize = True
		Me.Label54.Location = New System.Drawing.Point(3, 57)
		Me.Label54.Name = "Label54"
		Me.Label54.Size = New System.Drawing.Size(246, 17)
		Me.Label54.TabIndex = 5
		Me.Label54.Text = "Klicken Sie auf den Button zum Beginnen."
		'
		'B_StartCalibration
		'
		Me.B_StartCalibration.Location = New System.Drawing.Point(154, 157)
		Me.B_StartCalibration.Name = "B_StartCalibration"
		Me.B_StartCalibration.Size = New System.Drawing.Size(251, 67)
		Me.B_StartCalibration.TabIndex = 0
		Me.B_StartCalibration.Text = "&Alles klar, los geht´s!"
		Me.B_StartCalibration.UseVisualStyleBackColor = True
		'
		'Label21
		'
		Me.Label21.Location = New System.Drawing.Point(4, 6)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(550, 51)
		Me.Label21.TabIndex = 4
		Me.Label21.Text = "Der FormPrinter benötigt von drei Textstellen die tatsächliche Druckposition, um " &
    "der Abweichung im nächsten Druckvorgang entsprechend entgegenzuwirken."
		'
		'TP_SolMissElem
		'
		Me.TP_SolMissElem.Controls.Add(Me.SP_SolMissElem)
		Me.TP_SolMissElem.Location = New System.Drawing.Point(4, 71)
		Me.TP_SolMissElem.Name = "TP_SolMissElem"
		Me.TP_SolMissElem.Padding = New System.Windows.Forms.Padding(3)
		Me.TP_SolMissElem.Size = New System.Drawing.Size(633, 371)
		Me.TP_SolMissElem.TabIndex = 30
		Me.TP_SolMissElem.Text = "SolMissElem"
		Me.TP_SolMissElem.UseVisualStyleBackColor = True
		'
		'SP_SolMissElem
		'
		Me.SP_SolMissElem.Controls.Add(Me.TableLayoutPanel14)
		Me.SP_SolMissElem.Location = New System.Drawing.Point(3, 3)
		Me.SP_SolMissElem.Name = "SP_SolMissElem"
		Me.SP_SolMissElem.Size = New System.Drawing.Size(627, 365)
		Me.SP_SolMissElem.TabIndex = 0
		'
		'TableLayoutPanel14
		'
		Me.TableLayoutPanel14.ColumnCount = 2
		Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
		Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.TableLayoutPanel14.Controls.Add(Me.Panel21, 1, 2)
		Me.TableLayoutPanel14.Controls.Add(Me.Label61, 1, 1)
		Me.TableLayoutPanel14.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel14.Location = New System.Drawing.Point(0, 0)
		Me.TableLayoutPanel14.Name = "TableLayoutPanel14"
		Me.TableLayoutPanel14.RowCount = 3
		Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
		Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
		Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel14.Size = New System.Drawing.Size(627, 365)
		Me.TableLayoutPanel14.TabIndex = 16
		'
		'Panel21
		'
		Me.Panel21.Controls.Add(Me.PictureBox12)
		Me.Panel21.Controls.Add(Me.PictureBox1)
		Me.Panel21.Controls.Add(Me.Label55)
		Me.Panel21.Controls.Add(Me.Label56)
		Me.Panel21.Controls.Add(Me.Label57)
		Me.Panel21.Controls.Add(Me.Label58)
		Me.Panel21.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel21.Location = New System.Drawing.Point(28, 40)
		Me.Panel21.Margin = New System.Windows.Forms.Padding(0)
		Me.Panel21.Name = "Panel21"
		Me.Panel21.Size = New System.Drawing.Size(599, 325)
		Me.Panel21.TabIndex = 11
		'
		'PictureBox12
		'
		Me.PictureBox12.Image = My.Resources.Resources.Nicht_mit_drucken_Location
		Me.PictureBox12.Location = New System.Drawing.Point(476, 219)
		Me.PictureBox12.Name = "PictureBox12"
		Me.PictureBox12.Size = New System.Drawing.Size(156, 149)
		Me.PictureBox12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.PictureBox12.TabIndex = 9
		Me.PictureBox12.TabStop = False
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = My.Resources.Resources.Font_Location
		Me.PictureBox1.Location = New System.Drawing.Point(513, 86)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(101, 39)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.PictureBox1.TabIndex = 8
		Me.PictureBox1.TabStop = False
		'
		'Label55
		'
		Me.Label55.Location = New System.Drawing.Point(4, 221)
		Me.Label55.Name = "Label55"
		Me.Label55.Size = New System.Drawing.Size(466, 150)
		Me.Label55.TabIndex = 7
		Me.Label55.Text = resources.GetString("Label55.Text")
		'
		'Label56
		'
		Me.Label56.AutoSize = True
		Me.Label56.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label56.Location = New System.Drawing.Point(3, 200)
		Me.Label56.Name = "Label56"
		Me.Label56.Size = New System.Drawing.Size(82, 21)
		Me.Label56.TabIndex = 6
		Me.Label56.Text = "Lösung 2:"
		'
		'Label57
		'
		Me.Label57.Location = New System.Drawing.Point(6, 49)
		Me.Label57.Name = "Label57"
		Me.Label57.Size = New System.Drawing.Size(502, 128)
		Me.Label57.TabIndex = 5
		Me.Label57.Text = resources.GetString("Label57.Text")
		'
		'Label58
		'
		Me.Label58.AutoSize = True
		Me.Label58.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label58.Location = New System.Drawing.Point(5, 28)
		Me.Label58.Name = "Label58"
		Me.Label58.Size = New System.Drawing.Size(82, 21)
		Me.Label58.TabIndex = 4
		Me.Label58.Text = "Lösung 1:"
		'
		'Label61
		'
		Me.Label61.AutoSize = True
		Me.Label61.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label61.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
		Me.Label61.Location = New System.Drawing.Point(31, 15)
		Me.Label61.Name = "Label61"
		Me.Label61.Size = New System.Drawing.Size(241, 21)
		Me.Label61.TabIndex = 12
		Me.Label61.Text = "So können Sie das Problem lösen"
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
		'SetupWindowPrintResultOptimization
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(641, 530)
		Me.Controls.Add(Me.Panel1)
		Me.Name = "SetupWindowPrintResultOptimization"
		Me.Title = ""
		Me.Controls.SetChildIndex(Me.Panel1, 0)
		Me.Panel1.ResumeLayout(False)
		Me.TabControl1.ResumeLayout(False)
		Me.TP_Init.ResumeLayout(False)
		Me.SP_Init.ResumeLayout(False)
		Me.TableLayoutPanel10.ResumeLayout(False)
		Me.TableLayoutPanel10.PerformLayout()
		Me.TableLayoutPanel11.ResumeLayout(False)
		Me.Panel6.ResumeLayout(False)
		Me.TP_MenuInit.ResumeLayout(False)
		Me.SP_MenuInit.ResumeLayout(False)
		Me.TableLayoutPanel7.ResumeLayout(False)
		Me.TableLayoutPanel7.PerformLayout()
		Me.Panel9.ResumeLayout(False)
		Me.Panel9.PerformLayout()
		CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TP_ErrorInit.ResumeLayout(False)
		Me.SP_ErrorInit.ResumeLayout(False)
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.TableLayoutPanel1.PerformLayout()
		Me.TableLayoutPanel2.ResumeLayout(False)
		Me.TableLayoutPanel2.PerformLayout()
		Me.Panel2.ResumeLayout(False)
		Me.TP_BorderMissing.ResumeLayout(False)
		Me.SP_BorderMissing.ResumeLayout(False)
		Me.TableLayoutPanel3.ResumeLayout(False)
		Me.TableLayoutPanel3.PerformLayout()
		Me.TableLayoutPanel4.ResumeLayout(False)
		Me.TableLayoutPanel4.PerformLayout()
		Me.Panel4.ResumeLayout(False)
		Me.TP_SolPrintBorder.ResumeLayout(False)
		Me.SP_SolPrintBorder.ResumeLayout(False)
		Me.TableLayoutPanel5.ResumeLayout(False)
		Me.TableLayoutPanel5.PerformLayout()
		Me.Panel5.ResumeLayout(False)
		Me.Panel5.PerformLayout()
		CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TP_GenNoSolution.ResumeLayout(False)
		Me.SP_GenNoSolution.ResumeLayout(False)
		Me.TableLayoutPanel9.ResumeLayout(False)
		Me.TableLayoutPanel9.PerformLayout()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel8.ResumeLayout(False)
		Me.Panel8.PerformLayout()
		Me.TP_PrintWrong.ResumeLayout(False)
		Me.SP_PrintWrong.ResumeLayout(False)
		Me.TableLayoutPanel15.ResumeLayout(False)
		Me.TableLayoutPanel15.PerformLayout()
		Me.Panel11.ResumeLayout(False)
		Me.TP_SolRot.ResumeLayout(False)
		Me.SP_SolRot.ResumeLayout(False)
		Me.TableLayoutPanel16.ResumeLayout(False)
		Me.TableLayoutPanel16.PerformLayout()
		Me.Panel12.ResumeLayout(False)
		Me.Panel12.PerformLayout()
		CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TP_NoPrint.ResumeLayout(False)
		Me.SP_NoPrint.ResumeLayout(False)
		Me.TableLayoutPanel17.ResumeLayout(False)
		Me.TableLayoutPanel17.PerformLayout()
		Me.Panel14.ResumeLayout(False)
		Me.Panel14.PerformLayout()
		Me.TP_NoPrint2.ResumeLayout(False)
		Me.SP_NoPrint2.ResumeLayout(False)
		Me.TableLayoutPanel18.ResumeLayout(False)
		Me.TableLayoutPanel18.PerformLayout()
		Me.Panel17.ResumeLayout(False)
		Me.Panel17.PerformLayout()
		Me.TP_KalibrationTopLeft.ResumeLayout(False)
		Me.SP_KalibrationTopLeft.ResumeLayout(False)
		Me.TableLayoutPanel19.ResumeLayout(False)
		Me.TableLayoutPanel19.PerformLayout()
		Me.Panel18.ResumeLayout(False)
		Me.TP_KalibrationTopRight.ResumeLayout(False)
		Me.SP_KalibrationTopRight.ResumeLayout(False)
		Me.TableLayoutPanel20.ResumeLayout(False)
		Me.TableLayoutPanel20.PerformLayout()
		Me.Panel15.ResumeLayout(False)
		Me.TP_KalibrationBottom.ResumeLayout(False)
		Me.SP_KalibrationBottom.ResumeLayout(False)
		Me.TableLayoutPanel21.ResumeLayout(False)
		Me.TableLayoutPanel21.PerformLayout()
		Me.Panel16.ResumeLayout(False)
		Me.TP_KalibrationFinished.ResumeLayout(False)
		Me.SP_KalibrationFinished.ResumeLayout(False)
		Me.P_AdjustShouldPos.ResumeLayout(False)
		Me.P_AdjustShouldPos.PerformLayout()
		CType(Me.PB_InfoAdjustShouldPos, System.ComponentModel.ISupportInitialize).EndInit()
		Me.P_SuccessfullCalibration.ResumeLayout(False)
		Me.P_SuccessfullCalibration.PerformLayout()
		CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
		Me.P_NoChangesInAdjustment.ResumeLayout(False)
		Me.P_NoChangesInAdjustment.PerformLayout()
		Me.P_MatrixCalculationError.ResumeLayout(False)
		Me.P_MatrixCalculationError.PerformLayout()
		CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
		Me.P_NoCalibrationPossible.ResumeLayout(False)
		Me.P_NoCalibrationPossible.PerformLayout()
		CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TP_GenCauseFound.ResumeLayout(False)
		Me.SP_GenCauseFound.ResumeLayout(False)
		Me.TableLayoutPanel22.ResumeLayout(False)
		Me.TableLayoutPanel22.PerformLayout()
		Me.Panel19.ResumeLayout(False)
		CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TP_PaperFormat.ResumeLayout(False)
		Me.SP_PaperFormat.ResumeLayout(False)
		Me.TableLayoutPanel23.ResumeLayout(False)
		Me.TableLayoutPanel23.PerformLayout()
		Me.Panel20.ResumeLayout(False)
		Me.TP_SolCheckFitToPage.ResumeLayout(False)
		Me.SP_SolCheckFitToPage.ResumeLayout(False)
		Me.TableLayoutPanel6.ResumeLayout(False)
		Me.TableLayoutPanel6.PerformLayout()
		Me.Panel7.ResumeLayout(False)
		Me.Panel7.PerformLayout()
		CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TP_ResetCalibration.ResumeLayout(False)
		Me.SP_ResetCalibration.ResumeLayout(False)
		Me.TableLayoutPanel8.ResumeLayout(False)
		Me.TableLayoutPanel8.PerformLayout()
		Me.TableLayoutPanel12.ResumeLayout(False)
		Me.TableLayoutPanel12.PerformLayout()
		Me.Panel10.ResumeLayout(False)
		Me.TP_CalibrationInitialization.ResumeLayout(False)
		Me.SP_CalibrationInitialization.ResumeLayout(False)
		Me.TableLayoutPanel13.ResumeLayout(False)
		Me.TableLayoutPanel13.PerformLayout()
		Me.Panel13.ResumeLayout(False)
		Me.Panel13.PerformLayout()
		Me.TP_SolMissElem.ResumeLayout(False)
		Me.SP_SolMissElem.ResumeLayout(False)
		Me.TableLayoutPanel14.ResumeLayout(False)
		Me.TableLayoutPanel14.PerformLayout()
		Me.Panel21.ResumeLayout(False)
		Me.Panel21.PerformLayout()
		CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
