Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Advertising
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
        Me.components = New System.ComponentModel.Container
        Me.B_Close = New System.Windows.Forms.Button
        Me.P_Advertising_BG = New System.Windows.Forms.Panel
        Me.PB_Advertising = New System.Windows.Forms.PictureBox
        Me.TT_LinkInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.P_Advertising_BG.SuspendLayout()
        CType(Me.PB_Advertising, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'B_Close
        '
        Me.B_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Close.Enabled = False
        Me.B_Close.Location = New System.Drawing.Point(267, 506)
        Me.B_Close.Name = "B_Close"
        Me.B_Close.Size = New System.Drawing.Size(80, 23)
        Me.B_Close.TabIndex = 1
        Me.B_Close.Text = "Schließen"
        Me.B_Close.UseVisualStyleBackColor = True
        '
        'P_Advertising_BG
        '
        Me.P_Advertising_BG.AutoScroll = True
        Me.P_Advertising_BG.BackColor = System.Drawing.Color.White
        Me.P_Advertising_BG.Controls.Add(Me.PB_Advertising)
        Me.P_Advertising_BG.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Advertising_BG.Location = New System.Drawing.Point(0, 0)
        Me.P_Advertising_BG.Name = "P_Advertising_BG"
        Me.P_Advertising_BG.Size = New System.Drawing.Size(610, 500)
        Me.P_Advertising_BG.TabIndex = 3
        '
        'PB_Advertising
        '
        Me.PB_Advertising.Location = New System.Drawing.Point(0, 0)
        Me.PB_Advertising.Name = "PB_Advertising"
        Me.PB_Advertising.Size = New System.Drawing.Size(610, 500)
        Me.PB_Advertising.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PB_Advertising.TabIndex = 0
        Me.PB_Advertising.TabStop = False
        '
        'Advertising
        '
        Me.AcceptButton = Me.B_Close
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Close
        Me.ClientSize = New System.Drawing.Size(610, 539)
        Me.ControlBox = False
        Me.Controls.Add(Me.P_Advertising_BG)
        Me.Controls.Add(Me.B_Close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Advertising"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        Me.P_Advertising_BG.ResumeLayout(False)
        Me.P_Advertising_BG.PerformLayout()
        CType(Me.PB_Advertising, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents B_Close As System.Windows.Forms.Button
    Friend WithEvents P_Advertising_BG As System.Windows.Forms.Panel
    Friend WithEvents PB_Advertising As System.Windows.Forms.PictureBox
    Friend WithEvents TT_LinkInfo As System.Windows.Forms.ToolTip
End Class
End Namespace
