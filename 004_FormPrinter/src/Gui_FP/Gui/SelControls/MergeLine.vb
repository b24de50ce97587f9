' A SelLine that renders nothing into thumbnails and otherwise draws as its base does. It treats
' every undoable value assignment as a change, whatever the value.
Imports FormPrinter.App.Core
Imports FormPrinter.App.Core.ActionSystem
Imports FormPrinter.App.Core.OutputTasks
Imports FormPrinter.App.Formular
Imports DockStyle = AppWorkspace.AppWorkspace.DockStyle
Imports AppWorkspace.Objects
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.Gui.SelControls
Public Class MergeLine
    Inherits SelLine

    Public Sub New()

    End Sub

    Public Overrides Sub RenderObject(e As AppWorkspace.AppWorkspace.RenderEventArgs)
        If e.IsThumbnail Then
            Return
        End If

        MyBase.RenderObject(e)
    End Sub

    Protected Overrides Function CheckForChanges(Of T)(uRitem As UndoRedo.IUndoItem(Of T), value As T, Optional alternateTitle As String = Nothing) As Boolean
        Return True
    End Function

End Class

End Namespace
