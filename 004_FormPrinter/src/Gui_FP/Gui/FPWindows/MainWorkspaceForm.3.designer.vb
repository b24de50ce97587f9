Imports FormPrinter.CommandCommonPool
Imports FormPrinter.AlgorithmCommonPool
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.FPWindows.FontDialog
Imports FormPrinter.Matrix_FP.Linear_Algebra
Imports FormPrinter.Gui_FP.Gui
Imports FormPrinter.Gui_FP.Gui.SelControls.CheckBoxes
Imports FormPrinter.AlgorithmCommonPool.Math
Imports AppWorkspace.my.Language.String_Language.SharedFunctions


Namespace Gui_FP.Gui.FPWindows
Partial Public Class MainWorkspaceForm
    Inherits System.Windows.Forms.Form
    Implements SetupWindow.IDataConnectMappingTab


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
    ''' <summary>
    ''' Contains the properties of the selected Elements Arroudn the Edit Panel
    ''' </summary>
    Friend WithEvents FLP_ElementProperties As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents P_TextAlign As System.Windows.Forms.Panel
    Friend WithEvents RMB_AlignRight As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents RMB_AlignCenter As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents RMB_AlignLeft As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents FLP_MaxLength As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FLP_Format As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TT_InfoForList As System.Windows.Forms.ToolTip
    Friend WithEvents LS_LeftBarShadow As FormPrinter.Gui_FP.Gui.Controls.LeftShadow
    Friend WithEvents TSM_Zoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PB_EPBlende As System.Windows.Forms.PictureBox

    Friend WithEvents RMB_PrintOptions As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents L_NoAtrAvailable As System.Windows.Forms.Label
    Friend WithEvents FLP_RulerInfos As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents L_RulerX As System.Windows.Forms.Label
    Friend WithEvents L_RulerY As System.Windows.Forms.Label
    Friend WithEvents L_RulerWidth As System.Windows.Forms.Label
    Friend WithEvents L_RulerHeight As System.Windows.Forms.Label
    Friend WithEvents P_WrapSpacer As System.Windows.Forms.Panel
    Friend WithEvents CB_CharWidthFixed As System.Windows.Forms.CheckBox
    Friend WithEvents PB_Spacer As System.Windows.Forms.PictureBox
    Friend WithEvents L_MaxCharCount As System.Windows.Forms.Label
    Friend WithEvents RMB_CursorTool As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents RMB_SeperatorTool As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents RMB_MergeTool As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents P_AutoRecognition As System.Windows.Forms.Panel
    Friend WithEvents RMB_AutoRecognition As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents LL_AutoRecognitionFont As System.Windows.Forms.LinkLabel
    Friend WithEvents PB_LicenseAutoRecognition As System.Windows.Forms.PictureBox

    Public ReadOnly Property Workspace As AppWorkspace.AppWorkspace
        Get
            Return AWS_Main
        End Get
    End Property

    Public ReadOnly Property IsRunning As Boolean
        Get
            Return _IsRunning
        End Get
    End Property

    Friend WithEvents PS_PageSlider As AppWorkspace.AdditionalControls.PageSlider

    Public Sub New()
        _IsRunning = False
        LoadFileByStartup = False
        loadCloseOrder = New System.Threading.ManualResetEvent(False)
        FlagUpdateControlDependingFunctionality = False
        dataConenctMappingTabActive = False
        _GP_NE_HoverTab = NEAT_Tab.None
        _newElemenByClick = False
        _newElementSelItem = Nothing
        _SelectedTool = Tool.Cursor
        mergeLine = Nothing
        mergeStartTb = Nothing
        mergeObjects = New HashSet(Of SelectableControlBase)()
        autoRecognizedCheckboxes = New Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))()
        autoRecognizedLineTBs = New Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))()
        autoRecognizedRectTBs = New Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))()
        flagUpdateMaxCharLength = False
        ChangingZoomByZoomSlider = False
        _SelectedFocusedControls = New SelectableControlBase() {}

        If Context.MainForm Is Nothing Then Context.MainForm = Me
        InitializeComponent()
        PGH_LeftBar.DisplayPanelIndex = 0
        PS_PageSlider = New AppWorkspace.AdditionalControls.PageSlider(AWS_Main, Max_PageSlider_Width) With {.Dock = DockStyle.Fill, .Parent = SC_Pages_Workspace.Panel1}
        KeyPreview = True
    End Sub

End Class
End Namespace
