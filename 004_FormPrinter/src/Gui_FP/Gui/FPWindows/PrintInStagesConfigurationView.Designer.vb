Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PrintInStagesConfigurationView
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.B_OK = New System.Windows.Forms.Button()
        Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
        Me.B_Abbrechen = New System.Windows.Forms.Button()
        Me.CMS_Papierschacht = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RB_NeverConfirm = New System.Windows.Forms.RadioButton()
        Me.RB_ConfirmEveryPage = New System.Windows.Forms.RadioButton()
        Me.RB_ConfirmEveryTwoPages = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 50000
        Me.ToolTip1.AutoPopDelay = 30000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Info"
        '
        'B_OK
        '
        Me.B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OK.Location = New System.Drawing.Point(346, 198)
        Me.B_OK.Name = "B_OK"
        Me.B_OK.Size = New System.Drawing.Size(90, 29)
        Me.B_OK.TabIndex = 3
        Me.B_OK.Text = "&OK"
        Me.B_OK.UseVisualStyleBackColor = True
        '
        'ToolTip_Style
        '
        Me.ToolTip_Style.AutomaticDelay = 50000
        Me.ToolTip_Style.AutoPopDelay = 30000
        Me.ToolTip_Style.InitialDelay = 500
        Me.ToolTip_Style.ReshowDelay = 100
        Me.ToolTip_Style.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip_Style.ToolTipTitle = "Info"
        '
        'B_Abbrechen
        '
        Me.B_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Abbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Abbrechen.Location = New System.Drawing.Point(442, 198)
        Me.B_Abbrechen.Name = "B_Abbrechen"
        Me.B_Abbrechen.Size = New System.Drawing.Size(90, 29)
        Me.B_Abbrechen.TabIndex = 4
        Me.B_Abbrechen.Text = "&Abbrechen"
        Me.B_Abbrechen.UseVisualStyleBackColor = True
        '
        'CMS_Papierschacht
        '
        Me.CMS_Papierschacht.Name = "CMS_Papierschacht"
        Me.CMS_Papierschacht.Size = New System.Drawing.Size(61, 4)
        '
        'RB_NeverConfirm
        '
        Me.RB_NeverConfirm.AutoSize = True
        Me.RB_NeverConfirm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB_NeverConfirm.Location = New System.Drawing.Point(16, 95)
        Me.RB_NeverConfirm.Name = "RB_NeverConfirm"
        Me.RB_NeverConfirm.Size = New System.Drawing.Size(301, 20)
        Me.RB_NeverConfirm.TabIndex = 0
        Me.RB_NeverConfirm.TabStop = True
        Me.RB_NeverConfirm.Text = "Nie bestätigen - alle Seiten auf einmal drucken"
        Me.RB_NeverConfirm.UseVisualStyleBackColor = True
        '
        'RB_ConfirmEveryPage
        '
        Me.RB_ConfirmEveryPage.AutoSize = True
        Me.RB_ConfirmEveryPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB_ConfirmEveryPage.Location = New System.Drawing.Point(16, 118)
        Me.RB_ConfirmEveryPage.Name = "RB_ConfirmEveryPage"
        Me.RB_ConfirmEveryPage.Size = New System.Drawing.Size(192, 20)
        Me.RB_ConfirmEveryPage.TabIndex = 1
        Me.RB_ConfirmEveryPage.TabStop = True
        Me.RB_ConfirmEveryPage.Text = "Nach jeder Seite bestätigen"
        Me.RB_ConfirmEveryPage.UseVisualStyleBackColor = True
        '
        'RB_ConfirmEveryTwoPages
        '
        Me.RB_ConfirmEveryTwoPages.AutoSize = True
        Me.RB_ConfirmEveryTwoPages.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB_ConfirmEveryTwoPages.Location = New System.Drawing.Point(16, 141)
        Me.RB_ConfirmEveryTwoPages.Name = "RB_ConfirmEveryTwoPages"
        Me.RB_ConfirmEveryTwoPages.Size = New System.Drawing.Size(185, 20)
        Me.RB_ConfirmEveryTwoPages.TabIndex = 2
        Me.RB_ConfirmEveryTwoPages.TabStop = True
        Me.RB_ConfirmEveryTwoPages.Text = "Alle zwei Seiten bestätigen"
        Me.RB_ConfirmEveryTwoPages.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(13, 9)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(519, 72)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "Wenn aktiviert, müssen Sie das Drucken der nächsten Seite(n) manuell bestätigen." &
    vbCrLf & "So können Sie das Papier entspannt umdrehen oder Seiten einzeln in den Dru" &
    "ckerschacht einlegen."
        '
        'PrintInStagesConfigurationView
        '
        Me.AcceptButton = Me.B_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Abbrechen
        Me.ClientSize = New System.Drawing.Size(544, 234)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.RB_ConfirmEveryTwoPages)
        Me.Controls.Add(Me.RB_ConfirmEveryPage)
        Me.Controls.Add(Me.RB_NeverConfirm)
        Me.Controls.Add(Me.B_OK)
        Me.Controls.Add(Me.B_Abbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintInStagesConfigurationView"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Druck in Etappen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents B_OK As Button
    Friend WithEvents ToolTip_Style As ToolTip
    Friend WithEvents B_Abbrechen As Button
    Friend WithEvents CMS_Papierschacht As ContextMenuStrip
    Friend WithEvents RB_NeverConfirm As RadioButton
    Friend WithEvents RB_ConfirmEveryPage As RadioButton
    Friend WithEvents RB_ConfirmEveryTwoPages As RadioButton
    Friend WithEvents Label14 As Label
End Class
End Namespace
