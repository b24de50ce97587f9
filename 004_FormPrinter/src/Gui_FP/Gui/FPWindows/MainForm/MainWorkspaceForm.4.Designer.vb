Namespace Gui_FP.Gui.FPWindows.MainForm
Partial Class MainWorkspaceForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TSB_Redo As UndoRedo.Controls.ToolStripUndoRedoButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSB_EditFormular As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSB_Font As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_ForeColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS_MainStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SP_DataConnect As FormPrinter.Gui_FP.Gui.Controls.StylePanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TSM_SerialPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ECB_Datensatz As FormPrinter.Gui_FP.Gui.Controls.ExtendedComboBox
    Friend WithEvents TSM_Exports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_ExportToImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_ExportToPDF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AWS_Main As AppWorkspace.AppWorkspace
    Friend WithEvents TSS_TopShadow As AppWorkspace.TopShadowStrip
    Friend WithEvents B_DatensatzManipulation As System.Windows.Forms.Button
    Friend WithEvents CMS_DC_Options As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSM_DCD_Neu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_DCD_Duplicate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSM_DCD_Rename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_DCD_Move As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSM_DCD_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PGH_LeftBar As FormPrinter.Gui_FP.Gui.Controls.PanelGroupHelper
    Friend WithEvents P_DataConnect As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CB_DC_TitelColumn As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents B_DC_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents B_DC_FertigStellen As System.Windows.Forms.Button
    Friend WithEvents PB_DataConnectSetupMoveBack As System.Windows.Forms.PictureBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents PB_Datensatz_Info As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents P_EditFormular As System.Windows.Forms.Panel
    Friend WithEvents PB_Close As System.Windows.Forms.PictureBox
    Friend WithEvents PB_DTP_info As System.Windows.Forms.PictureBox
    Friend WithEvents TB_DTP_Format As System.Windows.Forms.TextBox
    Friend WithEvents L_DTP_Format_Label As System.Windows.Forms.Label
    Friend WithEvents CB_NeedContent As System.Windows.Forms.CheckBox
    Friend WithEvents CB_MaxLength As System.Windows.Forms.CheckBox
    Friend WithEvents NUP_Zeichenbegrenzung As System.Windows.Forms.NumericUpDown
    Friend WithEvents B_AutoAdjustZoom As System.Windows.Forms.Button
    Friend WithEvents LL_DC_EditOrginCell As System.Windows.Forms.LinkLabel

    Friend WithEvents TSM_DCD_Refresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents P_LeftBar As System.Windows.Forms.Panel
    Friend WithEvents GP_ElementProperties As FormPrinter.Gui_FP.Gui.Controls.GroupPanel
    Friend WithEvents GP_NewElementAutoDetection As FormPrinter.Gui_FP.Gui.Controls.GroupPanel
    Friend WithEvents GP_FormularProperties As FormPrinter.Gui_FP.Gui.Controls.GroupPanel
    Friend WithEvents RMB_Format As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents RMB_Font As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents RMB_Formularschablone As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents RMB_ForeColor As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents LB_newElement As System.Windows.Forms.ListBox
    Friend WithEvents FLP_ElementProperties As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents P_TextAlign As System.Windows.Forms.Panel
    Friend WithEvents RMB_AlignRight As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
End Class
End Namespace
