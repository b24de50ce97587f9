Namespace Gui_FP.Gui.FPWindows
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class Printer_align
        Inherits System.Windows.Forms.Form

        'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Wird vom Windows Form-Designer benötigt.

        'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
        'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
        'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.PB_Left = New System.Windows.Forms.PictureBox
            Me.PB_Center = New System.Windows.Forms.PictureBox
            Me.PB_Right = New System.Windows.Forms.PictureBox
            Me.Label2 = New System.Windows.Forms.Label
            Me.Label3 = New System.Windows.Forms.Label
            Me.Label4 = New System.Windows.Forms.Label
            Me.B_Ok = New System.Windows.Forms.Button
            Me.B_Abbrechen = New System.Windows.Forms.Button
            Me.Label5 = New System.Windows.Forms.Label
            Me.L_Printer = New System.Windows.Forms.Label
            Me.Label1 = New System.Windows.Forms.Label
            Me.PB_ContinousPaper = New System.Windows.Forms.PictureBox
            Me.Label6 = New System.Windows.Forms.Label
            CType(Me.PB_Left, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PB_Center, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PB_Right, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PB_ContinousPaper, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'PB_Left
            '
            Me.PB_Left.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.PB_Left.BackColor = System.Drawing.Color.White
            Me.PB_Left.Cursor = System.Windows.Forms.Cursors.Hand
            Me.PB_Left.Image = Global.FormPrinter.My.Resources.Resources.Printer_left
            Me.PB_Left.Location = New System.Drawing.Point(27, 64)
            Me.PB_Left.Name = "PB_Left"
            Me.PB_Left.Size = New System.Drawing.Size(180, 197)
            Me.PB_Left.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
            Me.PB_Left.TabIndex = 0
            Me.PB_Left.TabStop = False
            '
            'PB_Center
            '
            Me.PB_Center.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.PB_Center.Cursor = System.Windows.Forms.Cursors.Hand
            Me.PB_Center.Image = Global.FormPrinter.My.Resources.Resources.Printer_center
            Me.PB_Center.Location = New System.Drawing.Point(227, 64)
            Me.PB_Center.Name = "PB_Center"
            Me.PB_Center.Size = New System.Drawing.Size(180, 197)
            Me.PB_Center.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
            Me.PB_Center.TabIndex = 1
            Me.PB_Center.TabStop = False
            '
            'PB_Right
            '
            Me.PB_Right.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.PB_Right.BackColor = System.Drawing.Color.White
            Me.PB_Right.Cursor = System.Windows.Forms.Cursors.Hand
            Me.PB_Right.Image = Global.FormPrinter.My.Resources.Resources.Printer_right
            Me.PB_Right.Location = New System.Drawing.Point(426, 64)
            Me.PB_Right.Name = "PB_Right"
            Me.PB_Right.Size = New System.Drawing.Size(180, 197)
            Me.PB_Right.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
            Me.PB_Right.TabIndex = 2
            Me.PB_Right.TabStop = False
            '
            'Label2
            '
            Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label2.AutoSize = True
            Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.Location = New System.Drawing.Point(90, 264)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(44, 16)
            Me.Label2.TabIndex = 3
            Me.Label2.Text = "Links"
            '
            'Label3
            '
            Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label3.AutoSize = True
            Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label3.Location = New System.Drawing.Point(283, 264)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(65, 16)
            Me.Label3.TabIndex = 5
            Me.Label3.Text = "Zentriert"
            '
            'Label4
            '
            Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label4.AutoSize = True
            Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label4.Location = New System.Drawing.Point(488, 264)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(56, 16)
            Me.Label4.TabIndex = 7
            Me.Label4.Text = "Rechts"
            '
            'B_Ok
            '
            Me.B_Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.B_Ok.Location = New System.Drawing.Point(577, 293)
            Me.B_Ok.Name = "B_Ok"
            Me.B_Ok.Size = New System.Drawing.Size(111, 30)
            Me.B_Ok.TabIndex = 9
            Me.B_Ok.Text = "&Ok"
            Me.B_Ok.UseVisualStyleBackColor = True
            '
            'B_Abbrechen
            '
            Me.B_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.B_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.B_Abbrechen.Location = New System.Drawing.Point(694, 293)
            Me.B_Abbrechen.Name = "B_Abbrechen"
            Me.B_Abbrechen.Size = New System.Drawing.Size(111, 30)
            Me.B_Abbrechen.TabIndex = 10
            Me.B_Abbrechen.Text = "&Abbrechen"
            Me.B_Abbrechen.UseVisualStyleBackColor = True
            '
            'Label5
            '
            Me.Label5.AutoSize = True
            Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
            Me.Label5.Location = New System.Drawing.Point(23, 9)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(386, 21)
            Me.Label5.TabIndex = 0
            Me.Label5.Text = "Wo kommt das bedruckte Formular aus dem Drucker?"
            '
            'L_Printer
            '
            Me.L_Printer.AutoSize = True
            Me.L_Printer.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.L_Printer.ForeColor = System.Drawing.Color.Green
            Me.L_Printer.Location = New System.Drawing.Point(24, 33)
            Me.L_Printer.Name = "L_Printer"
            Me.L_Printer.Size = New System.Drawing.Size(107, 17)
            Me.L_Printer.TabIndex = 1
            Me.L_Printer.Text = "Drucker: HP F300"
            '
            'Label1
            '
            Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label1.AutoSize = True
            Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.75!)
            Me.Label1.Location = New System.Drawing.Point(24, 299)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(225, 17)
            Me.Label1.TabIndex = 8
            Me.Label1.Text = "Klicken Sie auf die zutreffende Skizze."
            '
            'PB_ContinousPaper
            '
            Me.PB_ContinousPaper.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.PB_ContinousPaper.BackColor = System.Drawing.Color.White
            Me.PB_ContinousPaper.Cursor = System.Windows.Forms.Cursors.Hand
            Me.PB_ContinousPaper.Image = Global.FormPrinter.My.Resources.Resources.ContinuousPaperPrinter
            Me.PB_ContinousPaper.Location = New System.Drawing.Point(625, 64)
            Me.PB_ContinousPaper.Name = "PB_ContinousPaper"
            Me.PB_ContinousPaper.Size = New System.Drawing.Size(180, 197)
            Me.PB_ContinousPaper.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
            Me.PB_ContinousPaper.TabIndex = 11
            Me.PB_ContinousPaper.TabStop = False
            '
            'Label6
            '
            Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label6.AutoSize = True
            Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label6.Location = New System.Drawing.Point(663, 264)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(108, 16)
            Me.Label6.TabIndex = 12
            Me.Label6.Text = "Endlosdrucker"
            '
            'Printer_align
            '
            Me.AcceptButton = Me.B_Ok
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.Color.White
            Me.CancelButton = Me.B_Abbrechen
            Me.ClientSize = New System.Drawing.Size(831, 335)
            Me.Controls.Add(Me.Label6)
            Me.Controls.Add(Me.PB_ContinousPaper)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.L_Printer)
            Me.Controls.Add(Me.Label5)
            Me.Controls.Add(Me.B_Abbrechen)
            Me.Controls.Add(Me.B_Ok)
            Me.Controls.Add(Me.Label4)
            Me.Controls.Add(Me.Label3)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.PB_Right)
            Me.Controls.Add(Me.PB_Center)
            Me.Controls.Add(Me.PB_Left)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "Printer_align"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Ausrichtung des Druckerschachtes"
            CType(Me.PB_Left, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PB_Center, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PB_Right, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PB_ContinousPaper, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
    End Class
End Namespace
