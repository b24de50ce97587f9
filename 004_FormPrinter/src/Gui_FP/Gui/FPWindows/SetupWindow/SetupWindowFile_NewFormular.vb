' Drives creation of a new formular across format, template and rotate tabs, building on the
' format setup. The constructor turns off undo/redo and clears the inherited Format to Nothing. It
' then adds a placeholder page in the project's current format and may offer scanner calibration.
' CompleteSetup first writes the chosen format to the project through the base, then replaces all
' pages with one page per collected template. AbortSetup disposes the templates. Both paths turn
' undo/redo back on.
Imports FormPrinter.Gui_FP.Gui.Controls
Imports AppWorkspace
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.Gui_FP.Gui.WorkspaceArea
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.App.Core
Imports FormPrinter.Gui_FP.GuiLogic

Namespace Gui_FP.Gui.FPWindows.SetupWindow
Public Class SetupWindowFile_NewFormular
    Inherits SetupWindowFile_Format
    Implements ISetupWindow_ContainsFormularschablone

    Public Sub New(ByVal FormularReference As FormularProject)
        MyBase.New("neues Formular", FormularReference)

        SaveCompressed = True

        Me.FormularReference.EnableUndoRedo = False

        MyBase.Format = Nothing

        ' The placeholder uses the project's existing format because Format was just cleared.
        ' CompleteSetup later removes it, but an abort leaves it in the project.
        AddPage(FormularReference.Format)

        'Wenn der Scanner nicht kalibriert ist, wird angeboten, die Kalibrierung zu starten
        SetupWindowFile_Kalibrierung.CheckShowScannerKalibrierung()
    End Sub

    Public Overrides ReadOnly Property SetupWindowClass() As System.Type
        Get
            Return GetType(SetupWindowFormular)
        End Get
    End Property

    Protected Overrides Function GetSetupTabs() As System.Collections.Generic.IEnumerable(Of System.Windows.Forms.TabPage)
        With DirectCast(SetupWindow, SetupWindowFormular)
            Return New TabPage() {.TP_Format, .TP_Formularschablone, .TP_BildDrehen}
        End With
    End Function

    Public Overrides ReadOnly Property CanGoOnButtonVisible() As Boolean
        Get
            ' Hidden on the template tab at index 1 of 3, and shown on the format and rotate tabs.
            If CurrentSetupTab Is DirectCast(SetupWindow, SetupWindowFormular).TP_Formularschablone Then Return False

            Return MyBase.CanGoOnButtonVisible
        End Get
    End Property

    Private ReadOnly _Formularschablonen As New AutoDisposeList(Of AppWorkspace.AppWorkspace.TurboImageRenderer)
    Public ReadOnly Property FormularSchablonen() As IList(Of AppWorkspace.AppWorkspace.TurboImageRenderer) Implements ISetupWindow_ContainsFormularschablone.FormularSchablonen
        Get
            Return _Formularschablonen
        End Get
    End Property

    Public Shadows ReadOnly Property Format() As USize Implements ISetupWindow_ContainsFormularschablone.Format
        Get
            ' Exposes the nullable base format as a plain USize for the template interface.
            Return MyBase.Format
        End Get
    End Property

    Public Property SaveCompressed() As Boolean Implements ISetupWindow_ContainsFormularschablone.SaveCompressed

    Public ReadOnly Property CanModifySaveCompressed() As Boolean Implements ISetupWindow_ContainsFormularschablone.CanModifySaveCompressed
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub CompleteSetup()
        MyBase.CompleteSetup()

        ' Clearing first drops the placeholder. For example, two templates yield exactly two pages
        ' in the chosen format, each taking the SaveCompressed value at the time it is added.
        FormularReference.Pages.Clear()
        Dim aFormularSchablone As TurboImageRenderer
        For Each aFormularSchablone In FormularSchablonen
            AddPage(MyBase.Format, aFormularSchablone)
        Next aFormularSchablone

        FormularReference.EnableUndoRedo = True
    End Sub

    Public Overrides Sub AbortSetup()
        MyBase.AbortSetup()

        _Formularschablonen.Dispose()

        FormularReference.EnableUndoRedo = True
    End Sub

    Private Sub AddPage(ByVal Format As Size, Optional ByVal FormularSchablone As TurboImageRenderer = Nothing)
        Dim aPage As New AppWorkspacePage(Format, Context.CanvasMargin)
        aPage.SaveBGCompressed = SaveCompressed
        aPage.SetBackgroundImage(FormularSchablone)
        aPage.CanvasMargin = Context.CanvasMargin

        FormularReference.Pages.Add(aPage)

        ' Refreshes the main form so the added page is painted right away.
        Context.MainForm.Update()
    End Sub
End Class
End Namespace
