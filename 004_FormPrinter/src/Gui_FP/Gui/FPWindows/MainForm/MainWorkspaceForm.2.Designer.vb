Namespace Gui_FP.Gui.FPWindows.MainForm
Partial Public NotInheritable Class MainWorkspaceForm
    Inherits Form
    Implements IDataConnectMappingTab

#Region "Vom Windows Form Designer generierter Code"

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWorkspaceForm))
        Me.MS_MainMenu = New System.Windows.Forms.MenuStrip()
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_NewPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_SepNewPage = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_NewFormular = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Save = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Exports = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_ExportToImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_ExportToPDF = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_ResetContent = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Print = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_PrintingOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_SerialPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.BearbeitenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Cut = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Duplicate = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_EditFormular = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_SelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Launcher = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_DataConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Datenbankanbindung = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Zoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_PrintResultOptimization = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Options = New System.Windows.Forms.ToolStripMenuItem()
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Druckprobleme_beheben = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Support = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Updates = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_ActivateLicense = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_BuyLicense = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Info = New System.Windows.Forms.ToolStripMenuItem()
        Me.SC_Pages_Workspace = New System.Windows.Forms.SplitContainer()
        Me.AWS_Main = New AppWorkspace.AppWorkspace()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_TextBearbeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Checked = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Seperator = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Formular_Bearbeiten_Context = New System.Windows.Forms.ToolStripMenuItem()
        Me.TT_Info = New System.Windows.Forms.ToolTip(Me.components)
        Me.RMB_Font = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_ForeColor = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.CB_SkipForPrintAndExport = New System.Windows.Forms.CheckBox()
        Me.CB_NeedContent = New System.Windows.Forms.CheckBox()
        Me.CB_MaxLength = New System.Windows.Forms.CheckBox()
        Me.RMB_SuggestedValues = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.PB_DTP_info = New System.Windows.Forms.PictureBox()
        Me.LL_AutoRecognitionFont = New System.Windows.Forms.LinkLabel()
        Me.RMB_AutoRecognition = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_PrintOptions = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_Formularschablone = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_Format = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.LL_DC_EditOrginCell = New System.Windows.Forms.LinkLabel()
        Me.PB_Datensatz_Info = New System.Windows.Forms.PictureBox()
        Me.TT_simple = New System.Windows.Forms.ToolTip(Me.components)
        Me.L_RulerX = New System.Windows.Forms.Label()
        Me.L_RulerY = New System.Windows.Forms.Label()
        Me.L_RulerWidth = New System.Windows.Forms.Label()
        Me.L_RulerHeight = New System.Windows.Forms.Label()
        Me.l_Zoom = New System.Windows.Forms.Label()
        Me.B_AutoAdjustZoom = New System.Windows.Forms.Button()
        Me.RMB_AlignRight = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_AlignCenter = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_AlignLeft = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_RotateLeft = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_RotateRight = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.PB_Close = New System.Windows.Forms.PictureBox()
        Me.PB_DataConnectSetupMoveBack = New System.Windows.Forms.PictureBox()
        Me.B_DatabaseNewRecord = New System.Windows.Forms.Button()
        Me.B_DatabaseSave = New System.Windows.Forms.Button()
        Me.B_DatabaseSearch = New System.Windows.Forms.Button()
        Me.CMS_PictureSlider = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_PS_Ausschneiden = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_PS_Kopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_PS_Einfügen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_PS_Seperator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_PS_Formularschablone_ändern = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_PS_Seperator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_PS_neueSeite = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_PS_löschen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSB_new = New System.Windows.Forms.ToolStripSplitButton()
        Me.TSB_NewPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSB_NewFormular = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSB_Open = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Save = New System.Windows.Forms.ToolStripButton()
        Me.TSB_ResetContent = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Print = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.TSB_Cut = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Copy = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Paste = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSB_EditFormular = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSB_Font = New System.Windows.Forms.ToolStripButton()
        Me.TSB_ForeColor = New System.Windows.Forms.ToolStripButton()
        Me.TS_MainStrip = New System.Windows.Forms.ToolStrip()
        Me.TSB_Undo = New UndoRedo.Controls.ToolStripUndoRedoButton()
        Me.TSB_Redo = New UndoRedo.Controls.ToolStripUndoRedoButton()
        Me.CMS_DC_Options = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_DCD_Refresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_DCD_Neu = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_DCD_Duplicate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_DCD_Rename = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_DCD_Move = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_DCD_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.P_LeftBar = New System.Windows.Forms.Panel()
        Me.PGH_LeftBar = New FormPrinter.Gui_FP.Gui.Controls.PanelGroupHelper()
        Me.P_EditFormular = New System.Windows.Forms.Panel()
        Me.GP_ElementProperties = New FormPrinter.Gui_FP.Gui.Controls.GroupPanel()
        Me.FLP_ElementProperties = New System.Windows.Forms.FlowLayoutPanel()
        Me.P_TextAlign = New System.Windows.Forms.Panel()
        Me.FLP_Ausrichtung = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PB_Spacer = New System.Windows.Forms.PictureBox()
        Me.FLP_MaxLength = New System.Windows.Forms.FlowLayoutPanel()
        Me.L_MaxCharCount = New System.Windows.Forms.Label()
        Me.NUP_Zeichenbegrenzung = New System.Windows.Forms.NumericUpDown()
        Me.PB_Spacer2 = New System.Windows.Forms.PictureBox()
        Me.FLP_Format = New System.Windows.Forms.FlowLayoutPanel()
        Me.L_DTP_Format_Label = New System.Windows.Forms.Label()
        Me.TB_DTP_Format = New System.Windows.Forms.TextBox()
        Me.L_NoAtrAvailable = New System.Windows.Forms.Label()
        Me.PB_EPBlende = New System.Windows.Forms.PictureBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GP_NewElementAutoDetection = New FormPrinter.Gui_FP.Gui.Controls.GroupPanel()
        Me.P_AutoRecognition = New System.Windows.Forms.Panel()
        Me.PB_LicenseAutoRecognition = New System.Windows.Forms.PictureBox()
        Me.RMB_SeperatorTool = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_CursorTool = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_MergeTool = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.LB_newElement = New System.Windows.Forms.ListBox()
        Me.GP_FormularProperties = New FormPrinter.Gui_FP.Gui.Controls.GroupPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.P_DataConnect = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CB_DC_TitelColumn = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.B_DC_Abbrechen = New System.Windows.Forms.Button()
        Me.B_DC_FertigStellen = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LS_LeftBarShadow = New FormPrinter.Gui_FP.Gui.Controls.LeftShadow()
        Me.TT_InfoForList = New System.Windows.Forms.ToolTip(Me.components)
        Me.CMS_DB_Options = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_DB_DeleteRecord = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSS_TopShadow = New AppWorkspace.TopShadowStrip()
        Me.CSS_BottomInfoLine = New AppWorkspace.AdditionalControls.CustomStatusStrip()
        Me.FLP_RulerInfos = New System.Windows.Forms.FlowLayoutPanel()
        Me.P_WrapSpacer = New System.Windows.Forms.Panel()
        Me.ZC_Zoom = New AppWorkspace.AdditionalControls.ZoomControl()
        Me.SP_Database = New FormPrinter.Gui_FP.Gui.Controls.StylePanel()
        Me.B_DatensatzMoreManipulations = New System.Windows.Forms.Button()
        Me.SP_DataConnect = New FormPrinter.Gui_FP.Gui.Controls.StylePanel()
        Me.B_DatensatzManipulation = New System.Windows.Forms.Button()
        Me.ECB_Datensatz = New FormPrinter.Gui_FP.Gui.Controls.ExtendedComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MS_MainMenu.SuspendLayout()
        CType(Me.SC_Pages_Workspace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SC_Pages_Workspace.Panel2.SuspendLayout()
        Me.SC_Pages_Workspace.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PB_DTP_info, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Datensatz_Info, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_DataConnectSetupMoveBack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMS_PictureSlider.SuspendLayout()
        Me.TS_MainStrip.SuspendLayout()
        Me.CMS_DC_Options.SuspendLayout()
        Me.P_LeftBar.SuspendLayout()
        Me.PGH_LeftBar.SuspendLayout()
        Me.P_EditFormular.SuspendLayout()
        Me.GP_ElementProperties.SuspendLayout()
        Me.FLP_ElementProperties.SuspendLayout()
        Me.P_TextAlign.SuspendLayout()
        Me.FLP_Ausrichtung.SuspendLayout()
        CType(Me.PB_Spacer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FLP_MaxLength.SuspendLayout()
        CType(Me.NUP_Zeichenbegrenzung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Spacer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FLP_Format.SuspendLayout()
        CType(Me.PB_EPBlende, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GP_NewElementAutoDetection.SuspendLayout()
        Me.P_AutoRecognition.SuspendLayout()
        CType(Me.PB_LicenseAutoRecognition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GP_FormularProperties.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.P_DataConnect.SuspendLayout()
        Me.CMS_DB_Options.SuspendLayout()
        Me.CSS_BottomInfoLine.SuspendLayout()
        Me.FLP_RulerInfos.SuspendLayout()
        Me.SP_Database.SuspendLayout()
        Me.SP_DataConnect.SuspendLayout()
        Me.SuspendLayout()
        '
        'MS_MainMenu
        '
        Me.MS_MainMenu.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MS_MainMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MS_MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiToolStripMenuItem, Me.BearbeitenToolStripMenuItem, Me.ExtrasToolStripMenuItem, Me.HilfeToolStripMenuItem})
        Me.MS_MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MS_MainMenu.Name = "MS_MainMenu"
        Me.MS_MainMenu.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MS_MainMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MS_MainMenu.Size = New System.Drawing.Size(887, 25)
        Me.MS_MainMenu.TabIndex = 0
        Me.MS_MainMenu.Text = "MenuStrip1"
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_NewPage, Me.TSM_SepNewPage, Me.TSM_NewFormular, Me.TSM_Open, Me.toolStripSeparator2, Me.TSM_Save, Me.TSM_SaveAs, Me.TSM_Exports, Me.toolStripSeparator3, Me.TSM_ResetContent, Me.ToolStripMenuItem2, Me.TSM_Print, Me.TSM_PrintingOptions, Me.TSM_SerialPrint, Me.toolStripSeparator4, Me.TSM_Exit})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(50, 21)
        Me.DateiToolStripMenuItem.Text = "&Datei"
        '
        'TSM_NewPage
        '
        Me.TSM_NewPage.Enabled = False
        Me.TSM_NewPage.Image = Global.FormPrinter.My.Resources.Resources.NewFile_16x
        Me.TSM_NewPage.Name = "TSM_NewPage"
        Me.TSM_NewPage.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.TSM_NewPage.Size = New System.Drawing.Size(320, 26)
        Me.TSM_NewPage.Text = "Seite &hinzufügen..."
        '
        'TSM_SepNewPage
        '
        Me.TSM_SepNewPage.Name = "TSM_SepNewPage"
        Me.TSM_SepNewPage.Size = New System.Drawing.Size(317, 6)
        '
        'TSM_NewFormular
        '
        Me.TSM_NewFormular.Image = Global.FormPrinter.My.Resources.Resources.Formular_neuHS
        Me.TSM_NewFormular.Name = "TSM_NewFormular"
        Me.TSM_NewFormular.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.TSM_NewFormular.Size = New System.Drawing.Size(320, 26)
        Me.TSM_NewFormular.Text = "neues &Formular..."
        '
        'TSM_Open
        '
        Me.TSM_Open.Image = Global.FormPrinter.My.Resources.Resources.OpenFolder_16x
        Me.TSM_Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSM_Open.Name = "TSM_Open"
        Me.TSM_Open.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.TSM_Open.Size = New System.Drawing.Size(320, 26)
        Me.TSM_Open.Text = "Ö&ffnen..."
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(317, 6)
        '
        'TSM_Save
        '
        Me.TSM_Save.Enabled = False
        Me.TSM_Save.Image = Global.FormPrinter.My.Resources.Resources.Save_16x
        Me.TSM_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSM_Save.Name = "TSM_Save"
        Me.TSM_Save.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.TSM_Save.Size = New System.Drawing.Size(320, 26)
        Me.TSM_Save.Text = "&Speichern"
        '
        'TSM_SaveAs
        '
        Me.TSM_SaveAs.Enabled = False
        Me.TSM_SaveAs.Name = "TSM_SaveAs"
        Me.TSM_SaveAs.Size = New System.Drawing.Size(320, 26)
        Me.TSM_SaveAs.Text = "Speichern &unter..."
        '
        'TSM_Exports
        '
        Me.TSM_Exports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_ExportToImage, Me.TSM_ExportToPDF})
        Me.TSM_Exports.Enabled = False
        Me.TSM_Exports.Name = "TSM_Exports"
        Me.TSM_Exports.Size = New System.Drawing.Size(320, 26)
        Me.TSM_Exports.Text = "E&xport"
        '
        'TSM_ExportToImage
        '
        Me.TSM_ExportToImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.TSM_ExportToImage.Name = "TSM_ExportToImage"
        Me.TSM_ExportToImage.Size = New System.Drawing.Size(262, 22)
        Me.TSM_ExportToImage.Text = "als Bild..."
        '
        'TSM_ExportToPDF
        '
        Me.TSM_ExportToPDF.Name = "TSM_ExportToPDF"
        Me.TSM_ExportToPDF.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.TSM_ExportToPDF.Size = New System.Drawing.Size(262, 22)
        Me.TSM_ExportToPDF.Text = "als Pdf..."
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(317, 6)
        '
        'TSM_ResetContent
        '
        Me.TSM_ResetContent.Enabled = False
        Me.TSM_ResetContent.Image = Global.FormPrinter.My.Resources.Resources.Formular_Reset
        Me.TSM_ResetContent.Name = "TSM_ResetContent"
        Me.TSM_ResetContent.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.TSM_ResetContent.Size = New System.Drawing.Size(320, 26)
        Me.TSM_ResetContent.Text = "Inhalt &zurücksetzen"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(317, 6)
        '
        'TSM_Print
        '
        Me.TSM_Print.Enabled = False
        Me.TSM_Print.Image = Global.FormPrinter.My.Resources.Resources.Print_16x
        Me.TSM_Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSM_Print.Name = "TSM_Print"
        Me.TSM_Print.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.TSM_Print.Size = New System.Drawing.Size(320, 26)
        Me.TSM_Print.Text = "&Drucken..."
        '
        'TSM_PrintingOptions
        '
        Me.TSM_PrintingOptions.Enabled = False
        Me.TSM_PrintingOptions.Image = Global.FormPrinter.My.Resources.Resources.Printersettings
        Me.TSM_PrintingOptions.Name = "TSM_PrintingOptions"
        Me.TSM_PrintingOptions.Size = New System.Drawing.Size(320, 26)
        Me.TSM_PrintingOptions.Text = "Druck&optionen..."
        '
        'TSM_SerialPrint
        '
        Me.TSM_SerialPrint.Enabled = False
        Me.TSM_SerialPrint.Name = "TSM_SerialPrint"
        Me.TSM_SerialPrint.Size = New System.Drawing.Size(320, 26)
        Me.TSM_SerialPrint.Text = "Seri&endruck..."
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        Me.toolStripSeparator4.Size = New System.Drawing.Size(317, 6)
        '
        'TSM_Exit
        '
        Me.TSM_Exit.Name = "TSM_Exit"
        Me.TSM_Exit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.TSM_Exit.Size = New System.Drawing.Size(320, 26)
        Me.TSM_Exit.Text = "&Beenden"
        '
        'BearbeitenToolStripMenuItem
        '
        Me.BearbeitenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_Undo, Me.TSM_Redo, Me.toolStripSeparator5, Me.TSM_Cut, Me.TSM_Copy, Me.TSM_Paste, Me.TSM_Duplicate, Me.TSM_Delete, Me.ToolStripMenuItem1, Me.TSM_EditFormular, Me.toolStripSeparator6, Me.TSM_SelectAll})
        Me.BearbeitenToolStripMenuItem.Name = "BearbeitenToolStripMenuItem"
        Me.BearbeitenToolStripMenuItem.Size = New System.Drawing.Size(82, 21)
        Me.BearbeitenToolStripMenuItem.Text = "&Bearbeiten"
        '
        'TSM_Undo
        '
        Me.TSM_Undo.Enabled = False
        Me.TSM_Undo.Image = Global.FormPrinter.My.Resources.Resources.Undo_16x
        Me.TSM_Undo.Name = "TSM_Undo"
        Me.TSM_Undo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.TSM_Undo.Size = New System.Drawing.Size(247, 26)
        Me.TSM_Undo.Text = "&Rückgängig"
        '
        'TSM_Redo
        '
        Me.TSM_Redo.Enabled = False
        Me.TSM_Redo.Image = Global.FormPrinter.My.Resources.Resources.Redo_16x
        Me.TSM_Redo.Name = "TSM_Redo"
        Me.TSM_Redo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.TSM_Redo.Size = New System.Drawing.Size(247, 26)
        Me.TSM_Redo.Text = "Wiede&rholen"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(244, 6)
        '
        'TSM_Cut
        '
        Me.TSM_Cut.Enabled = False
        Me.TSM_Cut.Image = Global.FormPrinter.My.Resources.Resources.Cut_16x
        Me.TSM_Cut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSM_Cut.Name = "TSM_Cut"
        Me.TSM_Cut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.TSM_Cut.Size = New System.Drawing.Size(247, 26)
        Me.TSM_Cut.Text = "&Ausschneiden"
        '
        'TSM_Copy
        '
        Me.TSM_Copy.Enabled = False
        Me.TSM_Copy.Image = Global.FormPrinter.My.Resources.Resources.Copy_16x
        Me.TSM_Copy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSM_Copy.Name = "TSM_Copy"
        Me.TSM_Copy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.TSM_Copy.Size = New System.Drawing.Size(247, 26)
        Me.TSM_Copy.Text = "&Kopieren"
        '
        'TSM_Paste
        '
        Me.TSM_Paste.Enabled = False
        Me.TSM_Paste.Image = Global.FormPrinter.My.Resources.Resources.Paste_16x
        Me.TSM_Paste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSM_Paste.Name = "TSM_Paste"
        Me.TSM_Paste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.TSM_Paste.Size = New System.Drawing.Size(247, 26)
        Me.TSM_Paste.Text = "&Einfügen"
        '
        'TSM_Duplicate
        '
        Me.TSM_Duplicate.Name = "TSM_Duplicate"
        Me.TSM_Duplicate.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.TSM_Duplicate.Size = New System.Drawing.Size(247, 26)
        Me.TSM_Duplicate.Text = "Duplizieren"
        Me.TSM_Duplicate.Visible = False
        '
        'TSM_Delete
        '
        Me.TSM_Delete.Enabled = False
        Me.TSM_Delete.Image = Global.FormPrinter.My.Resources.Resources.DeleteHS
        Me.TSM_Delete.Name = "TSM_Delete"
        Me.TSM_Delete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.TSM_Delete.Size = New System.Drawing.Size(247, 26)
        Me.TSM_Delete.Text = "&Löschen"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(244, 6)
        '
        'TSM_EditFormular
        '
        Me.TSM_EditFormular.CheckOnClick = True
        Me.TSM_EditFormular.Enabled = False
        Me.TSM_EditFormular.Image = Global.FormPrinter.My.Resources.Resources.Formular_Bearbeiten
        Me.TSM_EditFormular.Name = "TSM_EditFormular"
        Me.TSM_EditFormular.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.TSM_EditFormular.Size = New System.Drawing.Size(247, 26)
        Me.TSM_EditFormular.Text = "Formular &bearbeiten"
        Me.TSM_EditFormular.ToolTipText = "Formular bearbeiten"
        '
        'toolStripSeparator6
        '
        Me.toolStripSeparator6.Name = "toolStripSeparator6"
        Me.toolStripSeparator6.Size = New System.Drawing.Size(244, 6)
        '
        'TSM_SelectAll
        '
        Me.TSM_SelectAll.Enabled = False
        Me.TSM_SelectAll.Name = "TSM_SelectAll"
        Me.TSM_SelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.TSM_SelectAll.Size = New System.Drawing.Size(247, 26)
        Me.TSM_SelectAll.Text = "&Alle auswählen"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_Launcher, Me.ToolStripMenuItem6, Me.TSM_DataConnect, Me.TSM_Datenbankanbindung, Me.TSM_Zoom, Me.ToolStripMenuItem7, Me.TSM_PrintResultOptimization, Me.TSM_Options})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(55, 21)
        Me.ExtrasToolStripMenuItem.Text = "&Extras"
        '
        'TSM_Launcher
        '
        Me.TSM_Launcher.Name = "TSM_Launcher"
        Me.TSM_Launcher.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.TSM_Launcher.Size = New System.Drawing.Size(220, 26)
        Me.TSM_Launcher.Text = "&Startbildschirm"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(217, 6)
        '
        'TSM_DataConnect
        '
        Me.TSM_DataConnect.Enabled = False
        Me.TSM_DataConnect.Name = "TSM_DataConnect"
        Me.TSM_DataConnect.Size = New System.Drawing.Size(220, 26)
        Me.TSM_DataConnect.Text = "Data&Connect..."
        '
        'TSM_Datenbankanbindung
        '
        Me.TSM_Datenbankanbindung.Enabled = False
        Me.TSM_Datenbankanbindung.Name = "TSM_Datenbankanbindung"
        Me.TSM_Datenbankanbindung.Size = New System.Drawing.Size(220, 26)
        Me.TSM_Datenbankanbindung.Text = "Datenbank-Anbindung"
        Me.TSM_Datenbankanbindung.Visible = False
        '
        'TSM_Zoom
        '
        Me.TSM_Zoom.Image = Global.FormPrinter.My.Resources.Resources.Zoom_16x
        Me.TSM_Zoom.Name = "TSM_Zoom"
        Me.TSM_Zoom.Size = New System.Drawing.Size(220, 26)
        Me.TSM_Zoom.Text = "Zoom..."
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(217, 6)
        '
        'TSM_PrintResultOptimization
        '
        Me.TSM_PrintResultOptimization.Name = "TSM_PrintResultOptimization"
        Me.TSM_PrintResultOptimization.Size = New System.Drawing.Size(220, 26)
        Me.TSM_PrintResultOptimization.Text = "Druck optimieren..."
        '
        'TSM_Options
        '
        Me.TSM_Options.Name = "TSM_Options"
        Me.TSM_Options.Size = New System.Drawing.Size(220, 26)
        Me.TSM_Options.Text = "&Optionen..."
        '
        'HilfeToolStripMenuItem
        '
        Me.HilfeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_Help, Me.TSM_Druckprobleme_beheben, Me.TSM_Support, Me.ToolStripMenuItem4, Me.TSM_Updates, Me.ToolStripMenuItem5, Me.TSM_ActivateLicense, Me.TSM_BuyLicense, Me.ToolStripMenuItem3, Me.TSM_Info})
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        Me.HilfeToolStripMenuItem.Size = New System.Drawing.Size(46, 21)
        Me.HilfeToolStripMenuItem.Text = "&Hilfe"
        '
        'TSM_Help
        '
        Me.TSM_Help.Image = Global.FormPrinter.My.Resources.Resources.StatusHelp_16x
        Me.TSM_Help.Name = "TSM_Help"
        Me.TSM_Help.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.TSM_Help.Size = New System.Drawing.Size(244, 26)
        Me.TSM_Help.Text = "&Hilfe"
        '
        'TSM_Druckprobleme_beheben
        '
        Me.TSM_Druckprobleme_beheben.Name = "TSM_Druckprobleme_beheben"
        Me.TSM_Druckprobleme_beheben.Size = New System.Drawing.Size(244, 26)
        Me.TSM_Druckprobleme_beheben.Text = "&Druckprobleme beheben"
        '
        'TSM_Support
        '
        Me.TSM_Support.Name = "TSM_Support"
        Me.TSM_Support.Size = New System.Drawing.Size(244, 26)
        Me.TSM_Support.Text = "Support-Webseite &besuchen"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(241, 6)
        '
        'TSM_Updates
        '
        Me.TSM_Updates.Name = "TSM_Updates"
        Me.TSM_Updates.Size = New System.Drawing.Size(244, 26)
        Me.TSM_Updates.Text = "Nach &Updates suchen..."
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(241, 6)
        '
        'TSM_ActivateLicense
        '
        Me.TSM_ActivateLicense.Name = "TSM_ActivateLicense"
        Me.TSM_ActivateLicense.Size = New System.Drawing.Size(244, 26)
        Me.TSM_ActivateLicense.Text = "Lizenz aktivieren"
        '
        'TSM_BuyLicense
        '
        Me.TSM_BuyLicense.Name = "TSM_BuyLicense"
        Me.TSM_BuyLicense.Size = New System.Drawing.Size(244, 26)
        Me.TSM_BuyLicense.Text = "Lizenz kaufen"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(241, 6)
        '
        'TSM_Info
        '
        Me.TSM_Info.Name = "TSM_Info"
        Me.TSM_Info.Size = New System.Drawing.Size(244, 26)
        Me.TSM_Info.Text = "Inf&o"
        '
        'SC_Pages_Workspace
        '
        Me.SC_Pages_Workspace.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.SC_Pages_Workspace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SC_Pages_Workspace.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SC_Pages_Workspace.Location = New System.Drawing.Point(206, 54)
        Me.SC_Pages_Workspace.Name = "SC_Pages_Workspace"
        '
        'SC_Pages_Workspace.Panel1
        '
        Me.SC_Pages_Workspace.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.SC_Pages_Workspace.Panel1MinSize = 0
        '
        'SC_Pages_Workspace.Panel2
        '
        Me.SC_Pages_Workspace.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.SC_Pages_Workspace.Panel2.Controls.Add(Me.AWS_Main)
        Me.SC_Pages_Workspace.Size = New System.Drawing.Size(681, 646)
        Me.SC_Pages_Workspace.SplitterDistance = 140
        Me.SC_Pages_Workspace.SplitterWidth = 5
        Me.SC_Pages_Workspace.TabIndex = 0
        '
        'AWS_Main
        '
        Me.AWS_Main.AutoScrollMinSize = New System.Drawing.Size(536, 0)
        Me.AWS_Main.ClipboardObjectEnable = False
        Me.AWS_Main.CollisionBehavior = AppWorkspace.AppWorkspace.CollisionBehaviors.LeaveCanvas
        Me.AWS_Main.Cursor = System.Windows.Forms.Cursors.Default
        Me.AWS_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AWS_Main.ImportantCursor = System.Windows.Forms.Cursors.Default
        Me.AWS_Main.Location = New System.Drawing.Point(0, 0)
        Me.AWS_Main.LogicScaleFactor = 1.0!
        Me.AWS_Main.Name = "AWS_Main"
        Me.AWS_Main.RubberBandModus = AppWorkspace.AppWorkspace.RubberBandModie.Intersect
        Me.AWS_Main.SelectedPage = Nothing
        Me.AWS_Main.SelectedPageIndex = -1
        Me.AWS_Main.ShowRubberband = False
        Me.AWS_Main.Size = New System.Drawing.Size(536, 646)
        Me.AWS_Main.TabIndex = 0
        Me.AWS_Main.Text = "AppWorkspace1"
        Me.AWS_Main.ViewPointScaled = New System.Drawing.Point(0, 0)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_TextBearbeiten, Me.TSM_Checked, Me.TSM_Seperator, Me.TSM_Formular_Bearbeiten_Context})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(229, 88)
        '
        'TSM_TextBearbeiten
        '
        Me.TSM_TextBearbeiten.Name = "TSM_TextBearbeiten"
        Me.TSM_TextBearbeiten.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.TSM_TextBearbeiten.Size = New System.Drawing.Size(228, 26)
        Me.TSM_TextBearbeiten.Text = "Text &bearbeiten"
        '
        'TSM_Checked
        '
        Me.TSM_Checked.Name = "TSM_Checked"
        Me.TSM_Checked.Size = New System.Drawing.Size(228, 26)
        Me.TSM_Checked.Text = "&angehakt"
        '
        'TSM_Seperator
        '
        Me.TSM_Seperator.Name = "TSM_Seperator"
        Me.TSM_Seperator.Size = New System.Drawing.Size(225, 6)
        '
        'TSM_Formular_Bearbeiten_Context
        '
        Me.TSM_Formular_Bearbeiten_Context.CheckOnClick = True
        Me.TSM_Formular_Bearbeiten_Context.Image = Global.FormPrinter.My.Resources.Resources.Formular_Bearbeiten
        Me.TSM_Formular_Bearbeiten_Context.Name = "TSM_Formular_Bearbeiten_Context"
        Me.TSM_Formular_Bearbeiten_Context.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.TSM_Formular_Bearbeiten_Context.Size = New System.Drawing.Size(228, 26)
        Me.TSM_Formular_Bearbeiten_Context.Text = "Formular &bearbeiten"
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
        'RMB_Font
        '
        Me.RMB_Font.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_Font.BackColor = System.Drawing.Color.Transparent
        Me.RMB_Font.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_Font.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_Font.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_Font.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_Font.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_Font.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_Font.FadingSpeed = 0
        Me.RMB_Font.FlatAppearance.BorderSize = 0
        Me.RMB_Font.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_Font.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_Font.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_Font.Image = Global.FormPrinter.My.Resources.Resources.Font_16x
        Me.RMB_Font.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Left
        Me.RMB_Font.ImageOffset = New System.Drawing.Point(3, 0)
        Me.RMB_Font.IsPressed = False
        Me.RMB_Font.KeepPress = False
        Me.RMB_Font.Location = New System.Drawing.Point(10, 3)
        Me.RMB_Font.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.RMB_Font.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_Font.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_Font.Name = "RMB_Font"
        Me.RMB_Font.Radius = 0.1!
        Me.RMB_Font.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_Font.Size = New System.Drawing.Size(101, 25)
        Me.RMB_Font.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_Font.SplitDistance = 0
        Me.RMB_Font.TabIndex = 0
        Me.RMB_Font.Text = "Schrift"
        Me.RMB_Font.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_Font.Title = ""
        Me.TT_Info.SetToolTip(Me.RMB_Font, "Schrift der ausgewählten Elemente ändern" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "TIPP: um die Schrift in mehreren Elementen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "auf einmal zu ändern, wählen Sie diese bei" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "gedruckter Strg-Taste gleichzeit" &
        "ig aus.")
        Me.RMB_Font.UseVisualStyleBackColor = False
        '
        'RMB_ForeColor
        '
        Me.RMB_ForeColor.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_ForeColor.BackColor = System.Drawing.Color.Transparent
        Me.RMB_ForeColor.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_ForeColor.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_ForeColor.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_ForeColor.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_ForeColor.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_ForeColor.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_ForeColor.FadingSpeed = 0
        Me.RMB_ForeColor.FlatAppearance.BorderSize = 0
        Me.RMB_ForeColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_ForeColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_ForeColor.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_ForeColor.Image = Global.FormPrinter.My.Resources.Resources.FontColor_16x_Colorized
        Me.RMB_ForeColor.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Left
        Me.RMB_ForeColor.ImageOffset = New System.Drawing.Point(3, 0)
        Me.RMB_ForeColor.IsPressed = False
        Me.RMB_ForeColor.KeepPress = False
        Me.RMB_ForeColor.Location = New System.Drawing.Point(10, 28)
        Me.RMB_ForeColor.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.RMB_ForeColor.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_ForeColor.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_ForeColor.Name = "RMB_ForeColor"
        Me.RMB_ForeColor.Radius = 0.1!
        Me.RMB_ForeColor.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_ForeColor.Size = New System.Drawing.Size(101, 25)
        Me.RMB_ForeColor.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_ForeColor.SplitDistance = 0
        Me.RMB_ForeColor.TabIndex = 1
        Me.RMB_ForeColor.Text = "Schriftfarbe"
        Me.RMB_ForeColor.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_ForeColor.Title = ""
        Me.TT_Info.SetToolTip(Me.RMB_ForeColor, "Schriftfarbe der ausgewählten Elemente ändern")
        Me.RMB_ForeColor.UseVisualStyleBackColor = False
        '
        'CB_SkipForPrintAndExport
        '
        Me.CB_SkipForPrintAndExport.AutoSize = True
        Me.CB_SkipForPrintAndExport.Location = New System.Drawing.Point(10, 133)
        Me.CB_SkipForPrintAndExport.Margin = New System.Windows.Forms.Padding(10, 0, 3, 2)
        Me.CB_SkipForPrintAndExport.Name = "CB_SkipForPrintAndExport"
        Me.CB_SkipForPrintAndExport.Size = New System.Drawing.Size(118, 19)
        Me.CB_SkipForPrintAndExport.TabIndex = 39
        Me.CB_SkipForPrintAndExport.Text = "Nicht mitdrucken"
        Me.TT_Info.SetToolTip(Me.CB_SkipForPrintAndExport, resources.GetString("CB_SkipForPrintAndExport.ToolTip"))
        Me.CB_SkipForPrintAndExport.UseVisualStyleBackColor = True
        '
        'CB_NeedContent
        '
        Me.CB_NeedContent.AutoSize = True
        Me.CB_NeedContent.Location = New System.Drawing.Point(10, 154)
        Me.CB_NeedContent.Margin = New System.Windows.Forms.Padding(10, 0, 3, 2)
        Me.CB_NeedContent.Name = "CB_NeedContent"
        Me.CB_NeedContent.Size = New System.Drawing.Size(132, 19)
        Me.CB_NeedContent.TabIndex = 14
        Me.CB_NeedContent.Text = "Vor Druck ausfüllen"
        Me.TT_Info.SetToolTip(Me.CB_NeedContent, "Aktivieren Sie diese Option, wenn gewarnt werden soll," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "falls die TextBox beim Drucken leer ist." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "So können wichtige Fel" &
        "der nicht mehr vergessen werden.")
        Me.CB_NeedContent.UseVisualStyleBackColor = True
        '
        'CB_MaxLength
        '
        Me.CB_MaxLength.AutoSize = True
        Me.CB_MaxLength.BackColor = System.Drawing.Color.Transparent
        Me.CB_MaxLength.Location = New System.Drawing.Point(0, 1)
        Me.CB_MaxLength.Margin = New System.Windows.Forms.Padding(0, 1, 0, 3)
        Me.CB_MaxLength.Name = "CB_MaxLength"
        Me.CB_MaxLength.Size = New System.Drawing.Size(103, 19)
        Me.CB_MaxLength.TabIndex = 12
        Me.CB_MaxLength.Text = "Max. Zeichen:"
        Me.TT_Info.SetToolTip(Me.CB_MaxLength, resources.GetString("CB_MaxLength.ToolTip"))
        Me.CB_MaxLength.UseVisualStyleBackColor = False
        '
        'RMB_SuggestedValues
        '
        Me.RMB_SuggestedValues.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_SuggestedValues.BackColor = System.Drawing.Color.Transparent
        Me.RMB_SuggestedValues.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_SuggestedValues.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_SuggestedValues.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_SuggestedValues.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_SuggestedValues.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_SuggestedValues.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_SuggestedValues.FadingSpeed = 0
        Me.RMB_SuggestedValues.FlatAppearance.BorderSize = 0
        Me.RMB_SuggestedValues.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_SuggestedValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_SuggestedValues.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_SuggestedValues.Image = Global.FormPrinter.My.Resources.Resources.SuggestedValues
        Me.RMB_SuggestedValues.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Left
        Me.RMB_SuggestedValues.ImageOffset = New System.Drawing.Point(3, 0)
        Me.RMB_SuggestedValues.IsPressed = False
        Me.RMB_SuggestedValues.KeepPress = False
        Me.RMB_SuggestedValues.Location = New System.Drawing.Point(6, 215)
        Me.RMB_SuggestedValues.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.RMB_SuggestedValues.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_SuggestedValues.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_SuggestedValues.Name = "RMB_SuggestedValues"
        Me.RMB_SuggestedValues.Radius = 0.1!
        Me.RMB_SuggestedValues.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_SuggestedValues.Size = New System.Drawing.Size(145, 25)
        Me.RMB_SuggestedValues.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_SuggestedValues.SplitDistance = 0
        Me.RMB_SuggestedValues.TabIndex = 37
        Me.RMB_SuggestedValues.Text = "Gespeicherte Texte"
        Me.RMB_SuggestedValues.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_SuggestedValues.Title = ""
        Me.TT_Info.SetToolTip(Me.RMB_SuggestedValues, "Gespeicherte Texte verwalten." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Mit gespeicherten Texten können Sie" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "das Textfeld beim Ausfü" &
        "llen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "aus einem Aufklappmenü füllen.")
        Me.RMB_SuggestedValues.UseVisualStyleBackColor = False
        '
        'PB_DTP_info
        '
        Me.PB_DTP_info.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PB_DTP_info.Image = Global.FormPrinter.My.Resources.Resources.StatusHelp_16x
        Me.PB_DTP_info.Location = New System.Drawing.Point(144, 3)
        Me.PB_DTP_info.Name = "PB_DTP_info"
        Me.PB_DTP_info.Size = New System.Drawing.Size(16, 16)
        Me.PB_DTP_info.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_DTP_info.TabIndex = 17
        Me.PB_DTP_info.TabStop = False
        Me.TT_Info.SetToolTip(Me.PB_DTP_info, resources.GetString("PB_DTP_info.ToolTip"))
        '
        'LL_AutoRecognitionFont
        '
        Me.LL_AutoRecognitionFont.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.LL_AutoRecognitionFont.AutoSize = True
        Me.LL_AutoRecognitionFont.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_AutoRecognitionFont.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_AutoRecognitionFont.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_AutoRecognitionFont.Location = New System.Drawing.Point(7, 100)
        Me.LL_AutoRecognitionFont.Name = "LL_AutoRecognitionFont"
        Me.LL_AutoRecognitionFont.Size = New System.Drawing.Size(94, 15)
        Me.LL_AutoRecognitionFont.TabIndex = 25
        Me.LL_AutoRecognitionFont.TabStop = True
        Me.LL_AutoRecognitionFont.Text = "Schrift festlegen"
        Me.TT_Info.SetToolTip(Me.LL_AutoRecognitionFont, "Die Schrift für die automatisch" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "erkannten Textfelder festlegen")
        Me.LL_AutoRecognitionFont.VisitedLinkColor = System.Drawing.Color.MediumBlue
        '
        'RMB_AutoRecognition
        '
        Me.RMB_AutoRecognition.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_AutoRecognition.BackColor = System.Drawing.Color.Transparent
        Me.RMB_AutoRecognition.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_AutoRecognition.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_AutoRecognition.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_AutoRecognition.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_AutoRecognition.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_AutoRecognition.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_AutoRecognition.FadingSpeed = 0
        Me.RMB_AutoRecognition.FlatAppearance.BorderSize = 0
        Me.RMB_AutoRecognition.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_AutoRecognition.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_AutoRecognition.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_AutoRecognition.Image = Global.FormPrinter.My.Resources.Resources.wand
        Me.RMB_AutoRecognition.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_AutoRecognition.ImageOffset = New System.Drawing.Point(0, 6)
        Me.RMB_AutoRecognition.IsPressed = False
        Me.RMB_AutoRecognition.KeepPress = False
        Me.RMB_AutoRecognition.Location = New System.Drawing.Point(8, 9)
        Me.RMB_AutoRecognition.MaxImageSize = New System.Drawing.Point(32, 32)
        Me.RMB_AutoRecognition.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_AutoRecognition.Name = "RMB_AutoRecognition"
        Me.RMB_AutoRecognition.Radius = 0.1!
        Me.RMB_AutoRecognition.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_AutoRecognition.Size = New System.Drawing.Size(71, 80)
        Me.RMB_AutoRecognition.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_AutoRecognition.SplitDistance = 0
        Me.RMB_AutoRecognition.TabIndex = 0
        Me.RMB_AutoRecognition.Text = "Auto" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Erkennung"
        Me.RMB_AutoRecognition.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_AutoRecognition.Title = ""
        Me.TT_Info.SetToolTip(Me.RMB_AutoRecognition, "Erkennt automatisch Positionen von" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Textfeldern und Kontrollkästchen und" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "fügt diese im Formular ein." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "" &
        "Nachbessern können Sie das Ergebnis u.a." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "mit dem Teilen- und Verbinden-Werkzeug.")
        Me.RMB_AutoRecognition.UseVisualStyleBackColor = False
        '
        'RMB_PrintOptions
        '
        Me.RMB_PrintOptions.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_PrintOptions.BackColor = System.Drawing.Color.Transparent
        Me.RMB_PrintOptions.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_PrintOptions.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_PrintOptions.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_PrintOptions.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_PrintOptions.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_PrintOptions.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_PrintOptions.FadingSpeed = 0
        Me.RMB_PrintOptions.FlatAppearance.BorderSize = 0
        Me.RMB_PrintOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_PrintOptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_PrintOptions.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_PrintOptions.Image = Global.FormPrinter.My.Resources.Resources.Printersettings
        Me.RMB_PrintOptions.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Left
        Me.RMB_PrintOptions.ImageOffset = New System.Drawing.Point(3, 0)
        Me.RMB_PrintOptions.IsPressed = False
        Me.RMB_PrintOptions.KeepPress = False
        Me.RMB_PrintOptions.Location = New System.Drawing.Point(26, 122)
        Me.RMB_PrintOptions.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.RMB_PrintOptions.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_PrintOptions.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_PrintOptions.Name = "RMB_PrintOptions"
        Me.RMB_PrintOptions.Radius = 0.1!
        Me.RMB_PrintOptions.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_PrintOptions.Size = New System.Drawing.Size(134, 25)
        Me.RMB_PrintOptions.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_PrintOptions.SplitDistance = 0
        Me.RMB_PrintOptions.TabIndex = 2
        Me.RMB_PrintOptions.Text = "Druckoptionen"
        Me.RMB_PrintOptions.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_PrintOptions.Title = ""
        Me.TT_Info.SetToolTip(Me.RMB_PrintOptions, "Verhalten beim Drucken festlegen, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "z.B. Formularschablone mitdrucken" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "oder Druckergebnis optimieren")
        Me.RMB_PrintOptions.UseVisualStyleBackColor = False
        '
        'RMB_Formularschablone
        '
        Me.RMB_Formularschablone.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_Formularschablone.BackColor = System.Drawing.Color.Transparent
        Me.RMB_Formularschablone.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_Formularschablone.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_Formularschablone.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_Formularschablone.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_Formularschablone.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_Formularschablone.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_Formularschablone.FadingSpeed = 0
        Me.RMB_Formularschablone.FlatAppearance.BorderSize = 0
        Me.RMB_Formularschablone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_Formularschablone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_Formularschablone.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_Formularschablone.Image = CType(resources.GetObject("RMB_Formularschablone.Image"), System.Drawing.Image)
        Me.RMB_Formularschablone.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_Formularschablone.ImageOffset = New System.Drawing.Point(0, 6)
        Me.RMB_Formularschablone.IsPressed = False
        Me.RMB_Formularschablone.KeepPress = False
        Me.RMB_Formularschablone.Location = New System.Drawing.Point(93, 33)
        Me.RMB_Formularschablone.MaxImageSize = New System.Drawing.Point(32, 32)
        Me.RMB_Formularschablone.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_Formularschablone.Name = "RMB_Formularschablone"
        Me.RMB_Formularschablone.Radius = 0.1!
        Me.RMB_Formularschablone.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_Formularschablone.Size = New System.Drawing.Size(75, 80)
        Me.RMB_Formularschablone.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_Formularschablone.SplitDistance = 0
        Me.RMB_Formularschablone.TabIndex = 1
        Me.RMB_Formularschablone.Text = "Formular- schablone"
        Me.RMB_Formularschablone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_Formularschablone.Title = ""
        Me.TT_Info.SetToolTip(Me.RMB_Formularschablone, "Die Formularschablone ist idealerweise das eingescannte Formular." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Hier können Sie sie ändern oder bearbeiten.")
        Me.RMB_Formularschablone.UseVisualStyleBackColor = False
        '
        'RMB_Format
        '
        Me.RMB_Format.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_Format.BackColor = System.Drawing.Color.Transparent
        Me.RMB_Format.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_Format.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_Format.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_Format.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_Format.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_Format.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_Format.FadingSpeed = 0
        Me.RMB_Format.FlatAppearance.BorderSize = 0
        Me.RMB_Format.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_Format.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_Format.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_Format.Image = Global.FormPrinter.My.Resources.Resources.Size
        Me.RMB_Format.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_Format.ImageOffset = New System.Drawing.Point(0, 6)
        Me.RMB_Format.IsPressed = False
        Me.RMB_Format.KeepPress = False
        Me.RMB_Format.Location = New System.Drawing.Point(14, 33)
        Me.RMB_Format.MaxImageSize = New System.Drawing.Point(32, 32)
        Me.RMB_Format.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_Format.Name = "RMB_Format"
        Me.RMB_Format.Radius = 0.1!
        Me.RMB_Format.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_Format.Size = New System.Drawing.Size(75, 80)
        Me.RMB_Format.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_Format.SplitDistance = 0
        Me.RMB_Format.TabIndex = 0
        Me.RMB_Format.Text = "Format "
        Me.RMB_Format.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_Format.Title = ""
        Me.TT_Info.SetToolTip(Me.RMB_Format, "Die Größe oder Ausrichtung des Formulars ändern.")
        Me.RMB_Format.UseVisualStyleBackColor = False
        '
        'LL_DC_EditOrginCell
        '
        Me.LL_DC_EditOrginCell.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_DC_EditOrginCell.AutoSize = True
        Me.LL_DC_EditOrginCell.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.LL_DC_EditOrginCell.LinkColor = System.Drawing.Color.Black
        Me.LL_DC_EditOrginCell.Location = New System.Drawing.Point(20, 137)
        Me.LL_DC_EditOrginCell.Name = "LL_DC_EditOrginCell"
        Me.LL_DC_EditOrginCell.Size = New System.Drawing.Size(111, 15)
        Me.LL_DC_EditOrginCell.TabIndex = 36
        Me.LL_DC_EditOrginCell.TabStop = True
        Me.LL_DC_EditOrginCell.Text = "Spalten bearbeiten"
        Me.TT_Info.SetToolTip(Me.LL_DC_EditOrginCell, "Macht Ihre Datenquelle sichtbar und gibt Ihnen " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "die G" &
    "elegen" & "heit, deren Inhalte zu modifizieren.")
        Me.LL_DC_EditOrginCell.VisitedLinkColor = System.Drawing.Color.Black
        '
        'PB_Datensatz_Info
        '
        Me.PB_Datensatz_Info.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB_Datensatz_Info.Cursor = System.Windows.Forms.Cursors.Default
        Me.PB_Datensatz_Info.Image = Global.FormPrinter.My.Resources.Resources.StatusHelp_16x
        Me.PB_Datensatz_Info.Location = New System.Drawing.Point(170, 198)
        Me.PB_Datensatz_Info.Name = "PB_Datensatz_Info"
        Me.PB_Datensatz_Info.Size = New System.Drawing.Size(16, 16)
        Me.PB_Datensatz_Info.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PB_Datensatz_Info.TabIndex = 28
        Me.PB_Datensatz_Info.TabStop = False
        Me.TT_Info.SetToolTip(Me.PB_Datensatz_Info, resources.GetString("PB_Datensatz_Info.ToolTip"))
        Me.PB_Datensatz_Info.Visible = False
        '
        'L_RulerX
        '
        Me.L_RulerX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_RulerX.AutoSize = True
        Me.L_RulerX.BackColor = System.Drawing.Color.Transparent
        Me.L_RulerX.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_RulerX.Location = New System.Drawing.Point(4, 0)
        Me.L_RulerX.Margin = New System.Windows.Forms.Padding(3, 0, 3, 23)
        Me.L_RulerX.Name = "L_RulerX"
        Me.L_RulerX.Size = New System.Drawing.Size(42, 13)
        Me.L_RulerX.TabIndex = 9
        Me.L_RulerX.Text = "X: 4 cm"
        Me.TT_simple.SetToolTip(Me.L_RulerX, "linke obere Ecke des ausgewählten Elements in cm")
        '
        'L_RulerY
        '
        Me.L_RulerY.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_RulerY.AutoSize = True
        Me.L_RulerY.BackColor = System.Drawing.Color.Transparent
        Me.L_RulerY.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_RulerY.Location = New System.Drawing.Point(52, 0)
        Me.L_RulerY.Margin = New System.Windows.Forms.Padding(3, 0, 3, 23)
        Me.L_RulerY.Name = "L_RulerY"
        Me.L_RulerY.Size = New System.Drawing.Size(50, 13)
        Me.L_RulerY.TabIndex = 10
        Me.L_RulerY.Text = "Y: 2,5 cm"
        Me.TT_simple.SetToolTip(Me.L_RulerY, "linke obere Ecke des ausgewählten Elements in cm")
        '
        'L_RulerWidth
        '
        Me.L_RulerWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_RulerWidth.AutoSize = True
        Me.L_RulerWidth.BackColor = System.Drawing.Color.Transparent
        Me.L_RulerWidth.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_RulerWidth.Location = New System.Drawing.Point(108, 0)
        Me.L_RulerWidth.Margin = New System.Windows.Forms.Padding(3, 0, 3, 23)
        Me.L_RulerWidth.Name = "L_RulerWidth"
        Me.L_RulerWidth.Size = New System.Drawing.Size(65, 13)
        Me.L_RulerWidth.TabIndex = 11
        Me.L_RulerWidth.Text = "Breite: 4 cm"
        Me.TT_simple.SetToolTip(Me.L_RulerWidth, "rechte untere Ecke des ausgewählten Elements in cm")
        '
        'L_RulerHeight
        '
        Me.L_RulerHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_RulerHeight.AutoSize = True
        Me.L_RulerHeight.BackColor = System.Drawing.Color.Transparent
        Me.L_RulerHeight.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_RulerHeight.Location = New System.Drawing.Point(179, 0)
        Me.L_RulerHeight.Margin = New System.Windows.Forms.Padding(3, 0, 3, 23)
        Me.L_RulerHeight.Name = "L_RulerHeight"
        Me.L_RulerHeight.Size = New System.Drawing.Size(73, 13)
        Me.L_RulerHeight.TabIndex = 12
        Me.L_RulerHeight.Text = "Höhe: 1,2 cm"
        Me.TT_simple.SetToolTip(Me.L_RulerHeight, "rechte untere Ecke des ausgewählten Elements in cm")
        '
        'l_Zoom
        '
        Me.l_Zoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.l_Zoom.AutoSize = True
        Me.l_Zoom.BackColor = System.Drawing.Color.Transparent
        Me.l_Zoom.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.l_Zoom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(23, Byte), Integer), CType(CType(43, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.l_Zoom.Location = New System.Drawing.Point(624, 5)
        Me.l_Zoom.Name = "l_Zoom"
        Me.l_Zoom.Size = New System.Drawing.Size(37, 13)
        Me.l_Zoom.TabIndex = 6
        Me.l_Zoom.Text = "100 %"
        Me.TT_simple.SetToolTip(Me.l_Zoom, "Zoomfaktor. Klicken Sie hier, um das Dialogfeld 'Zoom' aufzurufen")
        '
        'B_AutoAdjustZoom
        '
        Me.B_AutoAdjustZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_AutoAdjustZoom.BackgroundImage = Global.FormPrinter.My.Resources.Resources.AutoAdjustZoom
        Me.B_AutoAdjustZoom.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.B_AutoAdjustZoom.Location = New System.Drawing.Point(840, 2)
        Me.B_AutoAdjustZoom.Name = "B_AutoAdjustZoom"
        Me.B_AutoAdjustZoom.Size = New System.Drawing.Size(23, 23)
        Me.B_AutoAdjustZoom.TabIndex = 7
        Me.B_AutoAdjustZoom.TabStop = False
        Me.B_AutoAdjustZoom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TT_simple.SetToolTip(Me.B_AutoAdjustZoom, "Seiten-Zoom an Fenstergröße anpassen")
        Me.B_AutoAdjustZoom.UseVisualStyleBackColor = False
        '
        'RMB_AlignRight
        '
        Me.RMB_AlignRight.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_AlignRight.BackColor = System.Drawing.Color.Transparent
        Me.RMB_AlignRight.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_AlignRight.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_AlignRight.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_AlignRight.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_AlignRight.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_AlignRight.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_AlignRight.FadingSpeed = 0
        Me.RMB_AlignRight.FlatAppearance.BorderSize = 0
        Me.RMB_AlignRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_AlignRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_AlignRight.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_AlignRight.Image = Global.FormPrinter.My.Resources.Resources.Align_right
        Me.RMB_AlignRight.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_AlignRight.ImageOffset = New System.Drawing.Point(0, 3)
        Me.RMB_AlignRight.IsPressed = False
        Me.RMB_AlignRight.KeepPress = True
        Me.RMB_AlignRight.Location = New System.Drawing.Point(54, 0)
        Me.RMB_AlignRight.Margin = New System.Windows.Forms.Padding(0)
        Me.RMB_AlignRight.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_AlignRight.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_AlignRight.Name = "RMB_AlignRight"
        Me.RMB_AlignRight.Radius = 0.1!
        Me.RMB_AlignRight.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_AlignRight.Size = New System.Drawing.Size(27, 25)
        Me.RMB_AlignRight.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_AlignRight.SplitDistance = 0
        Me.RMB_AlignRight.TabIndex = 1
        Me.RMB_AlignRight.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_AlignRight.Title = ""
        Me.TT_simple.SetToolTip(Me.RMB_AlignRight, "Rechtsbündig")
        Me.RMB_AlignRight.UseVisualStyleBackColor = False
        '
        'RMB_AlignCenter
        '
        Me.RMB_AlignCenter.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_AlignCenter.BackColor = System.Drawing.Color.Transparent
        Me.RMB_AlignCenter.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_AlignCenter.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_AlignCenter.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_AlignCenter.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_AlignCenter.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_AlignCenter.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_AlignCenter.FadingSpeed = 0
        Me.RMB_AlignCenter.FlatAppearance.BorderSize = 0
        Me.RMB_AlignCenter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_AlignCenter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_AlignCenter.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_AlignCenter.Image = CType(resources.GetObject("RMB_AlignCenter.Image"), System.Drawing.Image)
        Me.RMB_AlignCenter.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_AlignCenter.ImageOffset = New System.Drawing.Point(0, 3)
        Me.RMB_AlignCenter.IsPressed = False
        Me.RMB_AlignCenter.KeepPress = True
        Me.RMB_AlignCenter.Location = New System.Drawing.Point(27, 0)
        Me.RMB_AlignCenter.Margin = New System.Windows.Forms.Padding(0)
        Me.RMB_AlignCenter.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_AlignCenter.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_AlignCenter.Name = "RMB_AlignCenter"
        Me.RMB_AlignCenter.Radius = 0.1!
        Me.RMB_AlignCenter.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_AlignCenter.Size = New System.Drawing.Size(27, 25)
        Me.RMB_AlignCenter.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_AlignCenter.SplitDistance = 0
        Me.RMB_AlignCenter.TabIndex = 0
        Me.RMB_AlignCenter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_AlignCenter.Title = ""
        Me.TT_simple.SetToolTip(Me.RMB_AlignCenter, "Zentriert")
        Me.RMB_AlignCenter.UseVisualStyleBackColor = False
        '
        'RMB_AlignLeft
        '
        Me.RMB_AlignLeft.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_AlignLeft.BackColor = System.Drawing.Color.Transparent
        Me.RMB_AlignLeft.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_AlignLeft.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_AlignLeft.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_AlignLeft.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_AlignLeft.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_AlignLeft.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_AlignLeft.FadingSpeed = 0
        Me.RMB_AlignLeft.FlatAppearance.BorderSize = 0
        Me.RMB_AlignLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_AlignLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_AlignLeft.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_AlignLeft.Image = Global.FormPrinter.My.Resources.Resources.Align_left
        Me.RMB_AlignLeft.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_AlignLeft.ImageOffset = New System.Drawing.Point(0, 3)
        Me.RMB_AlignLeft.IsPressed = False
        Me.RMB_AlignLeft.KeepPress = True
        Me.RMB_AlignLeft.Location = New System.Drawing.Point(0, 0)
        Me.RMB_AlignLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.RMB_AlignLeft.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_AlignLeft.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_AlignLeft.Name = "RMB_AlignLeft"
        Me.RMB_AlignLeft.Radius = 0.1!
        Me.RMB_AlignLeft.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_AlignLeft.Size = New System.Drawing.Size(27, 25)
        Me.RMB_AlignLeft.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_AlignLeft.SplitDistance = 0
        Me.RMB_AlignLeft.TabIndex = 2
        Me.RMB_AlignLeft.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_AlignLeft.Title = ""
        Me.TT_simple.SetToolTip(Me.RMB_AlignLeft, "Linksbündig")
        Me.RMB_AlignLeft.UseVisualStyleBackColor = False
        '
        'RMB_RotateLeft
        '
        Me.RMB_RotateLeft.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_RotateLeft.BackColor = System.Drawing.Color.Transparent
        Me.RMB_RotateLeft.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_RotateLeft.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_RotateLeft.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_RotateLeft.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_RotateLeft.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_RotateLeft.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_RotateLeft.DebounceMs = 0
        Me.RMB_RotateLeft.FadingSpeed = 0
        Me.RMB_RotateLeft.FlatAppearance.BorderSize = 0
        Me.RMB_RotateLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_RotateLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_RotateLeft.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_RotateLeft.Image = Global.FormPrinter.My.Resources.Resources.RotateLeft_20x
        Me.RMB_RotateLeft.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_RotateLeft.ImageOffset = New System.Drawing.Point(0, 3)
        Me.RMB_RotateLeft.IsPressed = False
        Me.RMB_RotateLeft.KeepPress = True
        Me.RMB_RotateLeft.Location = New System.Drawing.Point(51, 0)
        Me.RMB_RotateLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.RMB_RotateLeft.MaxImageSize = New System.Drawing.Point(20, 20)
        Me.RMB_RotateLeft.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_RotateLeft.Name = "RMB_RotateLeft"
        Me.RMB_RotateLeft.Radius = 0.1!
        Me.RMB_RotateLeft.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_RotateLeft.Size = New System.Drawing.Size(31, 30)
        Me.RMB_RotateLeft.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_RotateLeft.SplitDistance = 0
        Me.RMB_RotateLeft.TabIndex = 3
        Me.RMB_RotateLeft.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_RotateLeft.Title = ""
        Me.TT_simple.SetToolTip(Me.RMB_RotateLeft, "Text um 90 Grad nach links drehen")
        Me.RMB_RotateLeft.UseVisualStyleBackColor = False
        '
        'RMB_RotateRight
        '
        Me.RMB_RotateRight.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_RotateRight.BackColor = System.Drawing.Color.Transparent
        Me.RMB_RotateRight.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_RotateRight.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_RotateRight.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_RotateRight.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_RotateRight.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_RotateRight.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_RotateRight.DebounceMs = 0
        Me.RMB_RotateRight.FadingSpeed = 0
        Me.RMB_RotateRight.FlatAppearance.BorderSize = 0
        Me.RMB_RotateRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_RotateRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_RotateRight.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_RotateRight.Image = Global.FormPrinter.My.Resources.Resources.RotateRight_20x
        Me.RMB_RotateRight.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_RotateRight.ImageOffset = New System.Drawing.Point(0, 3)
        Me.RMB_RotateRight.IsPressed = False
        Me.RMB_RotateRight.KeepPress = True
        Me.RMB_RotateRight.Location = New System.Drawing.Point(82, 0)
        Me.RMB_RotateRight.Margin = New System.Windows.Forms.Padding(0)
        Me.RMB_RotateRight.MaxImageSize = New System.Drawing.Point(20, 20)
        Me.RMB_RotateRight.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_RotateRight.Name = "RMB_RotateRight"
        Me.RMB_RotateRight.Radius = 0.1!
        Me.RMB_RotateRight.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_RotateRight.Size = New System.Drawing.Size(31, 30)
        Me.RMB_RotateRight.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_RotateRight.SplitDistance = 0
        Me.RMB_RotateRight.TabIndex = 17
        Me.RMB_RotateRight.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_RotateRight.Title = ""
        Me.TT_simple.SetToolTip(Me.RMB_RotateRight, "Text um 90 Grad nach rechts drehen")
        Me.RMB_RotateRight.UseVisualStyleBackColor = False
        '
        'PB_Close
        '
        Me.PB_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB_Close.BackColor = System.Drawing.Color.Transparent
        Me.PB_Close.Cursor = System.Windows.Forms.Cursors.Default
        Me.PB_Close.Image = Global.FormPrinter.My.Resources.Resources.closebutton
        Me.PB_Close.Location = New System.Drawing.Point(176, 2)
        Me.PB_Close.Name = "PB_Close"
        Me.PB_Close.Size = New System.Drawing.Size(16, 17)
        Me.PB_Close.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_Close.TabIndex = 33
        Me.PB_Close.TabStop = False
        Me.TT_simple.SetToolTip(Me.PB_Close, "Bearbeitungsmodus schließen (Strg + B)")
        '
        'PB_DataConnectSetupMoveBack
        '
        Me.PB_DataConnectSetupMoveBack.BackColor = System.Drawing.Color.Transparent
        Me.PB_DataConnectSetupMoveBack.Image = Global.FormPrinter.My.Resources.Resources.back_normal
        Me.PB_DataConnectSetupMoveBack.Location = New System.Drawing.Point(3, 6)
        Me.PB_DataConnectSetupMoveBack.Name = "PB_DataConnectSetupMoveBack"
        Me.PB_DataConnectSetupMoveBack.Size = New System.Drawing.Size(29, 29)
        Me.PB_DataConnectSetupMoveBack.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_DataConnectSetupMoveBack.TabIndex = 31
        Me.PB_DataConnectSetupMoveBack.TabStop = False
        Me.PB_DataConnectSetupMoveBack.Tag = "disabled"
        Me.TT_simple.SetToolTip(Me.PB_DataConnectSetupMoveBack, "Zurück zur vorherigen Seite")
        '
        'B_DatabaseNewRecord
        '
        Me.B_DatabaseNewRecord.Image = Global.FormPrinter.My.Resources.Resources.Add
        Me.B_DatabaseNewRecord.Location = New System.Drawing.Point(222, 6)
        Me.B_DatabaseNewRecord.Name = "B_DatabaseNewRecord"
        Me.B_DatabaseNewRecord.Size = New System.Drawing.Size(78, 44)
        Me.B_DatabaseNewRecord.TabIndex = 16
        Me.B_DatabaseNewRecord.Text = "Neu"
        Me.B_DatabaseNewRecord.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TT_simple.SetToolTip(Me.B_DatabaseNewRecord, "Neuer Datensatz (Strg + I)")
        Me.B_DatabaseNewRecord.UseVisualStyleBackColor = True
        '
        'B_DatabaseSave
        '
        Me.B_DatabaseSave.Image = Global.FormPrinter.My.Resources.Resources.Database
        Me.B_DatabaseSave.Location = New System.Drawing.Point(140, 6)
        Me.B_DatabaseSave.Name = "B_DatabaseSave"
        Me.B_DatabaseSave.Size = New System.Drawing.Size(78, 44)
        Me.B_DatabaseSave.TabIndex = 15
        Me.B_DatabaseSave.Text = "Speichern"
        Me.B_DatabaseSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TT_simple.SetToolTip(Me.B_DatabaseSave, "Datensatz speichern (Strg + P)")
        Me.B_DatabaseSave.UseVisualStyleBackColor = True
        '
        'B_DatabaseSearch
        '
        Me.B_DatabaseSearch.Image = Global.FormPrinter.My.Resources.Resources.Find_VS
        Me.B_DatabaseSearch.Location = New System.Drawing.Point(57, 6)
        Me.B_DatabaseSearch.Name = "B_DatabaseSearch"
        Me.B_DatabaseSearch.Size = New System.Drawing.Size(79, 45)
        Me.B_DatabaseSearch.TabIndex = 14
        Me.B_DatabaseSearch.Text = "Suchen"
        Me.B_DatabaseSearch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TT_simple.SetToolTip(Me.B_DatabaseSearch, "Datensatz öffnen (Strg + F)")
        Me.B_DatabaseSearch.UseVisualStyleBackColor = True
        '
        'CMS_PictureSlider
        '
        Me.CMS_PictureSlider.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CMS_PictureSlider.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_PS_Ausschneiden, Me.TSM_PS_Kopieren, Me.TSM_PS_Einfügen, Me.TSM_PS_Seperator1, Me.TSM_PS_Formularschablone_ändern, Me.TSM_PS_Seperator2, Me.TSM_PS_neueSeite, Me.TSM_PS_löschen})
        Me.CMS_PictureSlider.Name = "CMS_T2_Slider"
        Me.CMS_PictureSlider.Size = New System.Drawing.Size(263, 172)
        '
        'TSM_PS_Ausschneiden
        '
        Me.TSM_PS_Ausschneiden.Image = Global.FormPrinter.My.Resources.Resources.Cut_16x
        Me.TSM_PS_Ausschneiden.Name = "TSM_PS_Ausschneiden"
        Me.TSM_PS_Ausschneiden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.TSM_PS_Ausschneiden.Size = New System.Drawing.Size(262, 26)
        Me.TSM_PS_Ausschneiden.Text = "&Ausschneiden"
        '
        'TSM_PS_Kopieren
        '
        Me.TSM_PS_Kopieren.Image = Global.FormPrinter.My.Resources.Resources.Copy_16x
        Me.TSM_PS_Kopieren.Name = "TSM_PS_Kopieren"
        Me.TSM_PS_Kopieren.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.TSM_PS_Kopieren.Size = New System.Drawing.Size(262, 26)
        Me.TSM_PS_Kopieren.Text = "&Kopieren"
        '
        'TSM_PS_Einfügen
        '
        Me.TSM_PS_Einfügen.Image = Global.FormPrinter.My.Resources.Resources.Paste_16x
        Me.TSM_PS_Einfügen.Name = "TSM_PS_Einfügen"
        Me.TSM_PS_Einfügen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.TSM_PS_Einfügen.Size = New System.Drawing.Size(262, 26)
        Me.TSM_PS_Einfügen.Text = "&Einfügen"
        '
        'TSM_PS_Seperator1
        '
        Me.TSM_PS_Seperator1.Name = "TSM_PS_Seperator1"
        Me.TSM_PS_Seperator1.Size = New System.Drawing.Size(259, 6)
        '
        'TSM_PS_Formularschablone_ändern
        '
        Me.TSM_PS_Formularschablone_ändern.Name = "TSM_PS_Formularschablone_ändern"
        Me.TSM_PS_Formularschablone_ändern.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.TSM_PS_Formularschablone_ändern.Size = New System.Drawing.Size(262, 26)
        Me.TSM_PS_Formularschablone_ändern.Text = "&Formularschablone ändern"
        '
        'TSM_PS_Seperator2
        '
        Me.TSM_PS_Seperator2.Name = "TSM_PS_Seperator2"
        Me.TSM_PS_Seperator2.Size = New System.Drawing.Size(259, 6)
        '
        'TSM_PS_neueSeite
        '
        Me.TSM_PS_neueSeite.Image = Global.FormPrinter.My.Resources.Resources.AddFile_16x
        Me.TSM_PS_neueSeite.Name = "TSM_PS_neueSeite"
        Me.TSM_PS_neueSeite.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.TSM_PS_neueSeite.Size = New System.Drawing.Size(262, 26)
        Me.TSM_PS_neueSeite.Text = "neue Seite"
        '
        'TSM_PS_löschen
        '
        Me.TSM_PS_löschen.Image = Global.FormPrinter.My.Resources.Resources.DeleteHS
        Me.TSM_PS_löschen.Name = "TSM_PS_löschen"
        Me.TSM_PS_löschen.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.TSM_PS_löschen.Size = New System.Drawing.Size(262, 26)
        Me.TSM_PS_löschen.Text = "Seite &löschen"
        '
        'TSB_new
        '
        Me.TSB_new.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_new.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_NewPage, Me.TSB_NewFormular})
        Me.TSB_new.Image = Global.FormPrinter.My.Resources.Resources.AddFile_16x
        Me.TSB_new.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_new.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_new.Name = "TSB_new"
        Me.TSB_new.Size = New System.Drawing.Size(32, 22)
        Me.TSB_new.Text = "&Neues Formular (Strg+N)"
        '
        'TSB_NewPage
        '
        Me.TSB_NewPage.Enabled = False
        Me.TSB_NewPage.Image = Global.FormPrinter.My.Resources.Resources.AddFile_16x
        Me.TSB_NewPage.Name = "TSB_NewPage"
        Me.TSB_NewPage.Size = New System.Drawing.Size(162, 22)
        Me.TSB_NewPage.Text = "&Seite hinzufügen"
        '
        'TSB_NewFormular
        '
        Me.TSB_NewFormular.Image = Global.FormPrinter.My.Resources.Resources.Formular_neuHS
        Me.TSB_NewFormular.Name = "TSB_NewFormular"
        Me.TSB_NewFormular.ShortcutKeyDisplayString = ""
        Me.TSB_NewFormular.Size = New System.Drawing.Size(162, 22)
        Me.TSB_NewFormular.Text = "neues Formular"
        '
        'TSB_Open
        '
        Me.TSB_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Open.Image = Global.FormPrinter.My.Resources.Resources.OpenFolder_16x
        Me.TSB_Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Open.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Open.Name = "TSB_Open"
        Me.TSB_Open.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Open.Text = "Formular Ö&ffnen (Strg+O)"
        '
        'TSB_Save
        '
        Me.TSB_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Save.Enabled = False
        Me.TSB_Save.Image = Global.FormPrinter.My.Resources.Resources.Save_16x
        Me.TSB_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Save.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Save.Name = "TSB_Save"
        Me.TSB_Save.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Save.Text = "Formular &speichern (Strg+S)"
        '
        'TSB_ResetContent
        '
        Me.TSB_ResetContent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_ResetContent.Enabled = False
        Me.TSB_ResetContent.Image = Global.FormPrinter.My.Resources.Resources.Formular_Reset
        Me.TSB_ResetContent.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_ResetContent.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_ResetContent.Name = "TSB_ResetContent"
        Me.TSB_ResetContent.Size = New System.Drawing.Size(23, 22)
        Me.TSB_ResetContent.Text = "Formularinhalt zurücksetzen (Strg+R)"
        Me.TSB_ResetContent.ToolTipText = "Inhalt zurücksetzen"
        '
        'TSB_Print
        '
        Me.TSB_Print.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Print.Enabled = False
        Me.TSB_Print.Image = Global.FormPrinter.My.Resources.Resources.Print_16x
        Me.TSB_Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Print.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Print.Name = "TSB_Print"
        Me.TSB_Print.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Print.Text = "Formular drucken (Strg+P)"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'TSB_Cut
        '
        Me.TSB_Cut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Cut.Enabled = False
        Me.TSB_Cut.Image = Global.FormPrinter.My.Resources.Resources.Cut_16x
        Me.TSB_Cut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Cut.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Cut.Name = "TSB_Cut"
        Me.TSB_Cut.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Cut.Text = "&Ausschneiden (Strg+X)"
        '
        'TSB_Copy
        '
        Me.TSB_Copy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Copy.Enabled = False
        Me.TSB_Copy.Image = Global.FormPrinter.My.Resources.Resources.Copy_16x
        Me.TSB_Copy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Copy.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Copy.Name = "TSB_Copy"
        Me.TSB_Copy.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Copy.Text = "&Kopieren (Strg+C)"
        '
        'TSB_Paste
        '
        Me.TSB_Paste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Paste.Enabled = False
        Me.TSB_Paste.Image = Global.FormPrinter.My.Resources.Resources.Paste_16x
        Me.TSB_Paste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Paste.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Paste.Name = "TSB_Paste"
        Me.TSB_Paste.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Paste.Text = "&Einfügen (Strg+V)"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'TSB_EditFormular
        '
        Me.TSB_EditFormular.CheckOnClick = True
        Me.TSB_EditFormular.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_EditFormular.Enabled = False
        Me.TSB_EditFormular.Image = Global.FormPrinter.My.Resources.Resources.Formular_Bearbeiten
        Me.TSB_EditFormular.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_EditFormular.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_EditFormular.Name = "TSB_EditFormular"
        Me.TSB_EditFormular.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.TSB_EditFormular.Size = New System.Drawing.Size(32, 22)
        Me.TSB_EditFormular.Text = "Formular bearbeiten"
        Me.TSB_EditFormular.ToolTipText = "Formular bearbeiten (Strg+B)"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'TSB_Font
        '
        Me.TSB_Font.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Font.Enabled = False
        Me.TSB_Font.Image = Global.FormPrinter.My.Resources.Resources.Font_16x
        Me.TSB_Font.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Font.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Font.Name = "TSB_Font"
        Me.TSB_Font.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Font.ToolTipText = "Schrift der ausgewählten Elemente ändern"
        '
        'TSB_ForeColor
        '
        Me.TSB_ForeColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_ForeColor.Enabled = False
        Me.TSB_ForeColor.Image = Global.FormPrinter.My.Resources.Resources.FontColor_16x_Colorized
        Me.TSB_ForeColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_ForeColor.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_ForeColor.Name = "TSB_ForeColor"
        Me.TSB_ForeColor.Size = New System.Drawing.Size(23, 22)
        Me.TSB_ForeColor.ToolTipText = "Schriftfarbe der ausgewählten Elemente ändern"
        '
        'TS_MainStrip
        '
        Me.TS_MainStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_new, Me.TSB_Open, Me.TSB_Save, Me.TSB_ResetContent, Me.TSB_Print, Me.toolStripSeparator, Me.TSB_Cut, Me.TSB_Copy, Me.TSB_Paste, Me.toolStripSeparator1, Me.TSB_Undo, Me.TSB_Redo, Me.ToolStripSeparator7, Me.TSB_EditFormular, Me.ToolStripSeparator8, Me.TSB_Font, Me.TSB_ForeColor})
        Me.TS_MainStrip.Location = New System.Drawing.Point(0, 25)
        Me.TS_MainStrip.Name = "TS_MainStrip"
        Me.TS_MainStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.TS_MainStrip.Size = New System.Drawing.Size(887, 25)
        Me.TS_MainStrip.TabIndex = 1
        Me.TS_MainStrip.Text = "ToolStrip1"
        '
        'TSB_Undo
        '
        Me.TSB_Undo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Undo.Enabled = False
        Me.TSB_Undo.Image = CType(resources.GetObject("TSB_Undo.Image"), System.Drawing.Image)
        Me.TSB_Undo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Undo.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Undo.Name = "TSB_Undo"
        Me.TSB_Undo.Size = New System.Drawing.Size(32, 22)
        Me.TSB_Undo.Style = UndoRedo.Controls.UndoRedoButtonStyle.Undo
        Me.TSB_Undo.ToolTipText = "Rückgängig (Strg+Z)"
        '
        'TSB_Redo
        '
        Me.TSB_Redo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Redo.Enabled = False
        Me.TSB_Redo.Image = CType(resources.GetObject("TSB_Redo.Image"), System.Drawing.Image)
        Me.TSB_Redo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Redo.Margin = New System.Windows.Forms.Padding(1, 1, 2, 2)
        Me.TSB_Redo.Name = "TSB_Redo"
        Me.TSB_Redo.Size = New System.Drawing.Size(32, 22)
        Me.TSB_Redo.Style = UndoRedo.Controls.UndoRedoButtonStyle.Redo
        Me.TSB_Redo.Text = "ToolStripUndoRedoButton2"
        Me.TSB_Redo.ToolTipText = "Wiederholen (Strg+Y)"
        '
        'CMS_DC_Options
        '
        Me.CMS_DC_Options.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CMS_DC_Options.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_DCD_Refresh, Me.ToolStripMenuItem8, Me.TSM_DCD_Neu, Me.TSM_DCD_Duplicate, Me.ToolStripSeparator10, Me.TSM_DCD_Rename, Me.TSM_DCD_Move, Me.ToolStripSeparator9, Me.TSM_DCD_Delete})
        Me.CMS_DC_Options.Name = "CMS_T2_Slider"
        Me.CMS_DC_Options.Size = New System.Drawing.Size(204, 178)
        '
        'TSM_DCD_Refresh
        '
        Me.TSM_DCD_Refresh.Image = Global.FormPrinter.My.Resources.Resources.Refresh_16x
        Me.TSM_DCD_Refresh.Name = "TSM_DCD_Refresh"
        Me.TSM_DCD_Refresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.TSM_DCD_Refresh.Size = New System.Drawing.Size(203, 26)
        Me.TSM_DCD_Refresh.Text = "Datensatz neu laden"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(200, 6)
        '
        'TSM_DCD_Neu
        '
        Me.TSM_DCD_Neu.Image = Global.FormPrinter.My.Resources.Resources.NewFile_16x
        Me.TSM_DCD_Neu.Name = "TSM_DCD_Neu"
        Me.TSM_DCD_Neu.Size = New System.Drawing.Size(203, 26)
        Me.TSM_DCD_Neu.Text = "neuer Datensatz"
        '
        'TSM_DCD_Duplicate
        '
        Me.TSM_DCD_Duplicate.Name = "TSM_DCD_Duplicate"
        Me.TSM_DCD_Duplicate.Size = New System.Drawing.Size(203, 26)
        Me.TSM_DCD_Duplicate.Text = "Datzensatz &duplizieren"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(200, 6)
        '
        'TSM_DCD_Rename
        '
        Me.TSM_DCD_Rename.Image = Global.FormPrinter.My.Resources.Resources.RenameRecordHS
        Me.TSM_DCD_Rename.Name = "TSM_DCD_Rename"
        Me.TSM_DCD_Rename.Size = New System.Drawing.Size(203, 26)
        Me.TSM_DCD_Rename.Text = "Datensatz &umbenennen"
        '
        'TSM_DCD_Move
        '
        Me.TSM_DCD_Move.Name = "TSM_DCD_Move"
        Me.TSM_DCD_Move.Size = New System.Drawing.Size(203, 26)
        Me.TSM_DCD_Move.Text = "Datensatz &verschieben"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(200, 6)
        '
        'TSM_DCD_Delete
        '
        Me.TSM_DCD_Delete.Image = Global.FormPrinter.My.Resources.Resources.DeleteHS
        Me.TSM_DCD_Delete.Name = "TSM_DCD_Delete"
        Me.TSM_DCD_Delete.Size = New System.Drawing.Size(203, 26)
        Me.TSM_DCD_Delete.Text = "Datensatz &löschen"
        '
        'P_LeftBar
        '
        Me.P_LeftBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.P_LeftBar.Controls.Add(Me.PGH_LeftBar)
        Me.P_LeftBar.Controls.Add(Me.LS_LeftBarShadow)
        Me.P_LeftBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.P_LeftBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P_LeftBar.Location = New System.Drawing.Point(0, 54)
        Me.P_LeftBar.Name = "P_LeftBar"
        Me.P_LeftBar.Size = New System.Drawing.Size(206, 646)
        Me.P_LeftBar.TabIndex = 6
        Me.P_LeftBar.Visible = False
        '
        'PGH_LeftBar
        '
        Me.PGH_LeftBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.PGH_LeftBar.Controls.Add(Me.P_EditFormular)
        Me.PGH_LeftBar.Controls.Add(Me.P_DataConnect)
        Me.PGH_LeftBar.DisplayPanel = Me.P_EditFormular
        Me.PGH_LeftBar.DisplayPanelIndex = 0
        Me.PGH_LeftBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PGH_LeftBar.Location = New System.Drawing.Point(0, 0)
        Me.PGH_LeftBar.Name = "PGH_LeftBar"
        Me.PGH_LeftBar.Padding = New System.Windows.Forms.Padding(0, 1, 1, 0)
        Me.PGH_LeftBar.Size = New System.Drawing.Size(197, 646)
        Me.PGH_LeftBar.TabIndex = 32
        '
        'P_EditFormular
        '
        Me.P_EditFormular.AutoScroll = True
        Me.P_EditFormular.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.P_EditFormular.Controls.Add(Me.GP_ElementProperties)
        Me.P_EditFormular.Controls.Add(Me.GP_NewElementAutoDetection)
        Me.P_EditFormular.Controls.Add(Me.GP_FormularProperties)
        Me.P_EditFormular.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_EditFormular.Location = New System.Drawing.Point(0, 1)
        Me.P_EditFormular.Name = "P_EditFormular"
        Me.P_EditFormular.Size = New System.Drawing.Size(196, 645)
        Me.P_EditFormular.TabIndex = 31
        '
        'GP_ElementProperties
        '
        Me.GP_ElementProperties.AutoSize = True
        Me.GP_ElementProperties.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GP_ElementProperties.Controls.Add(Me.FLP_ElementProperties)
        Me.GP_ElementProperties.Controls.Add(Me.PB_EPBlende)
        Me.GP_ElementProperties.Controls.Add(Me.Label7)
        Me.GP_ElementProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.GP_ElementProperties.Location = New System.Drawing.Point(0, 308)
        Me.GP_ElementProperties.Name = "GP_ElementProperties"
        Me.GP_ElementProperties.Size = New System.Drawing.Size(179, 348)
        Me.GP_ElementProperties.TabIndex = 2
        Me.GP_ElementProperties.Text = "Element Eigenschaften"
        Me.GP_ElementProperties.UserPaint = True
        '
        'FLP_ElementProperties
        '
        Me.FLP_ElementProperties.AutoSize = True
        Me.FLP_ElementProperties.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FLP_ElementProperties.Controls.Add(Me.RMB_Font)
        Me.FLP_ElementProperties.Controls.Add(Me.RMB_ForeColor)
        Me.FLP_ElementProperties.Controls.Add(Me.P_TextAlign)
        Me.FLP_ElementProperties.Controls.Add(Me.FLP_Ausrichtung)
        Me.FLP_ElementProperties.Controls.Add(Me.PB_Spacer)
        Me.FLP_ElementProperties.Controls.Add(Me.CB_SkipForPrintAndExport)
        Me.FLP_ElementProperties.Controls.Add(Me.CB_NeedContent)
        Me.FLP_ElementProperties.Controls.Add(Me.FLP_MaxLength)
        Me.FLP_ElementProperties.Controls.Add(Me.PB_Spacer2)
        Me.FLP_ElementProperties.Controls.Add(Me.RMB_SuggestedValues)
        Me.FLP_ElementProperties.Controls.Add(Me.FLP_Format)
        Me.FLP_ElementProperties.Controls.Add(Me.L_NoAtrAvailable)
        Me.FLP_ElementProperties.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FLP_ElementProperties.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FLP_ElementProperties.Location = New System.Drawing.Point(0, 21)
        Me.FLP_ElementProperties.Margin = New System.Windows.Forms.Padding(0)
        Me.FLP_ElementProperties.MinimumSize = New System.Drawing.Size(175, 102)
        Me.FLP_ElementProperties.Name = "FLP_ElementProperties"
        Me.FLP_ElementProperties.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.FLP_ElementProperties.Size = New System.Drawing.Size(274, 327)
        Me.FLP_ElementProperties.TabIndex = 3
        Me.FLP_ElementProperties.Visible = False
        '
        'P_TextAlign
        '
        Me.P_TextAlign.AutoSize = True
        Me.P_TextAlign.Controls.Add(Me.RMB_AlignRight)
        Me.P_TextAlign.Controls.Add(Me.RMB_AlignCenter)
        Me.P_TextAlign.Controls.Add(Me.RMB_AlignLeft)
        Me.P_TextAlign.Location = New System.Drawing.Point(36, 58)
        Me.P_TextAlign.Margin = New System.Windows.Forms.Padding(36, 5, 3, 6)
        Me.P_TextAlign.Name = "P_TextAlign"
        Me.P_TextAlign.Size = New System.Drawing.Size(81, 25)
        Me.P_TextAlign.TabIndex = 10
        '
        'FLP_Ausrichtung
        '
        Me.FLP_Ausrichtung.AutoSize = True
        Me.FLP_Ausrichtung.Controls.Add(Me.Label2)
        Me.FLP_Ausrichtung.Controls.Add(Me.RMB_RotateLeft)
        Me.FLP_Ausrichtung.Controls.Add(Me.RMB_RotateRight)
        Me.FLP_Ausrichtung.Location = New System.Drawing.Point(10, 89)
        Me.FLP_Ausrichtung.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.FLP_Ausrichtung.Name = "FLP_Ausrichtung"
        Me.FLP_Ausrichtung.Size = New System.Drawing.Size(113, 30)
        Me.FLP_Ausrichtung.TabIndex = 40
        Me.FLP_Ausrichtung.WrapContents = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 6)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 15)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Drehen:"
        '
        'PB_Spacer
        '
        Me.PB_Spacer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB_Spacer.Image = Global.FormPrinter.My.Resources.Resources.Seperator
        Me.PB_Spacer.Location = New System.Drawing.Point(3, 127)
        Me.PB_Spacer.Margin = New System.Windows.Forms.Padding(3, 8, 47, 5)
        Me.PB_Spacer.Name = "PB_Spacer"
        Me.PB_Spacer.Size = New System.Drawing.Size(224, 1)
        Me.PB_Spacer.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Spacer.TabIndex = 36
        Me.PB_Spacer.TabStop = False
        '
        'FLP_MaxLength
        '
        Me.FLP_MaxLength.AutoSize = True
        Me.FLP_MaxLength.Controls.Add(Me.CB_MaxLength)
        Me.FLP_MaxLength.Controls.Add(Me.L_MaxCharCount)
        Me.FLP_MaxLength.Controls.Add(Me.NUP_Zeichenbegrenzung)
        Me.FLP_MaxLength.Location = New System.Drawing.Point(10, 175)
        Me.FLP_MaxLength.Margin = New System.Windows.Forms.Padding(10, 0, 0, 3)
        Me.FLP_MaxLength.Name = "FLP_MaxLength"
        Me.FLP_MaxLength.Size = New System.Drawing.Size(264, 23)
        Me.FLP_MaxLength.TabIndex = 15
        Me.FLP_MaxLength.WrapContents = False
        '
        'L_MaxCharCount
        '
        Me.L_MaxCharCount.AutoSize = True
        Me.L_MaxCharCount.Location = New System.Drawing.Point(108, 2)
        Me.L_MaxCharCount.Margin = New System.Windows.Forms.Padding(5, 2, 3, 0)
        Me.L_MaxCharCount.Name = "L_MaxCharCount"
        Me.L_MaxCharCount.Size = New System.Drawing.Size(101, 15)
        Me.L_MaxCharCount.TabIndex = 14
        Me.L_MaxCharCount.Text = "Anzahl Kästchen:"
        '
        'NUP_Zeichenbegrenzung
        '
        Me.NUP_Zeichenbegrenzung.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.NUP_Zeichenbegrenzung.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUP_Zeichenbegrenzung.Location = New System.Drawing.Point(212, 0)
        Me.NUP_Zeichenbegrenzung.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.NUP_Zeichenbegrenzung.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NUP_Zeichenbegrenzung.Name = "NUP_Zeichenbegrenzung"
        Me.NUP_Zeichenbegrenzung.Size = New System.Drawing.Size(49, 20)
        Me.NUP_Zeichenbegrenzung.TabIndex = 13
        '
        'PB_Spacer2
        '
        Me.PB_Spacer2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB_Spacer2.Image = Global.FormPrinter.My.Resources.Resources.Seperator
        Me.PB_Spacer2.Location = New System.Drawing.Point(3, 209)
        Me.PB_Spacer2.Margin = New System.Windows.Forms.Padding(3, 8, 47, 5)
        Me.PB_Spacer2.Name = "PB_Spacer2"
        Me.PB_Spacer2.Size = New System.Drawing.Size(224, 1)
        Me.PB_Spacer2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Spacer2.TabIndex = 38
        Me.PB_Spacer2.TabStop = False
        '
        'FLP_Format
        '
        Me.FLP_Format.AutoSize = True
        Me.FLP_Format.Controls.Add(Me.L_DTP_Format_Label)
        Me.FLP_Format.Controls.Add(Me.TB_DTP_Format)
        Me.FLP_Format.Controls.Add(Me.PB_DTP_info)
        Me.FLP_Format.Location = New System.Drawing.Point(10, 240)
        Me.FLP_Format.Margin = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.FLP_Format.Name = "FLP_Format"
        Me.FLP_Format.Size = New System.Drawing.Size(163, 22)
        Me.FLP_Format.TabIndex = 16
        Me.FLP_Format.WrapContents = False
        '
        'L_DTP_Format_Label
        '
        Me.L_DTP_Format_Label.AutoSize = True
        Me.L_DTP_Format_Label.Location = New System.Drawing.Point(0, 2)
        Me.L_DTP_Format_Label.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.L_DTP_Format_Label.Name = "L_DTP_Format_Label"
        Me.L_DTP_Format_Label.Size = New System.Drawing.Size(49, 15)
        Me.L_DTP_Format_Label.TabIndex = 16
        Me.L_DTP_Format_Label.Text = "Format:"
        '
        'TB_DTP_Format
        '
        Me.TB_DTP_Format.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.TB_DTP_Format.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TB_DTP_Format.ForeColor = System.Drawing.Color.Black
        Me.TB_DTP_Format.Location = New System.Drawing.Point(51, 3)
        Me.TB_DTP_Format.Margin = New System.Windows.Forms.Padding(2, 3, 3, 3)
        Me.TB_DTP_Format.Name = "TB_DTP_Format"
        Me.TB_DTP_Format.Size = New System.Drawing.Size(87, 14)
        Me.TB_DTP_Format.TabIndex = 15
        Me.TB_DTP_Format.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'L_NoAtrAvailable
        '
        Me.L_NoAtrAvailable.ForeColor = System.Drawing.Color.Gray
        Me.L_NoAtrAvailable.Location = New System.Drawing.Point(3, 262)
        Me.L_NoAtrAvailable.Name = "L_NoAtrAvailable"
        Me.L_NoAtrAvailable.Size = New System.Drawing.Size(169, 65)
        Me.L_NoAtrAvailable.TabIndex = 17
        Me.L_NoAtrAvailable.Text = "Im Element sind keine Eigenschaften verfügbar."
        Me.L_NoAtrAvailable.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PB_EPBlende
        '
        Me.PB_EPBlende.Location = New System.Drawing.Point(0, 44)
        Me.PB_EPBlende.Name = "PB_EPBlende"
        Me.PB_EPBlende.Size = New System.Drawing.Size(117, 15)
        Me.PB_EPBlende.TabIndex = 0
        Me.PB_EPBlende.TabStop = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.ForeColor = System.Drawing.Color.Gray
        Me.Label7.Location = New System.Drawing.Point(22, 62)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(133, 61)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Keine Elemente im Formular ausgewählt"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GP_NewElementAutoDetection
        '
        Me.GP_NewElementAutoDetection.AutoSize = True
        Me.GP_NewElementAutoDetection.Controls.Add(Me.P_AutoRecognition)
        Me.GP_NewElementAutoDetection.Controls.Add(Me.LB_newElement)
        Me.GP_NewElementAutoDetection.Dock = System.Windows.Forms.DockStyle.Top
        Me.GP_NewElementAutoDetection.FooterHeight = 1
        Me.GP_NewElementAutoDetection.Location = New System.Drawing.Point(0, 157)
        Me.GP_NewElementAutoDetection.MinimumSize = New System.Drawing.Size(0, 58)
        Me.GP_NewElementAutoDetection.Name = "GP_NewElementAutoDetection"
        Me.GP_NewElementAutoDetection.Size = New System.Drawing.Size(179, 151)
        Me.GP_NewElementAutoDetection.TabIndex = 1
        Me.GP_NewElementAutoDetection.Text = "Elemente|Auto-Erkennung"
        Me.GP_NewElementAutoDetection.TitleRectVPadding = 2
        Me.GP_NewElementAutoDetection.UserPaint = True
        '
        'P_AutoRecognition
        '
        Me.P_AutoRecognition.Controls.Add(Me.PB_LicenseAutoRecognition)
        Me.P_AutoRecognition.Controls.Add(Me.LL_AutoRecognitionFont)
        Me.P_AutoRecognition.Controls.Add(Me.RMB_AutoRecognition)
        Me.P_AutoRecognition.Controls.Add(Me.RMB_SeperatorTool)
        Me.P_AutoRecognition.Controls.Add(Me.RMB_CursorTool)
        Me.P_AutoRecognition.Controls.Add(Me.RMB_MergeTool)
        Me.P_AutoRecognition.Location = New System.Drawing.Point(0, 28)
        Me.P_AutoRecognition.Name = "P_AutoRecognition"
        Me.P_AutoRecognition.Size = New System.Drawing.Size(194, 120)
        Me.P_AutoRecognition.TabIndex = 3
        Me.P_AutoRecognition.Visible = False
        '
        'PB_LicenseAutoRecognition
        '
        Me.PB_LicenseAutoRecognition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PB_LicenseAutoRecognition.Image = Global.FormPrinter.My.Resources.Resources.TryAutoRecognition
        Me.PB_LicenseAutoRecognition.Location = New System.Drawing.Point(0, 0)
        Me.PB_LicenseAutoRecognition.Name = "PB_LicenseAutoRecognition"
        Me.PB_LicenseAutoRecognition.Size = New System.Drawing.Size(194, 120)
        Me.PB_LicenseAutoRecognition.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_LicenseAutoRecognition.TabIndex = 26
        Me.PB_LicenseAutoRecognition.TabStop = False
        Me.PB_LicenseAutoRecognition.Visible = False
        '
        'RMB_SeperatorTool
        '
        Me.RMB_SeperatorTool.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_SeperatorTool.BackColor = System.Drawing.Color.Transparent
        Me.RMB_SeperatorTool.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_SeperatorTool.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_SeperatorTool.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_SeperatorTool.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_SeperatorTool.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_SeperatorTool.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_SeperatorTool.FadingSpeed = 0
        Me.RMB_SeperatorTool.FlatAppearance.BorderSize = 0
        Me.RMB_SeperatorTool.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_SeperatorTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_SeperatorTool.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_SeperatorTool.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_SeperatorTool.Image = Global.FormPrinter.My.Resources.Resources.Split1
        Me.RMB_SeperatorTool.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Left
        Me.RMB_SeperatorTool.ImageOffset = New System.Drawing.Point(3, 0)
        Me.RMB_SeperatorTool.IsPressed = False
        Me.RMB_SeperatorTool.KeepPress = True
        Me.RMB_SeperatorTool.Location = New System.Drawing.Point(89, 36)
        Me.RMB_SeperatorTool.Margin = New System.Windows.Forms.Padding(0)
        Me.RMB_SeperatorTool.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_SeperatorTool.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_SeperatorTool.Name = "RMB_SeperatorTool"
        Me.RMB_SeperatorTool.Radius = 0.1!
        Me.RMB_SeperatorTool.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_SeperatorTool.Size = New System.Drawing.Size(94, 25)
        Me.RMB_SeperatorTool.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_SeperatorTool.SplitDistance = 0
        Me.RMB_SeperatorTool.TabIndex = 2
        Me.RMB_SeperatorTool.Text = "Teilen"
        Me.RMB_SeperatorTool.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_SeperatorTool.Title = ""
        Me.RMB_SeperatorTool.UseVisualStyleBackColor = False
        '
        'RMB_CursorTool
        '
        Me.RMB_CursorTool.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_CursorTool.BackColor = System.Drawing.Color.Transparent
        Me.RMB_CursorTool.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_CursorTool.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_CursorTool.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_CursorTool.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_CursorTool.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_CursorTool.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_CursorTool.FadingSpeed = 0
        Me.RMB_CursorTool.FlatAppearance.BorderSize = 0
        Me.RMB_CursorTool.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_CursorTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_CursorTool.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_CursorTool.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_CursorTool.Image = Global.FormPrinter.My.Resources.Resources.Cursor
        Me.RMB_CursorTool.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Left
        Me.RMB_CursorTool.ImageOffset = New System.Drawing.Point(3, 0)
        Me.RMB_CursorTool.IsPressed = True
        Me.RMB_CursorTool.KeepPress = True
        Me.RMB_CursorTool.Location = New System.Drawing.Point(89, 8)
        Me.RMB_CursorTool.Margin = New System.Windows.Forms.Padding(0)
        Me.RMB_CursorTool.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_CursorTool.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_CursorTool.Name = "RMB_CursorTool"
        Me.RMB_CursorTool.Radius = 0.1!
        Me.RMB_CursorTool.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_CursorTool.Size = New System.Drawing.Size(94, 25)
        Me.RMB_CursorTool.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_CursorTool.SplitDistance = 0
        Me.RMB_CursorTool.TabIndex = 1
        Me.RMB_CursorTool.Text = "Zeiger"
        Me.RMB_CursorTool.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_CursorTool.Title = ""
        Me.RMB_CursorTool.UseVisualStyleBackColor = False
        '
        'RMB_MergeTool
        '
        Me.RMB_MergeTool.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_MergeTool.BackColor = System.Drawing.Color.Transparent
        Me.RMB_MergeTool.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_MergeTool.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_MergeTool.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_MergeTool.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_MergeTool.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_MergeTool.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_MergeTool.FadingSpeed = 0
        Me.RMB_MergeTool.FlatAppearance.BorderSize = 0
        Me.RMB_MergeTool.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_MergeTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_MergeTool.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_MergeTool.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_MergeTool.Image = Global.FormPrinter.My.Resources.Resources.Merge1
        Me.RMB_MergeTool.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Left
        Me.RMB_MergeTool.ImageOffset = New System.Drawing.Point(3, 0)
        Me.RMB_MergeTool.IsPressed = False
        Me.RMB_MergeTool.KeepPress = True
        Me.RMB_MergeTool.Location = New System.Drawing.Point(89, 63)
        Me.RMB_MergeTool.Margin = New System.Windows.Forms.Padding(0, 0, 0, 12)
        Me.RMB_MergeTool.MaxImageSize = New System.Drawing.Point(16, 16)
        Me.RMB_MergeTool.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_MergeTool.Name = "RMB_MergeTool"
        Me.RMB_MergeTool.Radius = 0.1!
        Me.RMB_MergeTool.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_MergeTool.Size = New System.Drawing.Size(94, 25)
        Me.RMB_MergeTool.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_MergeTool.SplitDistance = 0
        Me.RMB_MergeTool.TabIndex = 3
        Me.RMB_MergeTool.Text = "Verbinden"
        Me.RMB_MergeTool.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_MergeTool.Title = ""
        Me.RMB_MergeTool.UseVisualStyleBackColor = False
        '
        'LB_newElement
        '
        Me.LB_newElement.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.LB_newElement.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LB_newElement.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.LB_newElement.FormattingEnabled = True
        Me.LB_newElement.ItemHeight = 20
        Me.LB_newElement.Location = New System.Drawing.Point(10, 30)
        Me.LB_newElement.Margin = New System.Windows.Forms.Padding(0, 3, 0, 17)
        Me.LB_newElement.Name = "LB_newElement"
        Me.LB_newElement.Size = New System.Drawing.Size(182, 20)
        Me.LB_newElement.TabIndex = 0
        '
        'GP_FormularProperties
        '
        Me.GP_FormularProperties.Controls.Add(Me.RMB_PrintOptions)
        Me.GP_FormularProperties.Controls.Add(Me.PictureBox1)
        Me.GP_FormularProperties.Controls.Add(Me.RMB_Formularschablone)
        Me.GP_FormularProperties.Controls.Add(Me.PB_Close)
        Me.GP_FormularProperties.Controls.Add(Me.RMB_Format)
        Me.GP_FormularProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.GP_FormularProperties.FooterHeight = 1
        Me.GP_FormularProperties.Location = New System.Drawing.Point(0, 0)
        Me.GP_FormularProperties.MinimumSize = New System.Drawing.Size(0, 157)
        Me.GP_FormularProperties.Name = "GP_FormularProperties"
        Me.GP_FormularProperties.Size = New System.Drawing.Size(179, 157)
        Me.GP_FormularProperties.TabIndex = 0
        Me.GP_FormularProperties.Text = "Formular Eigenschaften"
        Me.GP_FormularProperties.UserPaint = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = Global.FormPrinter.My.Resources.Resources.Seperator
        Me.PictureBox1.Location = New System.Drawing.Point(14, 119)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(146, 1)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 35
        Me.PictureBox1.TabStop = False
        '
        'P_DataConnect
        '
        Me.P_DataConnect.Controls.Add(Me.LL_DC_EditOrginCell)
        Me.P_DataConnect.Controls.Add(Me.Label4)
        Me.P_DataConnect.Controls.Add(Me.CB_DC_TitelColumn)
        Me.P_DataConnect.Controls.Add(Me.Label6)
        Me.P_DataConnect.Controls.Add(Me.Label5)
        Me.P_DataConnect.Controls.Add(Me.B_DC_Abbrechen)
        Me.P_DataConnect.Controls.Add(Me.B_DC_FertigStellen)
        Me.P_DataConnect.Controls.Add(Me.PB_DataConnectSetupMoveBack)
        Me.P_DataConnect.Controls.Add(Me.Label21)
        Me.P_DataConnect.Controls.Add(Me.PB_Datensatz_Info)
        Me.P_DataConnect.Controls.Add(Me.Label3)
        Me.P_DataConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_DataConnect.Location = New System.Drawing.Point(0, 1)
        Me.P_DataConnect.Name = "P_DataConnect"
        Me.P_DataConnect.Size = New System.Drawing.Size(196, 637)
        Me.P_DataConnect.TabIndex = 26
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(20, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(177, 70)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Mit den Dropdown-Listen über den Elementen können Sie diese den Spalten zuordnen"
        '
        'CB_DC_TitelColumn
        '
        Me.CB_DC_TitelColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_DC_TitelColumn.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CB_DC_TitelColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_DC_TitelColumn.FormattingEnabled = True
        Me.CB_DC_TitelColumn.Location = New System.Drawing.Point(22, 224)
        Me.CB_DC_TitelColumn.Name = "CB_DC_TitelColumn"
        Me.CB_DC_TitelColumn.Size = New System.Drawing.Size(167, 22)
        Me.CB_DC_TitelColumn.TabIndex = 27
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label6.Location = New System.Drawing.Point(-2, 177)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(20, 15)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "2)"
        Me.Label6.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.DarkGreen
        Me.Label5.Location = New System.Drawing.Point(-2, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(20, 15)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "1)"
        Me.Label5.Visible = False
        '
        'B_DC_Abbrechen
        '
        Me.B_DC_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_DC_Abbrechen.Location = New System.Drawing.Point(101, 277)
        Me.B_DC_Abbrechen.Name = "B_DC_Abbrechen"
        Me.B_DC_Abbrechen.Size = New System.Drawing.Size(90, 27)
        Me.B_DC_Abbrechen.TabIndex = 33
        Me.B_DC_Abbrechen.Text = "&Abbrechen"
        Me.B_DC_Abbrechen.UseVisualStyleBackColor = True
        '
        'B_DC_FertigStellen
        '
        Me.B_DC_FertigStellen.Location = New System.Drawing.Point(7, 277)
        Me.B_DC_FertigStellen.Name = "B_DC_FertigStellen"
        Me.B_DC_FertigStellen.Size = New System.Drawing.Size(90, 27)
        Me.B_DC_FertigStellen.TabIndex = 32
        Me.B_DC_FertigStellen.Text = "&Fertig stellen"
        Me.B_DC_FertigStellen.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label21.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(41, 3)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(155, 45)
        Me.Label21.TabIndex = 30
        Me.Label21.Text = "Letzter Schritt: " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Spalten zuordnen"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(21, 180)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 38)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Spalte der &Datensatztitel festlegen"
        '
        'LS_LeftBarShadow
        '
        Me.LS_LeftBarShadow.Dock = System.Windows.Forms.DockStyle.Right
        Me.LS_LeftBarShadow.Location = New System.Drawing.Point(197, 0)
        Me.LS_LeftBarShadow.Name = "LS_LeftBarShadow"
        Me.LS_LeftBarShadow.Size = New System.Drawing.Size(9, 646)
        Me.LS_LeftBarShadow.TabIndex = 0
        Me.LS_LeftBarShadow.Text = "LeftShadow1"
        '
        'TT_InfoForList
        '
        Me.TT_InfoForList.AutomaticDelay = 50000
        Me.TT_InfoForList.AutoPopDelay = 30000
        Me.TT_InfoForList.InitialDelay = 500
        Me.TT_InfoForList.ReshowDelay = 500
        Me.TT_InfoForList.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TT_InfoForList.ToolTipTitle = "Info"
        '
        'CMS_DB_Options
        '
        Me.CMS_DB_Options.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CMS_DB_Options.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_DB_DeleteRecord})
        Me.CMS_DB_Options.Name = "CMS_T2_Slider"
        Me.CMS_DB_Options.Size = New System.Drawing.Size(174, 30)
        '
        'TSM_DB_DeleteRecord
        '
        Me.TSM_DB_DeleteRecord.Image = Global.FormPrinter.My.Resources.Resources.DeleteHS
        Me.TSM_DB_DeleteRecord.Name = "TSM_DB_DeleteRecord"
        Me.TSM_DB_DeleteRecord.Size = New System.Drawing.Size(173, 26)
        Me.TSM_DB_DeleteRecord.Text = "Datensatz &löschen"
        '
        'TSS_TopShadow
        '
        Me.TSS_TopShadow.BackColor = System.Drawing.Color.FromArgb(CType(CType(163, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.TSS_TopShadow.BackRenderBrush = Nothing
        Me.TSS_TopShadow.Dock = System.Windows.Forms.DockStyle.Top
        Me.TSS_TopShadow.Location = New System.Drawing.Point(0, 50)
        Me.TSS_TopShadow.MaximumSize = New System.Drawing.Size(0, 4)
        Me.TSS_TopShadow.MinimumSize = New System.Drawing.Size(0, 4)
        Me.TSS_TopShadow.Name = "TSS_TopShadow"
        Me.TSS_TopShadow.Size = New System.Drawing.Size(887, 4)
        Me.TSS_TopShadow.TabIndex = 0
        Me.TSS_TopShadow.Text = "TopShadowStrip1"
        Me.TSS_TopShadow.TopShadowColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(188, Byte), Integer))
        '
        'CSS_BottomInfoLine
        '
        Me.CSS_BottomInfoLine.BackRenderBrush = Nothing
        Me.CSS_BottomInfoLine.Controls.Add(Me.FLP_RulerInfos)
        Me.CSS_BottomInfoLine.Controls.Add(Me.l_Zoom)
        Me.CSS_BottomInfoLine.Controls.Add(Me.ZC_Zoom)
        Me.CSS_BottomInfoLine.Controls.Add(Me.B_AutoAdjustZoom)
        Me.CSS_BottomInfoLine.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CSS_BottomInfoLine.Location = New System.Drawing.Point(0, 700)
        Me.CSS_BottomInfoLine.Name = "CSS_BottomInfoLine"
        Me.CSS_BottomInfoLine.Size = New System.Drawing.Size(887, 25)
        Me.CSS_BottomInfoLine.SizingGrip = True
        Me.CSS_BottomInfoLine.TabIndex = 4
        '
        'FLP_RulerInfos
        '
        Me.FLP_RulerInfos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FLP_RulerInfos.BackColor = System.Drawing.Color.Transparent
        Me.FLP_RulerInfos.Controls.Add(Me.P_WrapSpacer)
        Me.FLP_RulerInfos.Controls.Add(Me.L_RulerX)
        Me.FLP_RulerInfos.Controls.Add(Me.L_RulerY)
        Me.FLP_RulerInfos.Controls.Add(Me.L_RulerWidth)
        Me.FLP_RulerInfos.Controls.Add(Me.L_RulerHeight)
        Me.FLP_RulerInfos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.FLP_RulerInfos.Location = New System.Drawing.Point(7, 5)
        Me.FLP_RulerInfos.Name = "FLP_RulerInfos"
        Me.FLP_RulerInfos.Size = New System.Drawing.Size(610, 20)
        Me.FLP_RulerInfos.TabIndex = 13
        Me.FLP_RulerInfos.Visible = False
        '
        'P_WrapSpacer
        '
        Me.P_WrapSpacer.Location = New System.Drawing.Point(0, 0)
        Me.P_WrapSpacer.Margin = New System.Windows.Forms.Padding(0)
        Me.P_WrapSpacer.Name = "P_WrapSpacer"
        Me.P_WrapSpacer.Size = New System.Drawing.Size(1, 35)
        Me.P_WrapSpacer.TabIndex = 13
        '
        'ZC_Zoom
        '
        Me.ZC_Zoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZC_Zoom.BackColor = System.Drawing.Color.Transparent
        Me.ZC_Zoom.LargeChange = 0.1!
        Me.ZC_Zoom.Location = New System.Drawing.Point(679, 3)
        Me.ZC_Zoom.MaxValue = 4.0!
        Me.ZC_Zoom.MinValue = 0.1!
        Me.ZC_Zoom.Name = "ZC_Zoom"
        Me.ZC_Zoom.Size = New System.Drawing.Size(154, 18)
        Me.ZC_Zoom.SmallChange = 0.01!
        Me.ZC_Zoom.TabIndex = 0
        Me.ZC_Zoom.Text = "ZoomControl1"
        Me.ZC_Zoom.Value = 1.0!
        '
        'SP_Database
        '
        Me.SP_Database.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SP_Database.BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.SP_Database.Controls.Add(Me.B_DatabaseNewRecord)
        Me.SP_Database.Controls.Add(Me.B_DatabaseSave)
        Me.SP_Database.Controls.Add(Me.B_DatabaseSearch)
        Me.SP_Database.Controls.Add(Me.B_DatensatzMoreManipulations)
        Me.SP_Database.Location = New System.Drawing.Point(521, 0)
        Me.SP_Database.MenuAndToolbarRenderere = Nothing
        Me.SP_Database.Name = "SP_Database"
        Me.SP_Database.Size = New System.Drawing.Size(365, 58)
        Me.SP_Database.TabIndex = 14
        Me.SP_Database.Visible = False
        '
        'B_DatensatzMoreManipulations
        '
        Me.B_DatensatzMoreManipulations.Image = Global.FormPrinter.My.Resources.Resources.DataConnect_Operations
        Me.B_DatensatzMoreManipulations.Location = New System.Drawing.Point(315, 6)
        Me.B_DatensatzMoreManipulations.Name = "B_DatensatzMoreManipulations"
        Me.B_DatensatzMoreManipulations.Size = New System.Drawing.Size(42, 44)
        Me.B_DatensatzMoreManipulations.TabIndex = 13
        Me.B_DatensatzMoreManipulations.UseVisualStyleBackColor = True
        '
        'SP_DataConnect
        '
        Me.SP_DataConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SP_DataConnect.BackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.SP_DataConnect.Controls.Add(Me.B_DatensatzManipulation)
        Me.SP_DataConnect.Controls.Add(Me.ECB_Datensatz)
        Me.SP_DataConnect.Controls.Add(Me.Label1)
        Me.SP_DataConnect.Location = New System.Drawing.Point(521, 0)
        Me.SP_DataConnect.MenuAndToolbarRenderere = Nothing
        Me.SP_DataConnect.Name = "SP_DataConnect"
        Me.SP_DataConnect.Size = New System.Drawing.Size(365, 58)
        Me.SP_DataConnect.TabIndex = 5
        Me.SP_DataConnect.Visible = False
        '
        'B_DatensatzManipulation
        '
        Me.B_DatensatzManipulation.Image = Global.FormPrinter.My.Resources.Resources.DataConnect_Operations
        Me.B_DatensatzManipulation.Location = New System.Drawing.Point(309, 20)
        Me.B_DatensatzManipulation.Name = "B_DatensatzManipulation"
        Me.B_DatensatzManipulation.Size = New System.Drawing.Size(42, 27)
        Me.B_DatensatzManipulation.TabIndex = 13
        Me.B_DatensatzManipulation.UseVisualStyleBackColor = True
        '
        'ECB_Datensatz
        '
        Me.ECB_Datensatz.FormattingEnabled = True
        Me.ECB_Datensatz.Location = New System.Drawing.Point(64, 25)
        Me.ECB_Datensatz.Name = "ECB_Datensatz"
        Me.ECB_Datensatz.Size = New System.Drawing.Size(226, 21)
        Me.ECB_Datensatz.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(61, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "DataConnect Datensatz:"
        '
        'MainWorkspaceForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(887, 725)
        Me.Controls.Add(Me.SC_Pages_Workspace)
        Me.Controls.Add(Me.P_LeftBar)
        Me.Controls.Add(Me.TSS_TopShadow)
        Me.Controls.Add(Me.CSS_BottomInfoLine)
        Me.Controls.Add(Me.SP_Database)
        Me.Controls.Add(Me.SP_DataConnect)
        Me.Controls.Add(Me.TS_MainStrip)
        Me.Controls.Add(Me.MS_MainMenu)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MainWorkspaceForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormPrinter"
        Me.MS_MainMenu.ResumeLayout(False)
        Me.MS_MainMenu.PerformLayout()
        Me.SC_Pages_Workspace.Panel2.ResumeLayout(False)
        CType(Me.SC_Pages_Workspace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SC_Pages_Workspace.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PB_DTP_info, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Datensatz_Info, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_DataConnectSetupMoveBack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMS_PictureSlider.ResumeLayout(False)
        Me.TS_MainStrip.ResumeLayout(False)
        Me.TS_MainStrip.PerformLayout()
        Me.CMS_DC_Options.ResumeLayout(False)
        Me.P_LeftBar.ResumeLayout(False)
        Me.PGH_LeftBar.ResumeLayout(False)
        Me.P_EditFormular.ResumeLayout(False)
        Me.P_EditFormular.PerformLayout()
        Me.GP_ElementProperties.ResumeLayout(False)
        Me.GP_ElementProperties.PerformLayout()
        Me.FLP_ElementProperties.ResumeLayout(False)
        Me.FLP_ElementProperties.PerformLayout()
        Me.P_TextAlign.ResumeLayout(False)
        Me.FLP_Ausrichtung.ResumeLayout(False)
        Me.FLP_Ausrichtung.PerformLayout()
        CType(Me.PB_Spacer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FLP_MaxLength.ResumeLayout(False)
        Me.FLP_MaxLength.PerformLayout()
        CType(Me.NUP_Zeichenbegrenzung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Spacer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FLP_Format.ResumeLayout(False)
        Me.FLP_Format.PerformLayout()
        CType(Me.PB_EPBlende, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GP_NewElementAutoDetection.ResumeLayout(False)
        Me.P_AutoRecognition.ResumeLayout(False)
        Me.P_AutoRecognition.PerformLayout()
        CType(Me.PB_LicenseAutoRecognition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GP_FormularProperties.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.P_DataConnect.ResumeLayout(False)
        Me.P_DataConnect.PerformLayout()
        Me.CMS_DB_Options.ResumeLayout(False)
        Me.CSS_BottomInfoLine.ResumeLayout(False)
        Me.CSS_BottomInfoLine.PerformLayout()
        Me.FLP_RulerInfos.ResumeLayout(False)
        Me.FLP_RulerInfos.PerformLayout()
        Me.SP_Database.ResumeLayout(False)
        Me.SP_DataConnect.ResumeLayout(False)
        Me.SP_DataConnect.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
End Namespace
