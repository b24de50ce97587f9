#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports AppWorkspace
Imports FormPrinter.App.Core.Data
Imports FormPrinter.App.Core.DataModel.FormularProject
Imports FormPrinter.Gui_FP.Gui.Controls
Imports FormPrinter.Gui_FP.Gui.FPObjects
Imports FormPrinter.Gui_FP.Gui.FPWindows.ElementPropertiesForms
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls
Imports FormPrinter.My.Resources
Imports UndoRedo
#End Region

Namespace Gui_FP.Gui.FPWindows

    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class MainWorkspaceForm
        Inherits System.Windows.Forms.Form
        Implements FPWindows.SetupWindow.IDataConnectMappingTab

        ''' <summary>
        ''' The required (auto-generated) designer variable.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

#Region "Variablen und Konstanten"
        ' ReSharper disable InconsistentNaming
        Private _IsRunning As Boolean
        Private IntroductionToolTip As System.Windows.Forms.PictureBox
        'WriteAPI: Wird beim Laden per StartUp ja gesetzt, aber hier nie. bzw nur einmal
        Private LoadFileByStartup As Boolean
        ''' <summary>
        ''' A ManualResetEvent stays signaled until Reset is called, so one Set releases every
        ''' thread waiting on it, not just one.
        ''' </summary>
        Private loadCloseOrder As System.Threading.ManualResetEvent
        ''' <summary>
        ''' Next window in the clipboard viewer chain, as returned by SetClipboardViewer.
        ''' IntPtr.Zero means this form is the last viewer, and nothing is forwarded. Under the
        ''' chain rules this value must be replaced when a WM_CHANGECBCHAIN message reports that
        ''' exactly this window is leaving. Any other WM_CHANGECBCHAIN message must be forwarded to
        ''' this window.
        ''' </summary>
        Private NextClipboardViewer As System.IntPtr
        ''' <summary>
        ''' German message for the user, written like the rest of the UI text. It says the linked
        ''' table is open read-only, and the user can only lift this by closing the table and
        ''' opening the form again, or by restarting the computer.
        ''' </summary>
        Private Const DCReadOnlyInfo As String = "Um die Tabelle ohne Schreibschutz zu öffnen, schließen Sie die Tabelle und öffnen Sie dieses Formular anschließend erneut. Wenn die Tabelle nicht sichtbar geöffnet ist, hilft vermutlich nur ein Neustart des Computers, um die Blockarde zu lösen."
        'WriteAPI: Wird für ein "Hot-Update" verwendet um die Controls, dessen Buttons/Funktionalität von der aktuellen Selektion auf der Seite abhängig ist, zu updaten
        Private FlagUpdateControlDependingFunctionality As Boolean
        'WriteAPI: Speichert Pfad, Dateinamen und signalisiert ob der Tab geöffnet wurde
        Private DataConnect_SetupFileData As SetupWindow.SetupWindowFile_DataConnect
        'WriteAPI: Signalisiert, ob die DC Setup Datei zurzeit geöffnet ist oder nicht
        Private dataConenctMappingTabActive As Boolean

        Private Const TABMARGINTOP As Integer = 3
        Private _GP_NE_HoverTab As NEAT_Tab

        'Wird für das Dragging verwendet
        Private initialFLPLLeft As Integer?
        Private newElementMouseDownPos As Point

        Private _newElemenByClick As Boolean 'Wir kein Dragging gemacht, sondern einfach auf das Item geklickt
        'wirft ein Beep, falls kein Drag&Drop anfängt und haltet den click in erinnerung
        Private _newElementSelItem As NewElementItem

        '0 = NULL
        '1 = Seperator
        '2 = Merge
        '3 = Checken der selektierten Controls (z.b unterschiedliches Format?)
        '4 = Merging der Textboxen
        Private _SelectedTool As Tool

        Private mergeLine As SelControls.MergeLine
        Private mergeStartTb As SelTextBox
        ''' <summary>
        ''' Each control counts only once, because a HashSet ignores duplicates. Adding a control
        ''' that is already in the set leaves the count unchanged.
        ''' </summary>
        Private mergeObjects As HashSet(Of SelControls.SelectableControlBase)

        '1 = Checkboxerkennung
        '2 = Lineare TBs Erkennung
        '4 = Rechteckige TBs Erkennung
        Private autoRecognizedCheckboxes As Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelControls.SelectableControlBase))
        ''' <summary>
        ''' Same layout as the checkbox map: one set of recognized controls for each page. Finds on
        ''' one page never mix with another page's set. The flag values 1, 2 and 4 in the comment
        ''' above are powers of two, so several kinds of recognition can be combined in one value.
        ''' </summary>
        Private autoRecognizedLineTBs As Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelControls.SelectableControlBase))
        Private autoRecognizedRectTBs As Dictionary(Of AppWorkspace.AppWorkspace.AppWorkspacePage, HashSet(Of SelControls.SelectableControlBase))

        Private flagUpdateMaxCharLength As Boolean
        Private ChangingZoomByZoomSlider As Boolean
        ''' <summary>
        ''' A width of 20 lies below the minimum of 63, so the collapsed range and the resizable
        ''' range 63 to 250 never overlap. Min_PageSlider_Width must stay at or below
        ''' Max_PageSlider_Width.
        ''' </summary>
        Private Const Collapsed_PageSlider_Threshold As Integer = 20
        Private Const Min_PageSlider_Width As Integer = 63
        Private Const Max_PageSlider_Width As Integer = 250

        Private _SelectedFocusedControls As SelControls.SelectableControlBase()
#End Region

#Region "API"
        ''' <summary>
        ''' Registers this window in the Win32 clipboard viewer chain. The return value is the
        ''' handle of the next viewer and must be kept in NextClipboardViewer, because every viewer
        ''' has to pass clipboard messages on to it. The window must be taken out of the chain again
        ''' with ChangeClipboardChain before its handle is destroyed. Otherwise the chain points at
        ''' a dead window and the viewers after it stop getting notices.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="SetClipboardViewer")>
        Protected Shared Function SetClipboardViewer(ByVal hWndNewViewer As IntPtr) As IntPtr
        End Function

        ''' <summary>
        ''' Unlinks hWndRemove from the clipboard viewer chain and joins hWndNewNext in its place.
        ''' To remove this form, pass its own handle and the stored NextClipboardViewer. Passing any
        ''' other successor would cut later viewers out of the chain.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="ChangeClipboardChain", CharSet:=CharSet.Auto)>
        Public Shared Function ChangeClipboardChain(ByVal hWndRemove As IntPtr, ByVal hWndNewNext As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' SendMessage is synchronous and returns only after the target window has handled the
        ''' message. A hung receiver therefore also blocks this thread. The wParam and lParam values
        ''' are IntPtr so that handles keep their full width in both 32-bit and 64-bit processes.
        ''' </summary>
        <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
        Public Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
        End Function
#End Region

    End Class

End Namespace
