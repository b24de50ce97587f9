' Lets the user choose whether one printer uses continuous paper, and in which orientation, stored
' per printer name in Context.Config. The constructor fills the controls from the stored
' alignment. OK writes the choice back and starts an asynchronous save, while every other way of
' closing leaves the setting unchanged and reports Abort.
Namespace Gui_FP.Gui.FPWindows
''' <summary>
''' Ein Dialog, der die printer-spezifischen Einstellungen für einen ausgewählten
''' Drucker anzeigt.
''' </summary>
Public Class ContinuousPaperSettings
  Private ReadOnly printerName As String

  Private ReadOnly Property PrinterAlign As Settings.PaperAligns
    Get
      ' Read from the configuration on every access; nothing is cached here.
      Return Context.Config.PrinterPaperAlign(printerName)
    End Get
  End Property

  Public Shared Function ShowDialog(ByVal printerName As String, Optional ByVal Owner As IWin32Window = Nothing) As System.Windows.Forms.DialogResult
    Using dialog As New ContinuousPaperSettings(printerName)
      ' Casting to Form calls the inherited instance ShowDialog rather than this shared overload,
      ' and the Using block disposes the dialog once it closes.
      Return DirectCast(dialog, System.Windows.Forms.Form).ShowDialog(Owner)
    End Using
  End Function

  Private Sub New()
    Me.InitializeComponent()
  End Sub

  Public Sub New(ByVal printerName As String)
    Me.New()
    If printerName Is Nothing Then Throw New ArgumentNullException("printerName")
    Me.printerName = printerName
    ' The state is loaded before the handlers are attached, so setting the check box raises no
    ' UpdateAppearance, and the explicit call afterwards enables or disables the group box.
    Me.InitializeState()
    Me.RegisterEvents()
    Me.UpdateAppearance()
  End Sub

  Private Sub RegisterEvents()
    AddHandler Me.PB_Horizontal.Click, Sub() Me.RB_Horizontal.Checked = True
    AddHandler Me.PB_Vertical.Click, Sub() Me.RB_Vertical.Checked = True
    AddHandler Me.CB_UseContinuousPaper.CheckedChanged, AddressOf Me.UpdateAppearance
  End Sub

  Private Sub InitializeState()
    Me.L_CurrentPrinterName.Text = String.Format("Drucker: {0}", Me.printerName)
    Me.CB_UseContinuousPaper.Checked = (
     (Me.PrinterAlign = Settings.PaperAligns.ContinuousPaperHorizontal) Or
     (Me.PrinterAlign = Settings.PaperAligns.ContinuousPaperVertical)
    )
    ' For any alignment other than the two continuous ones, the box stays unchecked and neither
    ' radio button is set here.
    If Me.CB_UseContinuousPaper.Checked Then
      If (Me.PrinterAlign = Settings.PaperAligns.ContinuousPaperHorizontal) Then
        Me.RB_Horizontal.Checked = True
      Else
        Me.RB_Vertical.Checked = True
      End If
    End If
  End Sub

  Private Sub B_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_OK.Click
    Dim align As Settings.PaperAligns = Settings.PaperAligns.Unknown

    ' An unchecked box, or a checked box with no orientation selected, both store Unknown.
    If Me.CB_UseContinuousPaper.Checked Then
      If Me.RB_Horizontal.Checked Then
        align = Settings.PaperAligns.ContinuousPaperHorizontal
      ElseIf Me.RB_Vertical.Checked Then
        align = Settings.PaperAligns.ContinuousPaperVertical
      End If
    End If
    Context.Config.PrinterPaperAlign(Me.printerName) = align
    Context.Config.save_async()
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub B_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Abbrechen.Click
    Me.Close()
  End Sub

  Private Sub ContinuousPaperSettings_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' Cancel and the window's close box both end here, so the result is Abort, not Cancel.
    If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
      Me.DialogResult = System.Windows.Forms.DialogResult.Abort
    End If
  End Sub

  Private Sub UpdateAppearance()
    Me.GB_ContinuousPaperLandscape.Enabled = Me.CB_UseContinuousPaper.Checked
  End Sub
End Class

End Namespace
