' Modal dialog asking which print settings to save: each button handler stores its choice in a
' field and closes the form, and ShowDialog returns that field after the modal loop ends.
Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Unterschied zu MessageBoxes: 
''' "Noch frage anzeigen" nicht vorgesehen
''' </summary>
Public Class MsgBoxForSavePrintSetings
    ''' <summary>
    ''' Only the button handlers set this; closing the form another way returns the value left here.
    ''' </summary>
    Private result As SavePrintSettingsResult

    Public Function ShowDialog() As SavePrintSettingsResult
        Me.Text = Context.MsgBoxÜberschrift
        ' Blocks until the form closes, so result is read after the choice.
        MyBase.ShowDialog()
        Return result
    End Function

#Region "Constructor"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

#End Region

    Private Sub CL_SaveAll_Click(sender As Object, e As EventArgs) Handles CL_SaveAll.Click
        ' Set before Close so the value is ready when ShowDialog returns.
        result = SavePrintSettingsResult.SaveAll
        Me.Close()
    End Sub

    Private Sub CL_SaveOnlyPrintConfiguration_Click(sender As Object, e As EventArgs) Handles CL_SaveOnlyPrintConfiguration.Click
        result = SavePrintSettingsResult.SavePrintConfigurationOnly
        Me.Close()
    End Sub

    Private Sub CL_NoSave_Click(sender As Object, e As EventArgs) Handles CL_NoSave.Click
        result = SavePrintSettingsResult.SaveNone
        Me.Close()
    End Sub

    Private Sub B_Abort_Click(sender As Object, e As EventArgs) Handles B_Abort.Click
        result = SavePrintSettingsResult.Abort
        Me.Close()
    End Sub
End Class
End Namespace
