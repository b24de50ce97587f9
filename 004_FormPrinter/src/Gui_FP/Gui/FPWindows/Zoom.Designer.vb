Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Zoom
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.NUP_Custom = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RB_Custom = New System.Windows.Forms.RadioButton()
        Me.RB_WindowZoomFactor = New System.Windows.Forms.RadioButton()
        Me.RB_50 = New System.Windows.Forms.RadioButton()
        Me.RB_75 = New System.Windows.Forms.RadioButton()
        Me.RB_100 = New System.Windows.Forms.RadioButton()
        Me.RB_200 = New System.Windows.Forms.RadioButton()
        Me.RB_300 = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.B_Accept = New System.Windows.Forms.Button()
        Me.B_Cancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NUP_Custom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.NUP_Custom)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.RB_Custom)
        Me.GroupBox1.Controls.Add(Me.RB_WindowZoomFactor)
        Me.GroupBox1.Controls.Add(Me.RB_50)
        Me.GroupBox1.Controls.Add(Me.RB_75)
        Me.GroupBox1.Controls.Add(Me.RB_100)
        Me.GroupBox1.Controls.Add(Me.RB_200)
        Me.GroupBox1.Controls.Add(Me.RB_300)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(-2, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(234, 187)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Zoommodus"
        '
        'NUP_Custom
        '
        Me.NUP_Custom.Location = New System.Drawing.Point(146, 152)
        Me.NUP_Custom.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.NUP_Custom.Minimum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.NUP_Custom.Name = "NUP_Custom"
        Me.NUP_Custom.Size = New System.Drawing.Size(48, 21)
        Me.NUP_Custom.TabIndex = 7
        Me.NUP_Custom.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(192, 157)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 15)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "%"
        '
        'RB_Custom
        '
        Me.RB_Custom.AutoSize = True
        Me.RB_Custom.Location = New System.Drawing.Point(21, 156)
        Me.RB_Custom.Name = "RB_Custom"
        Me.RB_Custom.Size = New System.Drawing.Size(124, 19)
        Me.RB_Custom.TabIndex = 6
        Me.RB_Custom.TabStop = True
        Me.RB_Custom.Text = "&Benutzerdefiniert: "
        Me.RB_Custom.UseVisualStyleBackColor = True
        '
        'RB_WindowZoomFactor
        '
        Me.RB_WindowZoomFactor.AutoSize = True
        Me.RB_WindowZoomFactor.Location = New System.Drawing.Point(21, 134)
        Me.RB_WindowZoomFactor.Name = "RB_WindowZoomFactor"
        Me.RB_WindowZoomFactor.Size = New System.Drawing.Size(134, 19)
        Me.RB_WindowZoomFactor.TabIndex = 5
        Me.RB_WindowZoomFactor.TabStop = True
        Me.RB_WindowZoomFactor.Text = "An &Fenster anpassen"
        Me.RB_WindowZoomFactor.UseVisualStyleBackColor = True
        '
        'RB_50
        '
        Me.RB_50.AutoSize = True
        Me.RB_50.Location = New System.Drawing.Point(21, 112)
        Me.RB_50.Name = "RB_50"
        Me.RB_50.Size = New System.Drawing.Size(53, 19)
        Me.RB_50.TabIndex = 4
        Me.RB_50.TabStop = True
        Me.RB_50.Text = "&50 %"
        Me.RB_50.UseVisualStyleBackColor = True
        '
        'RB_75
        '
        Me.RB_75.AutoSize = True
        Me.RB_75.Location = New System.Drawing.Point(21, 90)
        Me.RB_75.Name = "RB_75"
        Me.RB_75.Size = New System.Drawing.Size(53, 19)
        Me.RB_75.TabIndex = 3
        Me.RB_75.TabStop = True
        Me.RB_75.Text = "&75 %"
        Me.RB_75.UseVisualStyleBackColor = True
        '
        'RB_100
        '
        Me.RB_100.AutoSize = True
        Me.RB_100.Location = New System.Drawing.Point(21, 68)
        Me.RB_100.Name = "RB_100"
        Me.RB_100.Size = New System.Drawing.Size(60, 19)
        Me.RB_100.TabIndex = 2
        Me.RB_100.TabStop = True
        Me.RB_100.Text = "&100 %"
        Me.RB_100.UseVisualStyleBackColor = True
        '
        'RB_200
        '
        Me.RB_200.AutoSize = True
        Me.RB_200.Location = New System.Drawing.Point(21, 46)
        Me.RB_200.Name = "RB_200"
        Me.RB_200.Size = New System.Drawing.Size(60, 19)
        Me.RB_200.TabIndex = 1
        Me.RB_200.TabStop = True
        Me.RB_200.Text = "20&0 %"
        Me.RB_200.UseVisualStyleBackColor = True
        '
        'RB_300
        '
        Me.RB_300.AutoSize = True
        Me.RB_300.Location = New System.Drawing.Point(21, 24)
        Me.RB_300.Name = "RB_300"
        Me.RB_300.Size = New System.Drawing.Size(60, 19)
        Me.RB_300.TabIndex = 0
        Me.RB_300.TabStop = True
        Me.RB_300.Text = "&300 %"
        Me.RB_300.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Zoom
        Me.PictureBox1.Location = New System.Drawing.Point(22, 63)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(202, 53)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'B_Accept
        '
        Me.B_Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Accept.Location = New System.Drawing.Point(16, 200)
        Me.B_Accept.Name = "B_Accept"
        Me.B_Accept.Size = New System.Drawing.Size(87, 28)
        Me.B_Accept.TabIndex = 2
        Me.B_Accept.Text = "&OK"
        Me.B_Accept.UseVisualStyleBackColor = True
        '
        'B_Cancel
        '
        Me.B_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Cancel.Location = New System.Drawing.Point(118, 200)
        Me.B_Cancel.Name = "B_Cancel"
        Me.B_Cancel.Size = New System.Drawing.Size(87, 28)
        Me.B_Cancel.TabIndex = 3
        Me.B_Cancel.Text = "&Abbrechen"
        Me.B_Cancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(-5, 200)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(233, 37)
        Me.Panel1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(19, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(188, 48)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Zoomen Sie das Formular schnell über die untere rechte Ecke des FormPrinters."
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.StatusInformation_16x
        Me.PictureBox2.Location = New System.Drawing.Point(0, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 9
        Me.PictureBox2.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Location = New System.Drawing.Point(1, 234)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(233, 125)
        Me.Panel2.TabIndex = 4
        '
        'Zoom
        '
        Me.AcceptButton = Me.B_Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancel
        Me.ClientSize = New System.Drawing.Size(219, 348)
        Me.Controls.Add(Me.B_Cancel)
        Me.Controls.Add(Me.B_Accept)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Zoom"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zoom"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.NUP_Custom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RB_300 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents RB_Custom As RadioButton
    Friend WithEvents RB_WindowZoomFactor As RadioButton
    Friend WithEvents RB_50 As RadioButton
    Friend WithEvents RB_75 As RadioButton
    Friend WithEvents RB_100 As RadioButton
    Friend WithEvents RB_200 As RadioButton
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents B_Accept As Button
    Friend WithEvents B_Cancel As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents NUP_Custom As NumericUpDown
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Panel2 As Panel
End Class
End Namespace
