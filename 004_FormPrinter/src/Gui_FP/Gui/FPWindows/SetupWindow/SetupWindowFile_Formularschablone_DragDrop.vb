' Takes an image supplied by the caller and stores it as the background template of a workspace
' page after the rotate tab of the formular setup window. The constructor wraps the image in a
' renderer, or adds Nothing when no image is given, as the list's only entry. CompleteSetup always
' sets that entry as the background and applies the compression flag. AbortSetup disposes the list
' instead.
Imports AppWorkspace.AppWorkspace
Imports FormPrinter.Gui_FP.Gui.FPWindows.SetupWindow
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.Utils
Namespace Gui_FP.Gui.FPWindows.SetupWindow
Public Class SetupWindowFile_Formularschablone_DragDrop
    Inherits FormularPageSetupWindowFile
    Implements ISetupWindow_ContainsFormularschablone

    Public Sub New(ByVal PageReference As AppWorkspace.AppWorkspace.AppWorkspacePage, ByVal NewImage As Image)
        MyBase.New("Formularschablone", PageReference)

        SaveCompressed = True

        FormularSchablonen.Add(If(NewImage Is Nothing, Nothing, New TurboImageRenderer(NewImage)))
    End Sub

    Public Overrides ReadOnly Property SetupWindowClass() As System.Type
        Get
            Return GetType(SetupWindowFormular)
        End Get
    End Property

    Protected Overrides Function GetSetupTabs() As System.Collections.Generic.IEnumerable(Of System.Windows.Forms.TabPage)
        With DirectCast(SetupWindow, SetupWindowFormular)
            ' With a single tab, index 0 is already the last one, so the go-on button reads
            ' "Fertig stellen" at once.
            Return New TabPage() {.TP_BildDrehen}
        End With
    End Function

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
    Public Property SaveCompressed() As Boolean Implements ISetupWindow_ContainsFormularschablone.SaveCompressed
    Public ReadOnly Property CanModifySaveCompressed() As Boolean Implements ISetupWindow_ContainsFormularschablone.CanModifySaveCompressed
        Get
            ' Always True, because unlike the template variant there is no seeded original to
            ' compare against.
            Return True
        End Get
    End Property

    Public Overrides Sub CompleteSetup()
        MyBase.CompleteSetup()

        PageReference.SetBackgroundImage(FormularSchablonen(0))
        PageReference.SaveBGCompressed = SaveCompressed
    End Sub

    Public Overrides Sub AbortSetup()
        MyBase.AbortSetup()

        _Formularschablonen.Dispose()
    End Sub
End Class
End Namespace
