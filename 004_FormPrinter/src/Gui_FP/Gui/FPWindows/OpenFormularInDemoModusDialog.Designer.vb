Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenFormularInDemoModusDialog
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
        Me.L_HeaderMsg = New System.Windows.Forms.Label()
        Me.B_OpenInDemo = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.B_BuyLicense = New System.Windows.Forms.Button()
        Me.L_NeededFeatures = New System.Windows.Forms.Label()
        Me.LL_ShowDemoReason = New System.Windows.Forms.LinkLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'L_HeaderMsg
        '
        Me.L_HeaderMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_HeaderMsg.Location = New System.Drawing.Point(120, 29)
        Me.L_HeaderMsg.Name = "L_HeaderMsg"
        Me.L_HeaderMsg.Size = New System.Drawing.Size(580, 92)
        Me.L_HeaderMsg.TabIndex = 0
        Me.L_HeaderMsg.Text = "Das Formular ""Dataconnectdemo"" wird im Demo-Modus der Professional-Edition geöffn" & _
    "et."
        '
        'B_OpenInDemo
        '
        Me.B_OpenInDemo.BackColor = System.Drawing.Color.DarkGreen
        Me.B_OpenInDemo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.B_OpenInDemo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_OpenInDemo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpenInDemo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.B_OpenInDemo.Location = New System.Drawing.Point(125, 257)
        Me.B_OpenInDemo.Name = "B_OpenInDemo"
        Me.B_OpenInDemo.Size = New System.Drawing.Size(245, 84)
        Me.B_OpenInDemo.TabIndex = 2
        Me.B_OpenInDemo.Text = "Im Demo-Modus öffnen"
        Me.B_OpenInDemo.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(121, 357)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(541, 37)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "(Im Demo-Modus können Sie Formulare nur mit Demo-Hinweis drucken)"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.ProFormular
        Me.PictureBox1.Location = New System.Drawing.Point(25, 26)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(102, 118)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'B_BuyLicense
        '
        Me.B_BuyLicense.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.B_BuyLicense.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.B_BuyLicense.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_BuyLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_BuyLicense.ForeColor = System.Drawing.Color.Black
        Me.B_BuyLicense.Location = New System.Drawing.Point(417, 257)
        Me.B_BuyLicense.Name = "B_BuyLicense"
        Me.B_BuyLicense.Size = New System.Drawing.Size(245, 84)
        Me.B_BuyLicense.TabIndex = 5
        Me.B_BuyLicense.Text = "Lizenz kaufen"
        Me.B_BuyLicense.UseVisualStyleBackColor = False
        '
        'L_NeededFeatures
        '
        Me.L_NeededFeatures.AutoSize = True
        Me.L_NeededFeatures.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_NeededFeatures.Location = New System.Drawing.Point(-4, 0)
        Me.L_NeededFeatures.Name = "L_NeededFeatures"
        Me.L_NeededFeatures.Size = New System.Drawing.Size(392, 20)
        Me.L_NeededFeatures.TabIndex = 6
        Me.L_NeededFeatures.Text = "Das Formular benötigt zum Öffnen folgende Features:"
        Me.L_NeededFeatures.Visible = False
        '
        'LL_ShowDemoReason
        '
        Me.LL_ShowDemoReason.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_ShowDemoReason.AutoSize = True
        Me.LL_ShowDemoReason.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_ShowDemoReason.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_ShowDemoReason.LinkColor = System.Drawing.Color.Black
        Me.LL_ShowDemoReason.Location = New System.Drawing.Point(-4, 0)
        Me.LL_ShowDemoReason.Name = "LL_ShowDemoReason"
        Me.LL_ShowDemoReason.Size = New System.Drawing.Size(69, 20)
        Me.LL_ShowDemoReason.TabIndex = 7
        Me.LL_ShowDemoReason.TabStop = True
        Me.LL_ShowDemoReason.Text = "Warum?"
        Me.LL_ShowDemoReason.VisitedLinkColor = System.Drawing.Color.Black
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.LL_ShowDemoReason)
        Me.Panel1.Controls.Add(Me.L_NeededFeatures)
        Me.Panel1.Location = New System.Drawing.Point(125, 134)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(537, 109)
        Me.Panel1.TabIndex = 8
        '
        'OpenFormularInDemoModusDialog
        '
        Me.AcceptButton = Me.B_OpenInDemo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(774, 394)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.B_BuyLicense)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.B_OpenInDemo)
        Me.Controls.Add(Me.L_HeaderMsg)
        Me.Controls.Add(Me.PictureBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OpenFormularInDemoModusDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_HeaderMsg As System.Windows.Forms.Label
    Friend WithEvents B_OpenInDemo As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents B_BuyLicense As System.Windows.Forms.Button
    Friend WithEvents L_NeededFeatures As System.Windows.Forms.Label
    Friend WithEvents LL_ShowDemoReason As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
End Namespace
