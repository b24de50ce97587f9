' Edits the page format of a formular project on the single format tab of the formular setup
' window. The public constructor copies the project's format into Format, the tab edits it, and
' CompleteSetup writes it back, so an abort leaves the project unchanged.
Imports FormPrinter.Gui_FP.GuiLogic
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.FPWindows.SetupWindow
Public Class SetupWindowFile_Format
    Inherits FormularSetupWindowFile
    Implements ISetupWindow_ContainsFormat
    Public Overrides ReadOnly Property SetupWindowClass() As System.Type
        Get
            Return GetType(SetupWindowFormular)
        End Get
    End Property

    Public Sub New(ByVal FormularReference As FormularProject)
        MyBase.New("Format", FormularReference)

        Format = FormularReference.Format
    End Sub

    Protected Sub New(ByVal Title As String, ByVal FormularReference As FormularProject)
        MyBase.New(Title, FormularReference)

    End Sub


    ''' <summary>
    ''' Called from the SetupWindow setter, so the cast holds only when the assigned window is the
    ''' SetupWindowFormular that SetupWindowClass names.
    ''' </summary>
    Protected Overrides Function GetSetupTabs() As System.Collections.Generic.IEnumerable(Of System.Windows.Forms.TabPage)
        Return New TabPage() {DirectCast(SetupWindow, SetupWindowFormular).TP_Format}
    End Function

    ''' <summary>
    ''' Property since DirectCast CustomFormat not possible
    ''' </summary>
    Public Property Format As Nullable(Of USize) Implements ISetupWindow_ContainsFormat.Format

    Public Overrides Sub CompleteSetup()
        MyBase.CompleteSetup()

        ' Format must hold a value here, because Value on an empty Nullable throws.
        FormularReference.Format = Format.Value
    End Sub
End Class
End Namespace
