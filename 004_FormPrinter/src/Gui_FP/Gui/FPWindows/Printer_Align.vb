Imports FormPrinter.App.Core.Configuration

Namespace Gui_FP.Gui.FPWindows
Partial Public Class Printer_Align


    ' Der aktuell ausgewählte Drucker
    ' Dieser Drucker måß auch generell sein
    ' So müssen wir nicht überprüfen, ob es sich um externe Drucker handelt,
    ' da man externe Drucker sowieso nicht ausrichten kann
    ReadOnly refPrinter As String

    Private _HoverAlign As Control
    ' Wird bei evtl. Mouse oder Focus over temporär geändert
    Private Property HoverAlign As Control
        Set(value As Control)
            ' Assigning the same control again skips the repaint of all options.
            If value Is HoverAlign Then Return

            _HoverAlign = value
            UpdateApearance()
        End Set
        Get
            Return _HoverAlign
        End Get
    End Property

    Private _SelectedAlign As Control
    Private Property SelectedAlign As Control
        Set(value As Control)
            If value Is SelectedAlign Then Return

            _SelectedAlign = value
            UpdateApearance()
        End Set
        Get
            Return _SelectedAlign
        End Get
    End Property

    ''' <summary>
    ''' The order of this list defines the stored values: position plus one, so PB_Left is 1 and
    ''' PB_ContinousPaper is 4.
    ''' </summary>
    ReadOnly alignControls As New List(Of Control)
    Private Sub New(ByVal refPrinter As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        '''''''''''''''''''''' Auflistung der Möglichen Aligns in alignControls
        alignControls.AddRange({PB_Left, PB_Center, PB_Right,
                                PB_ContinousPaper})

        '''''''''''''''''''''''''''''''' Standartisierende Verarbeitung der alignControls
        '' Auch diese stellen zum Einen die Aufzählung der verschiedenen
        '' Möglichkeiten dar, und passen sonst ihr Aussehen nur je nach
        '' hover oder selected zustand an.

        Dim index = -1
        For Each al In alignControls
            index += 1

            ''' Was sich an Tab-Orders bei den einzelnen Controls geändert hat,
            '''   bereinigen wir hier
            al.TabStop = True
            ' This gives the four pictures tab positions 2, 4, 6 and 8, e.g. index 3 gives 8.
            al.TabIndex = 2 + index * 2 ' Erstes Element soll an Pos 2 kommen. Nur die Fokussier barkeit

            AddHandler al.MouseEnter, Sub(sender As Object, e As EventArgs)
                                          HoverAlign = sender
                                      End Sub
            AddHandler al.MouseLeave, Sub(sender As Object, e As EventArgs)
                                          ' No LostFocus handler exists, so a hover set by focus
                                          ' stays until a mouse leave or another focus changes it.
                                          HoverAlign = Nothing
                                      End Sub

            AddHandler al.Click, Sub(sender As Object, e As EventArgs)
                                     SelectedAlign = sender
                                 End Sub

            AddHandler al.GotFocus, Sub(sender As Object, e As EventArgs)
                                        HoverAlign = sender
                                    End Sub
            AddHandler al.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                       If e.KeyCode = Keys.Return Then
                                           SelectedAlign = sender
                                       End If
                                   End Sub
        Next

        '''''''''''''''''''''''' Die SelectedAlign für den refPrinter festlegen
        Me.refPrinter = refPrinter
        Me.L_Printer.Text = "Drucker: " & Me.refPrinter

        Dim pa = Context.Config.PrinterPaperAlign(Me.refPrinter)    ' Man kann keine Methode als ByRef Übergeben...
        If pa <> Settings.PaperAligns.Unknown Then
            ' Stored values 1 to 4 map to list positions 0 to 3, and Math.Min sends anything above
            ' 4 to the continuous paper picture, e.g. 5 gives index 3. The field is set directly
            ' because UpdateApearance runs right after.
            _SelectedAlign = alignControls(Math.Min(4, pa) - 1)
        End If

        UpdateApearance()
    End Sub

    Public Shared Overloads Function ShowDialog(refPrinter As String, Optional owner As System.Windows.Forms.IWin32Window = Nothing) As DialogResult
        Using window As New Printer_Align(refPrinter)
            ' The cast calls the Form instance ShowDialog, not this shared overload of the same
            ' name. Using disposes the window once the dialog closes.
            Return DirectCast(window, Form).ShowDialog(owner)
        End Using
    End Function

    '''''''''''''''''''''' Erledigung der Aufgabe
    Private Sub B_Abbrechen_Click(sender As Object, e As EventArgs) Handles B_Abbrechen.Click
        Close()
    End Sub

    Private Sub B_Ok_Click(sender As Object, e As EventArgs) Handles B_Ok.Click

        ' With no selection, IndexOf gives -1, so SelIndex becomes 0 and is compared against
        ' Unknown.
        Dim SelIndex = alignControls.IndexOf(SelectedAlign) + 1 ' Bei nicht auffientem wert ist es 0
        If SelIndex = Settings.PaperAligns.Unknown Then         ' Dann ist es so erwüscht!
            MsgBox("Bitte legen Sie die Ausrichtung fest, indem Sie auf diese klicken.",
                    MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Context.MsgBoxÜberschrift)
            Return
        End If

        ' Normale PaperAlign ist ja nun bekannt. Aber Endlosdrucker wird zusätzlich abgefragt
        Dim PaperAlign As Settings.PaperAligns = SelIndex

        If PaperAlign >= 4 Then
            ' The continuous-paper dialog stores the alignment (horizontal or vertical) itself,
            ' so this form only checks the result afterwards.
            Using EndlospapierSettings As New ContinuousPaperSettings(refPrinter)
                EndlospapierSettings.CB_UseContinuousPaper.Checked = True
                ' Cancelling there keeps this form open with the sketch still selected.
                If DirectCast(EndlospapierSettings, Form).ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
            End Using
            ' If that dialog left the printer unset, the selection is cleared and this form
            ' stays open.
            If Context.Config.PrinterPaperAlign(refPrinter) = Settings.PaperAligns.Unknown Then
                SelectedAlign = Nothing
                Return
            End If
        Else
            Context.Config.PrinterPaperAlign(Me.refPrinter) = PaperAlign
            Context.Config.Save_async()
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Updated das Aussehen der Optionen, die durch HoverAlign und SelectedAlign bestimmt werden
    ''' </summary>
    Private Sub UpdateApearance()
        For Each a In alignControls
            ' A selected option keeps its colour even while hovered.
            a.BackColor = If(a Is SelectedAlign, Color.FromArgb(255, 128, 0),
                                If(a Is HoverAlign, Color.FromArgb(255, 192, 128),
                                    Color.LightGray))
        Next
    End Sub

End Class
End Namespace
