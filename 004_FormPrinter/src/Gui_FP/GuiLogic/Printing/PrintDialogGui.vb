' Base for print-dialog wrappers. A subclass implements ShowDialog with an owner and returns True
' when confirmed. The caller sets Document and the Allow flags first, and a shared helper warns
' about settings the dialog reset.
Imports System.Drawing.Printing
Imports FormPrinter.App.Common.Interactions
Imports System.Text

Namespace Gui_FP.GuiLogic.Printing
    Public MustInherit Class PrintDialogGui
        Public MustOverride Function ShowDialog(ByVal owner As IWin32Window) As Boolean

        Protected Sub New()
        End Sub

        Public Function ShowDialog() As Boolean
            Return Me.ShowDialog(Nothing)
        End Function

        'In the case that the PrintDialog automatically resets invalid form
        Protected Shared Sub ShowInvalidModificationMsg(invalidModifications As IEnumerable(Of String))
            If invalidModifications.Any Then
                Dim sb = New StringBuilder
                sb.AppendLine("Sie haben Einstellungen verändert, welche *nicht* wirksam sein werden:")
                sb.AppendLine()
                ' Each entry is followed by a blank line except the last: "A","B" gives "A", blank
                ' line, "B".
                For i = 0 To invalidModifications.Count - 1
                    sb.Append(invalidModifications(i))
                    If i < invalidModifications.Count - 1 Then
                        'Letzen Eintrag nicht verändern, damit nicht bei Copy & Paste Leerzeile einträgt.
                        sb.AppendLine()
                        sb.AppendLine()
                    End If
                Next
                Context.Interactions.InformUser(sb.ToString(), NotificationLevel.Warning)
            End If
        End Sub

        Public Overridable Property Document() As PrintDocument
        Public Overridable Property AllowSomePages() As Boolean = False
        Public Overridable Property AllowCurrentPage() As Boolean = False
        Public Overridable Property AllowSelection() As Boolean = False
        Public Overridable Property AllowPrintToFile() As Boolean = False
        ''' <summary>
        ''' Both modifications are allowed by default; a caller must switch them off explicitly.
        ''' </summary>
        Public Overridable Property AllowModifyPaperSize() As Boolean = True
        Public Overridable Property AllowModifyLandscape() As Boolean = True
    End Class
End Namespace
