<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectSource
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
        Me.LB_SelectScanner = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.B_OK = New System.Windows.Forms.Button()
        Me.B_Abbrechen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LB_SelectScanner
        '
        Me.LB_SelectScanner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LB_SelectScanner.FormattingEnabled = True
        Me.LB_SelectScanner.Location = New System.Drawing.Point(12, 38)
        Me.LB_SelectScanner.Name = "LB_SelectScanner"
        Me.LB_SelectScanner.Size = New System.Drawing.Size(185, 95)
        Me.LB_SelectScanner.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Bitte wählen Sie den Scanner:"
        '
        'B_OK
        '
        Me.B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_OK.Location = New System.Drawing.Point(11, 155)
        Me.B_OK.Name = "B_OK"
        Me.B_OK.Size = New System.Drawing.Size(90, 23)
        Me.B_OK.TabIndex = 1
        Me.B_OK.Text = "&OK"
        Me.B_OK.UseVisualStyleBackColor = True
        '
        'B_Abbrechen
        '
        Me.B_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Abbrechen.Location = New System.Drawing.Point(107, 155)
        Me.B_Abbrechen.Name = "B_Abbrechen"
        Me.B_Abbrechen.Size = New System.Drawing.Size(90, 23)
        Me.B_Abbrechen.TabIndex = 2
        Me.B_Abbrechen.Text = "&Abbrechen"
        Me.B_Abbrechen.UseVisualStyleBackColor = True
        '
        'SelectSource
        '
        Me.AcceptButton = Me.B_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Abbrechen
        Me.ClientSize = New System.Drawing.Size(209, 190)
        Me.Controls.Add(Me.B_OK)
        Me.Controls.Add(Me.B_Abbrechen)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LB_SelectScanner)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectSource"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Scanner wählen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LB_SelectScanner As ListBox
    Friend WithEvents Label1 As Label
    Friend WithEvents B_OK As Button
    Friend WithEvents B_Abbrechen As Button
End Class
