Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MsgCheckBox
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
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PB_Icon = New System.Windows.Forms.PictureBox()
        Me.L_Text = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CB_nichtanzeigen = New System.Windows.Forms.CheckBox()
        Me.B_OK = New System.Windows.Forms.Button()
        CType(Me.PB_Icon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PB_Icon
        '
        Me.PB_Icon.Image = Global.FormPrinter.My.Resources.Resources.information
        Me.PB_Icon.Location = New System.Drawing.Point(24, 26)
        Me.PB_Icon.Margin = New System.Windows.Forms.Padding(0)
        Me.PB_Icon.Name = "PB_Icon"
        Me.PB_Icon.Size = New System.Drawing.Size(36, 36)
        Me.PB_Icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PB_Icon.TabIndex = 0
        Me.PB_Icon.TabStop = False
        '
        'L_Text
        '
        Me.L_Text.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Text.Location = New System.Drawing.Point(62, 26)
        Me.L_Text.Name = "L_Text"
        Me.L_Text.Size = New System.Drawing.Size(393, 68)
        Me.L_Text.TabIndex = 1
        Me.L_Text.Text = "Wenn Sie das Formular manuell eingescannt haben, achten Sie bitte darauf, dass Si" & _
    "e keine Bereiche mit eingescannt haben, die nicht zum Formular gehören. Dies wür" & _
    "de zu Ungenauigkeiten führen."
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel1.Controls.Add(Me.CB_nichtanzeigen)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 97)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(467, 48)
        Me.Panel1.TabIndex = 2
        '
        'CB_nichtanzeigen
        '
        Me.CB_nichtanzeigen.AutoSize = True
        Me.CB_nichtanzeigen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_nichtanzeigen.Location = New System.Drawing.Point(24, 14)
        Me.CB_nichtanzeigen.Name = "CB_nichtanzeigen"
        Me.CB_nichtanzeigen.Size = New System.Drawing.Size(227, 19)
        Me.CB_nichtanzeigen.TabIndex = 0
        Me.CB_nichtanzeigen.Text = "&Diesen Hinweis nicht mehr anzeigen"
        Me.CB_nichtanzeigen.UseVisualStyleBackColor = True
        '
        'B_OK
        '
        Me.B_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OK.Location = New System.Drawing.Point(374, 110)
        Me.B_OK.Name = "B_OK"
        Me.B_OK.Size = New System.Drawing.Size(86, 27)
        Me.B_OK.TabIndex = 0
        Me.B_OK.Text = "&OK"
        Me.B_OK.UseVisualStyleBackColor = True
        '
        'MsgCheckBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(467, 145)
        Me.Controls.Add(Me.L_Text)
        Me.Controls.Add(Me.B_OK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PB_Icon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MsgCheckBox"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormPrinter - Ein kleiner Tipp"
        CType(Me.PB_Icon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PB_Icon As System.Windows.Forms.PictureBox
    Friend WithEvents L_Text As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CB_nichtanzeigen As System.Windows.Forms.CheckBox
    Friend WithEvents B_OK As System.Windows.Forms.Button
End Class
End Namespace
