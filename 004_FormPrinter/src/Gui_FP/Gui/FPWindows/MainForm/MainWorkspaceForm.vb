' Holds part of the main workspace window's state as fields, with no methods of its own. The class
' implements IDataConnectMappingTab. The fields fall into groups: designer-created controls
' declared WithEvents, the page slider, database-connection data, placement of new elements, the
' active tool and merge bookkeeping, per-page sets of auto-recognized controls, a zoom-slider
' flag, page-slider width bounds, and the currently selected controls. The ReadOnly fields
' (closeGate, startupTasks, _databaseViewModel, the merge set, the three page dictionaries and the
' slider widths) have no initializers here. They can be assigned only inside a constructor of this
' class, so after construction each keeps one instance or value for the form's lifetime.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.CommonEventArgs
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Dtos
Imports FormPrinter.Commands
Imports FormPrinter.DataModels
Imports FormPrinter.Gui_Fp.Gui.FpWindows.MainForm.SubForms
Imports FormPrinter.Gui_FP.Gui.Theme
Imports Log4NetExtensions
Imports log4net
Imports AppWorkspace
Imports AppWorkspace.AdditionalControls
Imports AppWorkspace.Events
Imports FormPrinter.App.Core.License
Imports FormPrinter.App.Output
Imports FormPrinter.Commands.CommandBase
Imports FormPrinter.FP_DatabaseLayer
Imports FormPrinter.Gui_Fp.Gui.Events.EventArgs
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FullscreenImageForm = FormPrinter.Gui_FP.Gui.FPWindows.MainForm.SubForms.FullscreenImageForm
Imports SaveMode = FormPrinter.Gui_FP.Gui.Events.EventArgs.SaveMode
Imports FormPrinter.Gui_FP.Gui.Common
Imports System.Threading
Imports FormPrinter.Gui_FP.Bootstrap

