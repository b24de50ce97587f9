' Lets the user pick a printer's paper alignment (left, center, right or continuous paper) by
' clicking one of four tiles, and stores it in the configuration for that printer. The private
' constructor wires the tiles to shared mouse and keyboard handlers and preselects the saved
' alignment. Those handlers only set HoverAlign or SelectedAlign, whose setters repaint through
' UpdateApearance. The dialog is opened through the shared ShowDialog, and B_Ok_Click writes the
' choice back to the configuration.
Imports FormPrinter.Gui_FP.Gui.FPWindows

Namespace Gui_FP.Gui.FPWindows
    Partial Class Printer_align

        Public Property HoverAlign As Control
            Get
                Return _HoverAlign
            End Get
            Set(ByVal value As Control)
                ' Repaints only on a real change, so repeated MouseEnter or GotFocus events on the
                ' same tile do no extra work.
                If value IsNot Me.HoverAlign Then

                    _HoverAlign = value
                    Me.UpdateApearance()
                End If
            End Set
        End Property

        Public Property SelectedAlign As Control
            Get
                Return _SelectedAlign
            End Get
            Set(ByVal value As Control)
                If value IsNot Me.SelectedAlign Then
                    _SelectedAlign = value
                    Me.UpdateApearance()
                End If
            End Set
        End Property

        Private Sub New(ByVal RefPrinter As String)
            Me.InitializeComponent()
            ' The order of this list matters: index + 1 is the PaperAligns value used in the
            ' constructor and in B_Ok_Click.
            Me.AlignControls.AddRange(New Control() {Me.PB_Left, Me.PB_Center, Me.PB_Right, Me.PB_ContinousPaper})

            For i As Integer = 0 To Me.AlignControls.Count - 1
                With Me.AlignControls(i)
                    .TabStop = True
                    ' Gives tab indexes 2, 4, 6 and 8, so the tiles are reached in list order.
                    .TabIndex = 2 + (i * 2)
                    AddHandler .MouseEnter, AddressOf Printer_alignPB_enter
                    AddHandler .MouseLeave, AddressOf Printer_alignPB_leave
                    AddHandler .Click, AddressOf Printer_alignPB_click
                    ' Focus reuses the hover handler, so tabbing to a tile highlights it as a
                    ' mouse hover would.
                    AddHandler .GotFocus, AddressOf Printer_alignPB_enter
                    AddHandler .KeyDown, AddressOf Printer_alignPB_KeyDown
                End With
            Next

            Me.RefPrinter = RefPrinter
            Me.L_Printer.Text = "Drucker: " & Me.RefPrinter

            Dim Align As Settings.PaperAligns = Context.Config.PrinterPaperAlign(RefPrinter)
            If Align <> Settings.PaperAligns.Unknown Then
                ' Maps the stored value to a tile index and caps anything above 4 at the
                ' continuous paper tile; for example, 2 gives index 1 (PB_Center). The field is
                ' set directly, so the single repaint happens on the next line.
                Me._SelectedAlign = Me.AlignControls(Math.Min(4, Align) - 1)
            End If
            Me.UpdateApearance()
        End Sub

        Public Overloads Shared Function ShowDialog(ByVal RefPrinter As String, Optional ByVal Owner As System.Windows.Forms.IWin32Window = Nothing) As Windows.Forms.DialogResult
            ' The constructor is private, so this is how the form gets created; Using disposes it
            ' once the modal call returns.
            Using aus As New Printer_align(RefPrinter)
                Return aus.ShowDialog(Owner)
            End Using
        End Function

        Private Sub B_Abbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Abbrechen.Click
            Me.Close()
        End Sub

        Private Sub B_Ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Ok.Click
            ' With no selection IndexOf gives -1, so Align becomes 0.
            Dim Align As Settings.PaperAligns = AlignControls.IndexOf(Me.SelectedAlign) + 1

            If Align = Settings.PaperAligns.Unknown Then
                MsgBox("Bitte legen Sie die Ausrichtung fest, indem Sie auf diese klicken.", MsgBoxStyle.Exclamation, Context.MsgBoxÜberschrift)
                Exit Sub
            ElseIf Align >= 4 Then
                Using EndlospapierSettings As New ContinuousPaperSettings(RefPrinter)
                    EndlospapierSettings.CB_UseContinuousPaper.Checked = True
                    If EndlospapierSettings.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
                End Using
                ' If the other dialog left the alignment unknown, the selection is cleared and the
                ' user must choose again.
                If Context.Config.PrinterPaperAlign(RefPrinter) = Settings.PaperAligns.Unknown Then
                    Me.SelectedAlign = Nothing
                    Exit Sub
                End If
            Else
                Context.Config.PrinterPaperAlign(RefPrinter) = Align
                Context.Config.save_async()
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End Sub

        Private Sub UpdateApearance()
            For Each Align As Control In Me.AlignControls
                ' A selected tile stays orange even under the mouse; a hovered tile is light
                ' orange; all others are gray.
                Align.BackColor = If(Align Is SelectedAlign, Color.FromArgb(255, 128, 0), _
                               If(Align Is HoverAlign, Color.FromArgb(255, 192, 128), _
                                   Color.LightGray))
            Next
        End Sub

#Region "Eventhandler"
        Private Sub Printer_alignPB_enter(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.HoverAlign = sender
        End Sub

        Private Sub Printer_alignPB_leave(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.HoverAlign = Nothing
        End Sub

        Private Sub Printer_alignPB_click(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.SelectedAlign = sender
        End Sub

        Private Sub Printer_alignPB_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                Me.SelectedAlign = sender
            End If
        End Sub
#End Region

    End Class
End Namespace
