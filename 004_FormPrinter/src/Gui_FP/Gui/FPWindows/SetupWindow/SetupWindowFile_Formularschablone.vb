' Lets the user pick or replace the background template of one workspace page and then rotate it,
' on two tabs of the formular setup window. The working list is seeded with one entry: a renderer
' over a clone of the page's current background, or Nothing. The dialog swaps that entry.
' CompleteSetup pushes the entry to the page, and AbortSetup disposes the list. Going back to the
' first tab reseeds the list and drops any choice made.
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.Utils
Namespace Gui_FP.Gui.FPWindows.SetupWindow
Public Class SetupWindowFile_Formularschablone
    Inherits FormularPageSetupWindowFile
    Implements ISetupWindow_ContainsFormularschablone

    Public Overrides ReadOnly Property SetupWindowClass() As System.Type
        Get
            Return GetType(SetupWindowFormular)
        End Get
    End Property

    Public Sub New(ByVal PageReference As AppWorkspace.AppWorkspace.AppWorkspacePage)
        MyBase.New("Formularschablone", PageReference)

        SaveCompressed = True

        SetInitialSchablone()
    End Sub

    Protected Overrides Function GetSetupTabs() As System.Collections.Generic.IEnumerable(Of System.Windows.Forms.TabPage)
        With DirectCast(SetupWindow, SetupWindowFormular)
            Return New TabPage() {.TP_Formularschablone, .TP_BildDrehen}
        End With
    End Function

    Public Overrides ReadOnly Property CanGoOnButtonVisible() As Boolean
        Get
            ' Hidden on the template tab at index 0, so only the rotate tab at index 1 shows the
            ' button; as the last tab, it is titled "Fertig stellen".
            If CurrentSetupTab Is DirectCast(SetupWindow, SetupWindowFormular).TP_Formularschablone Then Return False

            Return MyBase.CanGoOnButtonVisible
        End Get
    End Property

    Public ReadOnly Property Format() As USize Implements ISetupWindow_ContainsFormularschablone.Format
        Get
            Return New USize(PageReference.CanvasSize)
        End Get
    End Property

    Private ReadOnly _Formularschablonen As New AutoDisposeList(Of AppWorkspace.AppWorkspace.TurboImageRenderer)
    Public ReadOnly Property FormularSchablonen() As IList(Of AppWorkspace.AppWorkspace.TurboImageRenderer) Implements ISetupWindow_ContainsFormularschablone.FormularSchablonen
        Get
            Return _Formularschablonen
        End Get
    End Property

    Private initialFormularSchablone As TurboImageRenderer
    Public Property SaveCompressed() As Boolean Implements ISetupWindow_ContainsFormularschablone.SaveCompressed

    Public ReadOnly Property CanModifySaveCompressed() As Boolean Implements ISetupWindow_ContainsFormularschablone.CanModifySaveCompressed
        Get
            ' True only once the first entry is no longer the seeded object, meaning a new
            ' template was chosen; only then is the page's compression flag edited.
            Return initialFormularSchablone IsNot _Formularschablonen.First
        End Get
    End Property


    Public Overrides Sub MovePrevious()
        MyBase.MovePrevious()

        ' Returning to the template tab restores the page's original background, so the previous
        ' choice is dropped.
        SetInitialSchablone()
    End Sub

    Private Sub SetInitialSchablone()
        FormularSchablonen.Clear()

        FormularSchablonen.Add(If(Not PageReference.BackgroundImage Is Nothing, _
                                  New TurboImageRenderer(DirectCast(PageReference.BackgroundImage.Clone, Image)), _
                                  Nothing)
                               )

        initialFormularSchablone = FormularSchablonen.First
    End Sub

    Public Overrides Sub CompleteSetup()
        MyBase.CompleteSetup()

        ' The background is replaced when the entry is Nothing, which clears it, or when the
        ' entry's Image is a different object than the page's current background.
        If FormularSchablonen(0) Is Nothing OrElse Not Object.ReferenceEquals( _
            PageReference.BackgroundImage, _
            FormularSchablonen(0).Image) Then PageReference.SetBackgroundImage(FormularSchablonen(0))

        ' The compression choice is applied only to a newly chosen template.
        If CanModifySaveCompressed Then PageReference.SaveBGCompressed = SaveCompressed
    End Sub

    Public Overrides Sub AbortSetup()
        MyBase.AbortSetup()

        _Formularschablonen.Dispose()
    End Sub
End Class
End Namespace
