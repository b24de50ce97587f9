Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartupDemoNotification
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
        Me.L_RemainingDays = New System.Windows.Forms.Label()
        Me.B_ActivateLicense = New System.Windows.Forms.Button()
        Me.LL_Buy = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'L_HeaderMsg
        '
        Me.L_HeaderMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_HeaderMsg.Location = New System.Drawing.Point(122, 26)
        Me.L_HeaderMsg.Name = "L_HeaderMsg"
        Me.L_HeaderMsg.Size = New System.Drawing.Size(470, 72)
        Me.L_HeaderMsg.TabIndex = 0
        Me.L_HeaderMsg.Text = "Dieses ist die Testversion der Professional-Edition."
        '
        'B_OpenInDemo
        '
        Me.B_OpenInDemo.BackColor = System.Drawing.Color.DarkGreen
        Me.B_OpenInDemo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.B_OpenInDemo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_OpenInDemo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpenInDemo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.B_OpenInDemo.Location = New System.Drawing.Point(127, 214)
        Me.B_OpenInDemo.Name = "B_OpenInDemo"
        Me.B_OpenInDemo.Size = New System.Drawing.Size(221, 58)
        Me.B_OpenInDemo.TabIndex = 0
        Me.B_OpenInDemo.Text = "Test fortfahren"
        Me.B_OpenInDemo.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(124, 287)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(472, 34)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "(Im Demo-Modus können Sie Formulare nur mit Demo-Hinweis drucken)"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.FormPrinter.My.Resources.Resources.ProFormular
        Me.PictureBox1.Location = New System.Drawing.Point(25, 26)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(102, 118)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'L_RemainingDays
        '
        Me.L_RemainingDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_RemainingDays.Location = New System.Drawing.Point(123, 117)
        Me.L_RemainingDays.Name = "L_RemainingDays"
        Me.L_RemainingDays.Size = New System.Drawing.Size(471, 66)
        Me.L_RemainingDays.TabIndex = 7
        Me.L_RemainingDays.Text = "Sie können den FormPrinter noch 10 Tage lang testen."
        '
        'B_ActivateLicense
        '
        Me.B_ActivateLicense.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.B_ActivateLicense.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.B_ActivateLicense.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_ActivateLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_ActivateLicense.ForeColor = System.Drawing.Color.Black
        Me.B_ActivateLicense.Location = New System.Drawing.Point(371, 214)
        Me.B_ActivateLicense.Name = "B_ActivateLicense"
        Me.B_ActivateLicense.Size = New System.Drawing.Size(221, 58)
        Me.B_ActivateLicense.TabIndex = 2
        Me.B_ActivateLicense.Text = "Freischalten >>"
        Me.B_ActivateLicense.UseVisualStyleBackColor = False
        '
        'LL_Buy
        '
        Me.LL_Buy.AutoSize = True
        Me.LL_Buy.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_Buy.LinkColor = System.Drawing.Color.RoyalBlue
        Me.LL_Buy.Location = New System.Drawing.Point(368, 183)
        Me.LL_Buy.Name = "LL_Buy"
        Me.LL_Buy.Size = New System.Drawing.Size(99, 18)
        Me.LL_Buy.TabIndex = 1
        Me.LL_Buy.TabStop = True
        Me.LL_Buy.Text = "Lizenz kaufen"
        '
        'StartupDemoNotification
        '
        Me.AcceptButton = Me.B_OpenInDemo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(706, 325)
        Me.Controls.Add(Me.LL_Buy)
        Me.Controls.Add(Me.B_ActivateLicense)
        Me.Controls.Add(Me.L_RemainingDays)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.B_OpenInDemo)
        Me.Controls.Add(Me.L_HeaderMsg)
        Me.Controls.Add(Me.PictureBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StartupDemoNotification"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents L_HeaderMsg As System.Windows.Forms.Label
    Friend WithEvents B_OpenInDemo As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents L_RemainingDays As System.Windows.Forms.Label
    Friend WithEvents B_ActivateLicense As System.Windows.Forms.Button
    Friend WithEvents LL_Buy As System.Windows.Forms.LinkLabel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestFeatureInDemoModus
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
        Me.L_Description = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'L_HeaderMsg
        '
        Me.L_HeaderMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_HeaderMsg.Location = New System.Drawing.Point(120, 29)
        Me.L_HeaderMsg.Name = "L_HeaderMsg"
        Me.L_HeaderMsg.Size = New System.Drawing.Size(495, 73)
        Me.L_HeaderMsg.TabIndex = 0
        Me.L_HeaderMsg.Text = "Diese Funktion können Sie gerne testen."
        '
        'B_OpenInDemo
        '
        Me.B_OpenInDemo.BackColor = System.Drawing.Color.DarkGreen
        Me.B_OpenInDemo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.B_OpenInDemo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_OpenInDemo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OpenInDemo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.B_OpenInDemo.Location = New System.Drawing.Point(124, 201)
        Me.B_OpenInDemo.Name = "B_OpenInDemo"
        Me.B_OpenInDemo.Size = New System.Drawing.Size(235, 84)
        Me.B_OpenInDemo.TabIndex = 2
        Me.B_OpenInDemo.Text = "Im Demo-Modus testen"
        Me.B_OpenInDemo.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(120, 301)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(495, 40)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "(Im Demo-Modus können Sie Formulare nur mit Demo-Hinweis drucken)"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.FormPrinter.My.Resources.Resources.ProFormular
        Me.PictureBox1.Location = New System.Drawing.Point(21, 26)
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
        Me.B_BuyLicense.Location = New System.Drawing.Point(380, 201)
        Me.B_BuyLicense.Name = "B_BuyLicense"
        Me.B_BuyLicense.Size = New System.Drawing.Size(235, 84)
        Me.B_BuyLicense.TabIndex = 5
        Me.B_BuyLicense.Text = "Lizenz kaufen"
        Me.B_BuyLicense.UseVisualStyleBackColor = False
        '
        'L_Description
        '
        Me.L_Description.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Description.Location = New System.Drawing.Point(121, 102)
        Me.L_Description.Name = "L_Description"
        Me.L_Description.Size = New System.Drawing.Size(494, 74)
        Me.L_Description.TabIndex = 7
        Me.L_Description.Text = "Testen Sie die Professional-Edition. Wenn Sie den FormPrinter neu starten, sind S" & _
    "ie wieder im normalen Modus."
        '
        'TestFeatureInDemoModus
        '
        Me.AcceptButton = Me.B_OpenInDemo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 339)
        Me.Controls.Add(Me.L_Description)
        Me.Controls.Add(Me.B_BuyLicense)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.B_OpenInDemo)
        Me.Controls.Add(Me.L_HeaderMsg)
        Me.Controls.Add(Me.PictureBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TestFeatureInDemoModus"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_HeaderMsg As System.Windows.Forms.Label
    Friend WithEvents B_OpenInDemo As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents B_BuyLicense As System.Windows.Forms.Button
    Friend WithEvents L_Description As System.Windows.Forms.Label
End Class
End Namespace
