Imports FormPrinter.Gui_FP.Gui.Controls
Imports AppWorkspace
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core
Imports FormPrinter.Gui_FP.Gui.WorkspaceArea
Imports FormPrinter.Gui_FP.GuiLogic.ScanAssitantLogic
Imports FormPrinter.Gui_FP.GuiLogic.ScanAssitantLogic.ScanAssistantOperationsEnum

Namespace Gui_FP.Gui.FPWindows.SetupWindow
''' <summary>
''' Setup Windows. Werden vom Benutzer im Anschluss einer von ihm ausgelösten Aktion
''' ausgefüllt. Ohne Aktion, kein Setup Window auch kein SetupWindowFile!
''' 
''' Die Setup Windows sind als Datensammler im Programm integriert. Mit einer
''' Aktion werden Informationen angefordert. Dennoch kann ein selbiges Setup Window
''' auch von einer anderen Aktion aufgerufen werden.
''' 
''' Lösung: Eigenständige Instanzen, die identische Eigenschaften besitzen und Daten gleichermaßen 
''' aufnehmen, klassifiziert als SetupWindowFile. Analog zu den Dialogen. Aktion und Dialog sind somit
''' Kapselklasse/Interface des Dialoges. 
''' 
''' Fazit: Wo der Dialog als Datenempfänger des Contextes eine Schnittstelle zur eigensändigen Instanz 
''' verliert (Bsp.: SelectScannerDialog), wird ein Handler in DialogOperation eingebunden. Der Handler 
''' hält eine Kopie der Referenz des Caller-Contextes und kann dem Dialog Antworten schicken
''' 
''' Kapselklasse nicht mehr ausweichen, wenn mehrere SetupWindow eine Funktion gleichermaßen ausführen
''' Alternative Vorgehen: HasSetupTabs Interface ist überflüssig. Setup Window erzeugen und IList(Of TabPage) abfragen
''' </summary>
Public MustInherit Class SetupWindowFile
    Private _SetupWindow As SetupWindowBase

    ''' <summary>
    ''' The window type this step is shown in. GetSetupTabs DirectCasts SetupWindow to it, so
    ''' assigning any other window type throws InvalidCastException.
    ''' </summary>
    Public MustOverride ReadOnly Property SetupWindowClass() As System.Type

    ''' <summary>
    ''' Called from the SetupWindow setter after the field is stored, so implementations may read
    ''' SetupWindow. The order of the returned pages is the order of the steps.
    ''' </summary>
    Protected MustOverride Function GetSetupTabs() As System.Collections.Generic.IEnumerable(Of System.Windows.Forms.TabPage)

    ''' <summary>
    ''' Disposable
    ''' </summary>
    Public Overridable Property SetupWindow() As SetupWindowBase
        Get
            Return _SetupWindow
        End Get
        Set(ByVal value As SetupWindowBase)
            ' Must be stored before GetSetupTabs runs, because every implementation reads
            ' SetupWindow.
            _SetupWindow = value

            ' The tab list is rebuilt on every assignment, but CurrentSetupTabIndex is not reset,
            ' so a reassigned window keeps the old position.
            SetupTabs = New List(Of TabPage)(Me.GetSetupTabs)
        End Set
    End Property

    Public Sub New(ByVal Title As String)
        _Title = Title
    End Sub

    ''' <summary>
    ''' Empty until SetupWindow is assigned. With no tabs, CurrentSetupTab at index 0 throws from
    ''' the List indexer.
    ''' </summary>
    Private _SetupTabs As New List(Of TabPage)
    ''' <summary>
    ''' Disposable
    ''' </summary>
    Protected Property SetupTabs() As List(Of TabPage)
        Get
            Return _SetupTabs
        End Get
        Set(ByVal value As List(Of TabPage))
            _SetupTabs = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at the first tab. Nothing in this class sets -1; only a subclass can.
    ''' </summary>
    Private _CurrentSetupTabIndex As Integer = 0
    ''' <summary>
    ''' -1 -> Has no Tabs
    ''' </summary>
    Protected Property CurrentSetupTabIndex() As Integer
        Get
            Return _CurrentSetupTabIndex
        End Get
        Set(ByVal value As Integer)
            _CurrentSetupTabIndex = value
        End Set
    End Property

    Public Overridable ReadOnly Property IsLastTab() As Boolean
        Get
            ' With 3 tabs the last index is 2. With no tabs this is true only at index -1.
            Return CurrentSetupTabIndex = SetupTabs.Count - 1
        End Get
    End Property

    Public ReadOnly Property CurrentSetupTab() As TabPage
        Get
            ' Only -1 maps to Nothing. Any other index outside the list throws.
            If CurrentSetupTabIndex > -1 Then
                Return SetupTabs(CurrentSetupTabIndex)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Enthält er mehrere Unterseiten, die in einem TabContainer angezeigt werden, so kann dieser Kontrolle durch MoveNext() und MovePrevious() gesteuert werden
    ''' </summary>
    Public Overridable Sub MoveNext()
        ' Throws instead of clamping, so callers check IsLastTab before moving on.
        If IsLastTab Then Throw New IndexOutOfRangeException("Die letzte Seite wurde bereits erreicht")

        CurrentSetupTabIndex += 1
    End Sub

    ''' <summary>
    ''' Enthält er mehrere Unterseiten, die in einem TabContainer angezeigt werden, so kann dieser Kontrolle durch MoveNext() und MovePrevious() gesteuert werden
    ''' </summary>
    Public Overridable Sub MovePrevious()
        ' Index 0 cannot go back, so the first tab never has a previous step.
        If Not CanGoBack Then Throw New IndexOutOfRangeException("Es kann nicht zurückgegangen werden")
        CurrentSetupTabIndex -= 1
    End Sub

    Private _Title As String
    ''' <summary>
    ''' Titel des Setup Windows
    ''' </summary>
    Public Overridable ReadOnly Property Title() As String
        Get
            Return _Title
        End Get
    End Property

    Public Overridable ReadOnly Property CanGoBack() As Boolean
        Get
            Return CurrentSetupTabIndex > 0
        End Get
    End Property

    ''' <summary>
    ''' Enthält: Gibt an, ob er alle Informationen enthält, die der Setup-Window Benutzer erfassen muss
    ''' </summary>
    Public Overridable ReadOnly Property CanGoOn() As Boolean
        Get
            ' By default every step counts as filled in. Subclasses restrict this.
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property CanGoOnButtonVisible() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property GoOnButtonTitle() As String
        Get
            ' The caption depends only on position, not on CanGoOn.
            If IsLastTab Then Return "Fertig stellen"

            Return "Weiter"
        End Get
    End Property

    ''' <summary>
    ''' Das SetupWindow wird als Dialog angezeigt. Je Owner des Dialoges werden die
    ''' Dialoge zu einer Gruppe zusammengefast. Durch einen Close Klick auf den Owner
    ''' werden auch alle abhängigen Dialoge geschlossen. Wird auf diese Art (per Klick auf
    ''' X) das Setup Window geschlossen, soll es als gespeichert gelten? Boolean Flag
    ''' kann hier eingestellt werden. Ein nicht vollständiges SetupWindow, das geschlossen wird
    ''' würde anderenfalls wieder verschwinden oder dazu führen, dass das File unvollständig in den 
    ''' Kontext gelangt. Der CancelButton oder AbortButton kann zur Hilfe genommen werden
    ''' </summary>
    Public Overridable ReadOnly Property CompleteSetupByCloseButtonClick() As Boolean
        Get
            ' By default, closing with X does not count as completing the setup.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Stays None until CompleteSetup or AbortSetup runs. Whichever ran last decides the result.
    ''' </summary>
    Private _dialogResult As DialogResult = DialogResult.None
    Public ReadOnly Property DialogResult() As DialogResult
        Get
            Return _dialogResult
        End Get
    End Property

    ''' <summary>
    ''' Wird aufgerufen, nachdem:
    ''' [Weiter]-Button geklickt wurde und es ist der letzte Tab (Rest, löst nur GoOnButtonClick aus)
    ''' [Fertig stellen]-Button geklickt wurde
    ''' </summary>
    Public Overridable Sub CompleteSetup()
        ' Overrides must call this, or DialogResult stays None or Abort.
        _dialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Wird aufgerufen, wenn:
    ''' Setup Window mit dem x (ohne Speichern) oder Abbrechen-Button geschlossen wurde oder
    ''' das Setup wegen Fehler abgebrochen wird
    ''' </summary>
    Public Overridable Sub AbortSetup()
        _dialogResult = Windows.Forms.DialogResult.Abort
    End Sub
End Class

''' <summary>
''' Step that edits one project. The reference is fixed at construction.
''' </summary>
Public MustInherit Class FormularSetupWindowFile
    Inherits SetupWindowFile

    Private ReadOnly _FormularReference As FormularProject
    Public Sub New(ByVal Title As String, ByVal FormularReference As FormularProject)
        MyBase.New(Title)

        _FormularReference = FormularReference
    End Sub

    Protected ReadOnly Property FormularReference() As FormularProject
        Get
            Return _FormularReference
        End Get
    End Property
End Class

''' <summary>
''' Step that edits one existing page. The reference is fixed at construction.
''' </summary>
Public MustInherit Class FormularPageSetupWindowFile
    Inherits SetupWindowFile

    Private ReadOnly _PageReference As AppWorkspace.AppWorkspace.AppWorkspacePage
    Public Sub New(ByVal Title As String, ByVal PageReference As AppWorkspace.AppWorkspace.AppWorkspacePage)
        MyBase.New(Title)

        _PageReference = PageReference
    End Sub

    Protected ReadOnly Property PageReference() As AppWorkspace.AppWorkspace.AppWorkspacePage
        Get
            Return _PageReference
        End Get
    End Property
End Class
End Namespace
