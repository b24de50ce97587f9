' Shows a modal step between printing stages that tells the user which record and page range to
' load paper for, and lets them turn printing in stages on or off. All state lives in the
' IPrintInStageModel that is passed in. A checkbox change writes to the model and then redraws the
' labels from it. The Print and Cancel buttons only set DialogResult for the caller. The
' guiUpdateInProcess flag keeps the redraw from running again while it is setting the checkbox.
Imports FormPrinter.Gui_FP.GuiLogic.OutputTasks

Namespace Gui_FP.Gui.FPWindows
Public Class PrintInStageView
    Private ReadOnly model As IPrintInStageModel
    ''' <summary>
    ''' Re-entrancy guard: UpdateGui sets CB_PrintInStages.Checked, which raises CheckedChanged,
    ''' whose handler calls UpdateGui again.
    ''' </summary>
    Private guiUpdateInProcess As Boolean = False

    Public Sub New(model As IPrintInStageModel)
        If model Is Nothing Then Throw New ArgumentNullException("model")
        Me.model = model

        ' The designer controls must exist before RegisterEvents attaches handlers to them.
        Me.InitializeComponent()

        RegisterEvents()
    End Sub

    ''' <summary>
    ''' The labels are filled only once the form is shown, so they reflect the model at display
    ''' time.
    ''' </summary>
    Private Sub PrintAssistant_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        UpdateGui()
    End Sub

    Private Sub B_Print_Click(sender As Object, e As EventArgs) Handles B_Print.Click
        ' The caller reads OK versus Cancel to decide whether to continue printing.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub B_Cancel_Click(sender As Object, e As EventArgs) Handles B_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RegisterEvents()
        RegisterCb(CB_PrintInStages, Sub(val) model.PrintInStages = val)
    End Sub

    Private Sub RegisterCb(cb As CheckBox, storeAction As Action(Of Boolean))
        AddHandler cb.CheckedChanged, Sub(sender, e)
                                          ' The value is stored in the model before redrawing, so
                                          ' the display is always derived from the model and not
                                          ' from the control.
                                          storeAction.Invoke(sender.Checked)
                                          UpdateGui()
                                      End Sub
    End Sub

    ''' <summary>
    ''' Aktualisiert alle Control-Inhalte auf dem GUI, sodass diese
    '''  die Daten aus dem Modell enthalten
    ''' </summary>
    Private Sub UpdateGui()
        ' Skips the nested call caused by setting Checked below; the outer call finishes the
        ' redraw.
        If guiUpdateInProcess Then Return
        guiUpdateInProcess = True

        CB_PrintInStages.Visible = model.CanModifyPrintInStages
        CB_PrintInStages.Checked = model.PrintInStages

        Dim headtext As New System.Text.StringBuilder

        ' Example: record "A" with page number shown gives "Datensatz "A", "; without page number
        ' it gives "Datensatz "A" " with a trailing space before " drucken".
        If model.CurrentRecord IsNot Nothing Then headtext.Append(String.Format("Datensatz ""{0}""{1} ", model.CurrentRecord, If(model.DisplayCurrentPageNumber, ",", "")))
        If model.DisplayCurrentPageNumber Then
            ' Equal bounds print a single page, e.g. "Seite 3"; otherwise a range, e.g. "Seite 3 -
            ' 5".
            If model.CurrentPageNumberFrom = model.CurrentPageNumberTo Then
                headtext.Append(String.Format("Seite {0}", model.CurrentPageNumberFrom))
            Else
                headtext.Append(String.Format("Seite {0} - {1}", model.CurrentPageNumberFrom, model.CurrentPageNumberTo))
            End If
        End If
        L_CurrentPrintJob.Text = headtext.ToString & " drucken"

        ' Reuses the same head text, so with record "A" and page 3 it reads "…legen Sie das Papier
        ' für Datensatz "A", Seite 3 in den Drucker…".
        L_Description.Text = String.Format("Bitte legen Sie {0}{1} in den Drucker und fahren Sie dann mit dem Drucken fort.",
                                           If(model.CurrentRecord IsNot Nothing, "das Papier für ", ""),
                                           headtext.ToString)
        guiUpdateInProcess = False
    End Sub

End Class
End Namespace
