' Dialog that shows a CustomPrintDialogModel's print-in-stages mode as one of three radio buttons
' and, only on OK, writes the chosen mode back into that same model before closing.
Imports FormPrinter.Gui_FP.GuiLogic.Printing

Namespace Gui_FP.Gui.FPWindows
Public Class PrintInStagesConfigurationView
    Private ReadOnly _model As CustomPrintDialogModel

    Friend Sub New()

        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    ''' <summary>
    ''' Use this constructor, since UpdateGuiByModel and B_OK_Click both read _model, which the
    ''' parameterless one leaves unset.
    ''' </summary>
    Public Sub New(model As CustomPrintDialogModel)
        Me.New()

        Me._model = model
        UpdateGuiByModel()
    End Sub

    Private Sub UpdateGuiByModel()
        ' Each button is checked only if the mode equals its value, so any other mode leaves all
        ' three unchecked.
        Me.RB_NeverConfirm.Checked = Me._model.PrintPagesInStageConfiguration = App.Core.DataModel.PrintPagesInStageMode.NeverConfirm
        Me.RB_ConfirmEveryPage.Checked = Me._model.PrintPagesInStageConfiguration = App.Core.DataModel.PrintPagesInStageMode.ConfirmEveryPage
        Me.RB_ConfirmEveryTwoPages.Checked = Me._model.PrintPagesInStageConfiguration = App.Core.DataModel.PrintPagesInStageMode.ConfirmEveryTwoPages
    End Sub

    Private Sub B_OK_Click(sender As Object, e As EventArgs) Handles B_OK.Click
        If Me.RB_NeverConfirm.Checked Then
            Me._model.PrintPagesInStageConfiguration = App.Core.DataModel.PrintPagesInStageMode.NeverConfirm
        ElseIf Me.RB_ConfirmEveryPage.Checked Then
            Me._model.PrintPagesInStageConfiguration = App.Core.DataModel.PrintPagesInStageMode.ConfirmEveryPage
        ElseIf Me.RB_ConfirmEveryTwoPages.Checked Then
            Me._model.PrintPagesInStageConfiguration = App.Core.DataModel.PrintPagesInStageMode.ConfirmEveryTwoPages
        Else
            ' With no button checked, NeverConfirm is stored.
            Me._model.PrintPagesInStageConfiguration = App.Core.DataModel.PrintPagesInStageMode.NeverConfirm
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without touching the model, so its previous mode stays.
    ''' </summary>
    Private Sub B_Abbrechen_Click(sender As Object, e As EventArgs) Handles B_Abbrechen.Click
        Me.Close()
    End Sub
End Class
End Namespace
