' A modal form built entirely in code with fixed pixel bounds. It holds a message whose second
' sentence depends on sendErrorReport, a read-only box with the exception's full ToString text, a
' copy button and a close button. The close button is both the accept and the cancel button, so
' Enter, Escape and a click all close the form with OK.
Namespace Gui_FP.Gui.FPWindows
    ''' <summary>
    ''' Shown after an unhandled exception, before the program ends: what happened, whether an
    ''' error report was sent, and the details of the exception (to copy for the support).
    ''' </summary>
    Public Class CrashDialog
        Inherits Form

        Private ReadOnly L_Message As New Label
        Private ReadOnly TB_Details As New TextBox
        Private ReadOnly B_Copy As New Button
        Private ReadOnly B_Close As New Button

        Public Sub New(ex As Exception, sendErrorReport As Boolean)
            Text = Context.MsgBoxÜberschrift
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(520, 330)

            L_Message.SetBounds(12, 12, 496, 60)
            L_Message.Text = "Der FormPrinter hat einen unerwarteten Fehler festgestellt und muss beendet werden." & vbCrLf & vbCrLf &
                             If(sendErrorReport,
                                "Ein Fehlerbericht wurde gesendet.",
                                "Es wurde kein Fehlerbericht gesendet. Wenden Sie sich ggf. mit den folgenden Angaben an den Support.")

            TB_Details.SetBounds(12, 78, 496, 205)
            TB_Details.Multiline = True
            TB_Details.ReadOnly = True
            TB_Details.ScrollBars = ScrollBars.Both
            ' Without word wrap each stack frame stays on one line, and the horizontal scroll bar
            ' reaches the rest.
            TB_Details.WordWrap = False
            ' A Nothing exception gives an empty details box instead of a second exception.
            TB_Details.Text = If(ex Is Nothing, "", ex.ToString())

            B_Copy.SetBounds(12, 294, 160, 26)
            B_Copy.Text = "Details kopieren"
            AddHandler B_Copy.Click, Sub()
                                         Try
                                             ' Clipboard failures are swallowed so that copying
                                             ' cannot raise another exception while the program is
                                             ' already ending because of one.
                                             Clipboard.SetText(TB_Details.Text)
                                         Catch clipboardEx As Exception
                                         End Try
                                     End Sub

            B_Close.SetBounds(408, 294, 100, 26)
            B_Close.Text = "Beenden"
            B_Close.DialogResult = DialogResult.OK
            AcceptButton = B_Close
            CancelButton = B_Close

            Controls.AddRange({L_Message, TB_Details, B_Copy, B_Close})
        End Sub
    End Class
End Namespace
