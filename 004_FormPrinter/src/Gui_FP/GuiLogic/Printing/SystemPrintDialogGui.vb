' Shows the Windows print dialog for a PrintDocument and undoes orientation or paper size changes
' that the caller has forbidden. ShowDialog wraps the work: any exception is logged, shown to the
' user as a warning and turned into False. The inner method snapshots orientation and paper size,
' shows the dialog through ShowDialogCore, and after OK restores forbidden changes before telling
' the user. Restores go to both the document's page settings and the printer settings' defaults.
' Document must be set before showing.
Imports System.Drawing.Printing
Imports System.Text
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.Utils

Namespace Gui_FP.GuiLogic.Printing
    Public Class SystemPrintDialogGui

        Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "Printing")

        ''' <summary>
        ''' When False, forbidden changes are still reverted, but no message is shown.
        ''' </summary>
        Public Property InformUserAfterResetInvalidModifications As Boolean = True

        ''' <summary>
        ''' Required; the dialog edits this document's settings in place.
        ''' </summary>
        Public Overridable Property Document As PrintDocument
        Public Overridable Property AllowSomePages As Boolean = False
        Public Overridable Property AllowCurrentPage As Boolean = False
        Public Overridable Property AllowSelection As Boolean = False
        Public Overridable Property AllowPrintToFile As Boolean = False
        ''' <summary>
        ''' When False, a paper size chosen in the dialog is reverted after OK.
        ''' </summary>
        Public Overridable Property AllowModifyPaperSize As Boolean = True
        Public Overridable Property AllowModifyLandscape As Boolean = True

        Public Function ShowDialog() As Boolean
            Return ShowDialog(Nothing)
        End Function

        ''' <summary>
        ''' Returns True only when the user confirmed with OK and no exception occurred.
        ''' </summary>
        Public Function ShowDialog(owner As System.Windows.Forms.IWin32Window) As Boolean
            Try
                Return ShowDialogWithoutErrorHandling(owner)
            Catch ex As Exception
                logger.Error("Fehler beim Anzeigen des Druckdialogs", ex)
                Context.Interactions.InformUser("Beim Anzeigen des Druckdialogs ist ein unbekannter Fehler aufgetreten: " & vbCrLf & vbCrLf & ex.Message,
                                                NotificationLevel.Warning)
                Return False
            End Try
        End Function

        Private Function ShowDialogWithoutErrorHandling(owner As System.Windows.Forms.IWin32Window) As Boolean
            If Document Is Nothing Then Throw New InvalidOperationException("Das Document wurde nicht festgelegt.")

            ' Snapshots are taken before the dialog runs, because the dialog writes its choices
            ' straight into the document.
            Dim originalOrientation = Document.DefaultPageSettings.Landscape
            Dim originalPaperSize = Document.DefaultPageSettings.PaperSize
            Dim wasOk = ShowDialogCore(owner)

            ' On cancel nothing is reverted or reported.
            If Not wasOk Then Return False

            Dim modifiedPaperSize = Document.DefaultPageSettings.PaperSize

            ' Despite the names, each flag is True only when modifying is forbidden and the value
            ' did change, e.g. AllowModifyLandscape False with portrait switched to landscape.
            Dim landscapeModifiedButAllowedToModify As Boolean = Not AllowModifyLandscape AndAlso originalOrientation <> Document.DefaultPageSettings.Landscape
            Dim paperSizeModifiedButAllowedToModify As Boolean = Not AllowModifyPaperSize AndAlso Not originalPaperSize.NearlyEqual(modifiedPaperSize)

            If landscapeModifiedButAllowedToModify Then
                ' Both the document's page settings and the printer settings' defaults are reset,
                ' so the dialog's change survives in neither.
                Document.DefaultPageSettings.Landscape = originalOrientation
                Document.PrinterSettings.DefaultPageSettings.Landscape = originalOrientation
            End If
            If paperSizeModifiedButAllowedToModify Then
                Document.DefaultPageSettings.PaperSize = originalPaperSize
                Document.PrinterSettings.DefaultPageSettings.PaperSize = originalPaperSize
            End If

            Dim invalidModificationMessages As New List(Of String)
            If landscapeModifiedButAllowedToModify Then
                invalidModificationMessages.Add("* Ausrichtung" & vbCrLf & "Auch Formulare im Querformat müssen hochkannt in den Drucker geschoben werden, um das bestmögliche Ergebnis zu erzielen (Ausnahme nur bei Endlosdruckern möglich).")
            End If

            ' The message appears only when something was reverted and
            ' InformUserAfterResetInvalidModifications allows it.
            If invalidModificationMessages.Any() AndAlso InformUserAfterResetInvalidModifications Then
                ShowInvalidModificationMsg(invalidModificationMessages)
            End If

            Return wasOk
        End Function

        Private Function ShowDialogCore(owner As System.Windows.Forms.IWin32Window) As Boolean

            ' Using disposes the dialog after it closes; the Allow* properties are passed through
            ' as given.
            Using printDialog As New System.Windows.Forms.PrintDialog()

                printDialog.Document = Document
                printDialog.AllowSomePages = AllowSomePages
                printDialog.AllowCurrentPage = AllowCurrentPage
                printDialog.AllowSelection = AllowSelection
                printDialog.AllowPrintToFile = AllowPrintToFile
                printDialog.ShowNetwork = True
                ' UseEXDialog selects the newer Windows print dialog style.
                printDialog.UseEXDialog = True

                Dim dr As System.Windows.Forms.DialogResult = printDialog.ShowDialog(owner)
                ' Any result other than OK, such as Cancel, counts as not confirmed.
                Return dr = System.Windows.Forms.DialogResult.OK
            End Using
        End Function

        Private Shared Sub ShowInvalidModificationMsg(invalidModifications As IEnumerable(Of String))
            If invalidModifications.Any Then
                Dim sb As New StringBuilder()

                sb.AppendLine("Sie haben Einstellungen verändert, welche *nicht* wirksam sein werden:")
                sb.AppendLine()
                ' Entries are separated by one blank line, with none after the last; e.g. two
                ' entries give the header, a blank line, the first, a blank line, then the second.
                For i = 0 To invalidModifications.Count - 1
                    sb.Append(invalidModifications(i))
                    If i < invalidModifications.Count - 1 Then
                        sb.AppendLine()
                        sb.AppendLine()
                    End If
                Next
                ' Shown as Important, unlike the Warning level used when the dialog itself fails.
                Context.Interactions.InformUser(sb.ToString(), NotificationLevel.Important)
            End If
        End Sub


    End Class
End Namespace
