Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivateLicense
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
        Me.L_CurrentLicense = New System.Windows.Forms.Label()
        Me.L_Key = New System.Windows.Forms.Label()
        Me.TB_LicenseKey = New System.Windows.Forms.TextBox()
        Me.B_Activate = New System.Windows.Forms.Button()
        Me.B_Cancel = New System.Windows.Forms.Button()
        Me.LL_Buy = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'L_HeaderMsg
        '
        Me.L_HeaderMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_HeaderMsg.Location = New System.Drawing.Point(22, 20)
        Me.L_HeaderMsg.Name = "L_HeaderMsg"
        Me.L_HeaderMsg.Size = New System.Drawing.Size(470, 36)
        Me.L_HeaderMsg.TabIndex = 0
        Me.L_HeaderMsg.Text = "FormPrinter freischalten"
        '
        'L_CurrentLicense
        '
        Me.L_CurrentLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_CurrentLicense.ForeColor = System.Drawing.Color.Gray
        Me.L_CurrentLicense.Location = New System.Drawing.Point(24, 62)
        Me.L_CurrentLicense.Name = "L_CurrentLicense"
        Me.L_CurrentLicense.Size = New System.Drawing.Size(468, 48)
        Me.L_CurrentLicense.TabIndex = 1
        Me.L_CurrentLicense.Text = "Aktuelle Lizenz:"
        '
        'L_Key
        '
        Me.L_Key.AutoSize = True
        Me.L_Key.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Key.Location = New System.Drawing.Point(24, 122)
        Me.L_Key.Name = "L_Key"
        Me.L_Key.Size = New System.Drawing.Size(125, 18)
        Me.L_Key.TabIndex = 2
        Me.L_Key.Text = "Lizenzschlüssel:"
        '
        'TB_LicenseKey
        '
        Me.TB_LicenseKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_LicenseKey.Location = New System.Drawing.Point(27, 145)
        Me.TB_LicenseKey.Name = "TB_LicenseKey"
        Me.TB_LicenseKey.Size = New System.Drawing.Size(465, 29)
        Me.TB_LicenseKey.TabIndex = 3
        '
        'B_Activate
        '
        Me.B_Activate.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Activate.Location = New System.Drawing.Point(238, 194)
        Me.B_Activate.Name = "B_Activate"
        Me.B_Activate.Size = New System.Drawing.Size(124, 36)
        Me.B_Activate.TabIndex = 4
        Me.B_Activate.Text = "Freischalten"
        Me.B_Activate.UseVisualStyleBackColor = True
        '
        'B_Cancel
        '
        Me.B_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Cancel.Location = New System.Drawing.Point(368, 194)
        Me.B_Cancel.Name = "B_Cancel"
        Me.B_Cancel.Size = New System.Drawing.Size(124, 36)
        Me.B_Cancel.TabIndex = 5
        Me.B_Cancel.Text = "Abbrechen"
        Me.B_Cancel.UseVisualStyleBackColor = True
        '
        'LL_Buy
        '
        Me.LL_Buy.AutoSize = True
        Me.LL_Buy.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_Buy.LinkColor = System.Drawing.Color.RoyalBlue
        Me.LL_Buy.Location = New System.Drawing.Point(24, 203)
        Me.LL_Buy.Name = "LL_Buy"
        Me.LL_Buy.Size = New System.Drawing.Size(99, 18)
        Me.LL_Buy.TabIndex = 6
        Me.LL_Buy.TabStop = True
        Me.LL_Buy.Text = "Lizenz kaufen"
        '
        'ActivateLicense
        '
        Me.AcceptButton = Me.B_Activate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancel
        Me.ClientSize = New System.Drawing.Size(518, 252)
        Me.Controls.Add(Me.LL_Buy)
        Me.Controls.Add(Me.B_Cancel)
        Me.Controls.Add(Me.B_Activate)
        Me.Controls.Add(Me.TB_LicenseKey)
        Me.Controls.Add(Me.L_Key)
        Me.Controls.Add(Me.L_CurrentLicense)
        Me.Controls.Add(Me.L_HeaderMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ActivateLicense"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lizenz freischalten"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents L_HeaderMsg As System.Windows.Forms.Label
    Friend WithEvents L_CurrentLicense As System.Windows.Forms.Label
    Friend WithEvents L_Key As System.Windows.Forms.Label
    Friend WithEvents TB_LicenseKey As System.Windows.Forms.TextBox
    Friend WithEvents B_Activate As System.Windows.Forms.Button
    Friend WithEvents B_Cancel As System.Windows.Forms.Button
    Friend WithEvents LL_Buy As System.Windows.Forms.LinkLabel
End Class
End Namespace