Namespace Gui_FP.Gui.FPWindows.MainForm

    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public NotInheritable Class MainWorkspaceForm
        Inherits System.Windows.Forms.Form
        Implements IDataConnectMappingTab

        'Die IContainer-Komponente wird vom Windows Form-Designer benötigt.

        Friend WithEvents RMB_AlignCenter As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
        ''' <summary>
        ''' Declaring these controls WithEvents lets Handles clauses in other parts of this partial
        ''' class bind to their events. Assigning a new control to one of these fields moves those
        ''' handlers to the new instance.
        ''' </summary>
        Friend WithEvents RMB_AlignLeft As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
        Friend WithEvents FLP_MaxLength As Windows.Forms.FlowLayoutPanel
        Friend WithEvents FLP_Format As Windows.Forms.FlowLayoutPanel
        Friend WithEvents Label7 As Windows.Forms.Label
        Friend WithEvents TT_InfoForList As Windows.Forms.ToolTip
        Friend WithEvents TSM_Zoom As Windows.Forms.ToolStripMenuItem
        Friend WithEvents PB_EPBlende As Windows.Forms.PictureBox
        Friend WithEvents RMB_PrintOptions As Gui.Controls.RibbonMenuButton
        Friend WithEvents PictureBox1 As Windows.Forms.PictureBox
        Friend WithEvents L_NoAtrAvailable As Windows.Forms.Label
        Friend WithEvents FLP_RulerInfos As Windows.Forms.FlowLayoutPanel
        Friend WithEvents L_RulerX As Windows.Forms.Label
        Friend WithEvents L_RulerY As Windows.Forms.Label
        Friend WithEvents L_RulerWidth As Windows.Forms.Label
        Friend WithEvents L_RulerHeight As Windows.Forms.Label
        Friend WithEvents P_WrapSpacer As Windows.Forms.Panel
        Friend WithEvents PB_Spacer As Windows.Forms.PictureBox
        Friend WithEvents L_MaxCharCount As Windows.Forms.Label
        Friend WithEvents RMB_CursorTool As Gui.Controls.RibbonMenuButton
        Friend WithEvents RMB_SeperatorTool As Gui.Controls.RibbonMenuButton
        Friend WithEvents RMB_MergeTool As Gui.Controls.RibbonMenuButton
        Friend WithEvents P_AutoRecognition As Windows.Forms.Panel
        Friend WithEvents RMB_AutoRecognition As Gui.Controls.RibbonMenuButton
        Friend WithEvents LL_AutoRecognitionFont As Windows.Forms.LinkLabel
        Friend WithEvents PB_LicenseAutoRecognition As Windows.Forms.PictureBox
        Friend WithEvents TSM_PrintResultOptimization As Windows.Forms.ToolStripMenuItem
        Friend WithEvents TSM_Duplicate As Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripMenuItem5 As Windows.Forms.ToolStripSeparator
        Friend WithEvents TSM_ActivateLicense As Windows.Forms.ToolStripMenuItem
        Friend WithEvents TSM_BuyLicense As Windows.Forms.ToolStripMenuItem
        Friend WithEvents TSM_Datenbankanbindung As Windows.Forms.ToolStripMenuItem
        Friend WithEvents SP_Database As Gui.Controls.StylePanel
        Friend WithEvents B_DatabaseNewRecord As Windows.Forms.Button
        Friend WithEvents B_DatabaseSave As Windows.Forms.Button
        Friend WithEvents B_DatabaseSearch As Windows.Forms.Button
        Friend WithEvents B_DatensatzMoreManipulations As Windows.Forms.Button
        Friend WithEvents CMS_DB_Options As Windows.Forms.ContextMenuStrip
        Friend WithEvents TSM_DB_DeleteRecord As Windows.Forms.ToolStripMenuItem
        Friend WithEvents RMB_SuggestedValues As Gui.Controls.RibbonMenuButton
        Friend WithEvents PB_Spacer2 As Windows.Forms.PictureBox
        Friend WithEvents LS_LeftBarShadow As Gui.Controls.LeftShadow
        Friend WithEvents CB_SkipForPrintAndExport As Windows.Forms.CheckBox
        Friend WithEvents FLP_Ausrichtung As Windows.Forms.FlowLayoutPanel
        Friend WithEvents Label2 As Windows.Forms.Label
        Friend WithEvents RMB_RotateLeft As Gui.Controls.RibbonMenuButton
        Friend WithEvents RMB_RotateRight As Gui.Controls.RibbonMenuButton

#Region "Members"

        ''' <summary>
        ''' Although declared outside the designer block, the page slider is also WithEvents, so its
        ''' events can be handled with Handles clauses the same way.
        ''' </summary>
        Friend WithEvents PS_PageSlider As PageSlider
        Private introductionToolTip As PictureBox
        Private loadFileByStartup As Boolean
        ''' <summary>
        ''' A ManualResetEvent stays signaled after Set until Reset is called. Any thread waiting on
        ''' it blocks while it is unsignaled, and every waiter is released at once when it is set.
        ''' </summary>
        Private ReadOnly closeGate As ManualResetEvent
        Private ReadOnly startupTasks As StartupTasks

#End Region

#Region "Properties"
        Private FlagUpdateControlDependingFunctionality As Boolean

        ''' <summary>
        ''' The German text tells the user to close the table and reopen this form to open the table
        ''' without write protection. It adds that a computer restart may be needed if the table is
        ''' not visibly open.
        ''' </summary>
        Private Const DCReadOnlyInfo As String =
                          "Um die Tabelle ohne Schreibschutz zu öffnen, schließen Sie die Tabelle und öffnen Sie dieses " &
                          "Formular anschließend erneut. Wenn die Tabelle nicht sichtbar geöffnet ist, hilft vermutlich " &
                          "nur ein Neustart des Computers, um die Blockarde zu lösen."

        Private _dataConnectSetupFileData As ISetupFileForMappingTab
        ''' <summary>
        ''' Boolean fields start as False, so this flag reads as inactive until code sets it.
        ''' </summary>
        Private dataConenctMappingTabActive As Boolean
        Private ReadOnly _databaseViewModel As DatabaseViewModel
#End Region

#Region "New Element Area"
        Private Const TABMARGINTOP As Integer = 3
        Private _GP_NE_HoverTab As NEAT_Tab
        ''' <summary>
        ''' This is a nullable Integer and stays Nothing until a value is stored. That lets code
        ''' tell a position not yet recorded apart from a recorded left edge of zero.
        ''' </summary>
        Private initialFLPLLeft As Integer?
        ''' <summary>
        ''' Point is a structure, so before the first assignment this holds (0, 0), never Nothing.
        ''' </summary>
        Private newElementMouseDownPos As Point
        Private _newElemenByClick As Boolean
        ''' <summary>
        ''' Can be nothing if none selected
        ''' </summary>
        Private _newElementSelItem As SelControlToolboxEntry
#End Region
#Region "Tools"
        Private _SelectedTool As Tool
        Private mergeLine As MergeLine
        Private mergeStartTb As SelTextBox
        ''' <summary>
        ''' As a HashSet, this ignores a control that is already present. Add returns False in that
        ''' case, so the same control cannot be counted twice in a merge.
        ''' </summary>
        Private ReadOnly mergeObjects As HashSet(Of SelectableControlBase)
        ''' <summary>
        ''' Each page maps to its own set of controls, so results for one page never mix with
        ''' another's. Reading a missing page through the indexer throws KeyNotFoundException, while
        ''' TryGetValue returns False instead.
        ''' </summary>
        Private ReadOnly autoRecognizedCheckboxes As Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))
        Private ReadOnly autoRecognizedLineTBs As Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))
        Private ReadOnly autoRecognizedRectTBs As Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelectableControlBase))
#End Region
#Region "Databank View"
        Private flagUpdateMaxCharLength As Boolean
#End Region
#Region "Zoom"
        Private ChangingZoomByZoomSlider As Boolean
#End Region

#Region "PageSlider"
        ''' <summary>
        ''' These ReadOnly widths stay 0 unless a constructor assigns them. Any comparison against
        ''' them then uses 0 as the bound.
        ''' </summary>
        Private ReadOnly Collapsed_PageSlider_Threshold As Integer
        Private ReadOnly Min_PageSlider_Width As Integer
        Private ReadOnly Max_PageSlider_Width As Integer
#End Region

#Region "Selected Form Element Fields"
        ''' <summary>
        ''' This array field is Nothing until assigned, which is a different state from an empty
        ''' array. Code reading it must handle both.
        ''' </summary>
        Private _SelectedFocusedControls As SelectableControlBase()
#End Region
    End Class

End Namespace
