' Runs a standard save dialog and, only once that is confirmed, a second small modal form that
' shows the chosen path above the caller's options control. The path is returned only when both
' are confirmed, and Nothing otherwise. The properties are read as inputs when ShowDialog starts
' and are then overwritten with the user's choice, so callers read the chosen file type from
' FilterIndex afterwards.
Namespace Gui_FP.Gui.Dialogs
   ''' <summary>
   ''' Save dialog with extra options: createCustomControls makes the control with the options
   ''' (e.g. a check box), which is shown with the chosen file name after the file dialog;
   ''' getResultFromCustomControls reads it once the user confirms.
   ''' </summary>
   Public Class SaveFileDialogEx
      Private ReadOnly createCustomControls As Func(Of Control)
      Private ReadOnly getResultFromCustomControls As Action(Of Control)

      Public Sub New(createCustomControls As Func(Of Control), getResultFromCustomControls As Action(Of Control))
         Me.createCustomControls = createCustomControls
         Me.getResultFromCustomControls = getResultFromCustomControls
      End Sub

      Public Property Title As String = ""
      Public Property Filter As String = ""
      Public Property FilterIndex As Integer = 1
      Public Property FileName As String = ""
      Public Property InitialDirectory As String = ""

      ''' <summary> The chosen path, or Nothing on cancel. </summary>
      Public Function ShowDialog(owner As IWin32Window) As String
         Using dialog As New SaveFileDialog With {
            .Title = Title, .Filter = Filter, .FilterIndex = FilterIndex, .FileName = FileName,
            .AddExtension = True, .OverwritePrompt = True}
            If Not String.IsNullOrEmpty(InitialDirectory) Then dialog.InitialDirectory = InitialDirectory
            ' Cancelling the file dialog returns before the options control is built, so neither
            ' delegate is called.
            If dialog.ShowDialog(owner) <> DialogResult.OK Then Return Nothing
            FileName = dialog.FileName
            FilterIndex = dialog.FilterIndex
         End Using

         ' Without a factory, or when the factory returns Nothing, the confirmed path is returned
         ' at once and no options form appears.
         If createCustomControls Is Nothing Then Return FileName
         Dim custom = createCustomControls()
         If custom Is Nothing Then Return FileName

         ' Optionen zum gewählten Pfad abfragen
         Using optionsForm As New Form With {
            .Text = Title, .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False,
            .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent, .AutoSize = True,
            .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Padding = New Padding(10)}
            Dim layout As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True}
            Dim ok As New Button With {.Text = "Speichern", .DialogResult = DialogResult.OK}
            Dim cancel As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel}
            Dim buttons As New FlowLayoutPanel With {.AutoSize = True}
            buttons.Controls.AddRange({ok, cancel})
            ' A MaximumSize with height 0 limits only the width, so a long path wraps at 460
            ' pixels instead of widening the auto-sized form.
            layout.Controls.Add(New Label With {.Text = FileName, .AutoSize = True, .MaximumSize = New Size(460, 0)})
            layout.Controls.Add(custom)
            layout.Controls.Add(buttons)
            optionsForm.Controls.Add(layout)
            optionsForm.AcceptButton = ok
            optionsForm.CancelButton = cancel
            ' Cancelling here returns Nothing even though the file dialog was confirmed. The
            ' reader is called only on Speichern, while the control is still alive inside the
            ' Using block.
            If optionsForm.ShowDialog(owner) <> DialogResult.OK Then Return Nothing
            If getResultFromCustomControls IsNot Nothing Then getResultFromCustomControls(custom)
         End Using
         Return FileName
      End Function
   End Class
End Namespace
