' A modal message form with a "do not show again" checkbox. One ShowDialog overload shows any text
' and title; the other picks text, title and icon for a settings flag and shows only while that
' flag is true. When the form closes with OK, that overload clears the flag and saves the
' settings. FormClosing turns the checkbox state into the dialog result, so OK always means the
' box was ticked.
Imports FormPrinter.App.Core.Configuration

Namespace Gui_FP.Gui.FPWindows
Public Class MsgCheckBox
    ''' <summary>
    ''' Shows the given text and title without touching any setting; the returned result is OK only
    ''' if the checkbox was ticked when the form closed.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal promp As String, Optional ByVal title As String = "") As DialogResult
        Me.L_Text.Text = promp
        Me.Text = title
        Return MyBase.ShowDialog()

    End Function

    ''' <summary>
    ''' Does nothing while the flag is false, so once the user ticks the checkbox this message stays
    ''' hidden for that flag.
    ''' </summary>
    Friend Overloads Sub ShowDialog(ByVal dialog As Settings.FlagProperties)
        If Context.Config(dialog) = True Then
            Select Case dialog
                Case Settings.FlagProperties.MsgBildÖffnenBereich
                    L_Text.Text = "Wenn Sie das Formular manuell eingescannt haben, achten Sie bitte darauf, dass Sie keine Bereiche mit eingescannt haben, die nicht zum Formular gehören. Dies würde zu Ungenauigkeiten führen."
                    Me.Text = Context.MsgBoxÜberschrift & " - Bitte beachten Sie..."
                    Me.PB_Icon.Image = My.Resources.Resources.StatusInformation_32x
                Case Settings.FlagProperties.ShowScanneinweisung
                    L_Text.Text = "Bitte legen Sie das Formular in die linke untere Ecke des Scanners."
                    Me.Text = Context.MsgBoxÜberschrift & " - Bitte beachten Sie..."
                    Me.PB_Icon.Image = My.Resources.Resources.StatusInformation_32x
                Case Settings.FlagProperties.MsgWrongPrintFormat
                    L_Text.Text = "Das Papierformat konnte dem Drucker nicht hinzugefügt werden." & vbNewLine &
                                  "Je nach Bauart bedruckt der Drucker das Formular nun nicht richtig. In diesem Fall ist der Drucker für dieses Format offenbar nicht geeignet."
                    Me.Text = Context.MsgBoxÜberschrift
                    PB_Icon.Image = My.Resources.Resources.StatusWarning_32x
                ' Flags without a message here throw, but only when their setting is true; with a
                ' false setting an unsupported flag passes silently.
                Case Else
                    Throw New ArgumentException("Der angegebene Dialogtyp ist in dieser Methode nicht implementiert.")
            End Select
            ' The result is set in FormClosing, so OK here means the checkbox was ticked, whether
            ' the form closed through the button or the frame.
            If MyBase.ShowDialog() = DialogResult.OK Then
                Context.Config(dialog) = False
                Context.Config.Save_async()
            End If
        End If
    End Sub

    ' Ein Abbruch wenn der Rahmen geschlossen wird ebenso
    Private Sub MsgCheckBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Me.DialogResult = If(CB_nichtanzeigen.Checked, DialogResult.OK, DialogResult.Cancel)
    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which decides the dialog result.
    ''' </summary>
    Private Sub B_OK_Click(sender As Object, e As EventArgs) Handles B_OK.Click
        Me.Close()
    End Sub

End Class
End Namespace
