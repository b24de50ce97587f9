' Holds what a print preview needs: the pages, a callback that draws one page onto a Graphics, the
' print action, and the background-rendering switches. A module helper puts focus on the first
' tab-stop control in a workspace and renumbers tab indexes first when two of them share a value.
Imports System.Drawing
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.App.Common.Utils
Imports AppWorkspace

Public Class PrintPreviewModel
    Public Property CanPrint As Boolean
    Public Property ExecutePrintAction As Action
    Public Property Pages As IEnumerable(Of AppWorkspace.AppWorkspace.AppWorkspacePage)

    Public Property Renderer As Action(Of Graphics, AppWorkspace.AppWorkspace.AppWorkspacePage)
    Public Property RenderBackground As Boolean
    Public Property CanToggleRenderBackground As Boolean
End Class

Module SelControlsExtensions

    Sub FocusFirstControl(source As AppWorkspace.AppWorkspace)
        'Fokus auf erstes Element setzen (TabIndex = 0)
        Dim selectableControls = AppWorkspaceExtensions.SelObjects(Of SelectableControlBase)(source.Pages).Where(Function(v) v.TabStop)

        'prüfen ob zwei Elemente mit gleichem TabIndex vorhanden sind
        Dim doubledIndexes =
                selectableControls.GroupBy(Function(v) v.TabIndex).Any(Function(v) v.MoreThanOne())
        ' selectableControls is a deferred query, so the OrderBy below reads TabIndex again after
        ' SortTabIndex renumbers; without this, two controls both at index 0 would tie for first
        ' place.
        If doubledIndexes Then
            'TabIndizes korrigieren
            SortTabIndex(source.Pages)
        End If

        'Steuerelement mit tiefstem Index wählen
        Dim firstControl =
                selectableControls.OrderBy(Function(v) v.TabIndex).FirstOrDefault
        If firstControl IsNot Nothing Then
            firstControl.Focused = True
        End If
    End Sub
End Module
