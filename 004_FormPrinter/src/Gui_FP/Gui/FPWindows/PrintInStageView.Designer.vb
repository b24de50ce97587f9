Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintInStageView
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintInStageView))
        Me.B_Print = New System.Windows.Forms.Button()
        Me.B_Cancel = New System.Windows.Forms.Button()
        Me.L_CurrentPrintJob = New System.Windows.Forms.Label()
        Me.CB_PrintInStages = New System.Windows.Forms.CheckBox()
        Me.L_Description = New System.Windows.Forms.Label()
        Me.TT_Info = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'B_Print
        '
        Me.B_Print.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Print.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Print.Location = New System.Drawing.Point(252, 117)
        Me.B_Print.Margin = New System.Windows.Forms.Padding(4)
        Me.B_Print.Name = "B_Print"
        Me.B_Print.Size = New System.Drawing.Size(100, 29)
        Me.B_Print.TabIndex = 0
        Me.B_Print.Text = "&Drucken"
        Me.B_Print.UseVisualStyleBackColor = True
        '
        'B_Cancel
        '
        Me.B_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Cancel.Location = New System.Drawing.Point(360, 117)
        Me.B_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.B_Cancel.Name = "B_Cancel"
        Me.B_Cancel.Size = New System.Drawing.Size(100, 29)
        Me.B_Cancel.TabIndex = 1
        Me.B_Cancel.Text = "&Abbrechen"
        Me.B_Cancel.UseVisualStyleBackColor = True
        '
        'L_CurrentPrintJob
        '
        Me.L_CurrentPrintJob.AutoSize = True
        Me.L_CurrentPrintJob.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_CurrentPrintJob.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.L_CurrentPrintJob.Location = New System.Drawing.Point(16, 11)
        Me.L_CurrentPrintJob.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.L_CurrentPrintJob.Name = "L_CurrentPrintJob"
        Me.L_CurrentPrintJob.Size = New System.Drawing.Size(280, 25)
        Me.L_CurrentPrintJob.TabIndex = 2
        Me.L_CurrentPrintJob.Text = "Datensatz ""Max Mustermann"", Seite X"
        '
        'CB_PrintInStages
        '
        Me.CB_PrintInStages.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_PrintInStages.AutoSize = True
        Me.CB_PrintInStages.Location = New System.Drawing.Point(16, 126)
        Me.CB_PrintInStages.Margin = New System.Windows.Forms.Padding(4)
        Me.CB_PrintInStages.Name = "CB_PrintInStages"
        Me.CB_PrintInStages.Size = New System.Drawing.Size(120, 17)
        Me.CB_PrintInStages.TabIndex = 2
        Me.CB_PrintInStages.Text = "In Etappen drucken"
        Me.TT_Info.SetToolTip(Me.CB_PrintInStages, "Wenn angehakt, müssen Sie den Druck jeder Seite einzeln anstoßen." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wenn n" &
        "icht angehakt, werden alle verbleibenden Seiten in einem Rutsch gedruckt.")
        Me.CB_PrintInStages.UseVisualStyleBackColor = True
        '
        'L_Description
        '
        Me.L_Description.Location = New System.Drawing.Point(18, 55)
        Me.L_Description.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.L_Description.Name = "L_Description"
        Me.L_Description.Size = New System.Drawing.Size(407, 58)
        Me.L_Description.TabIndex = 4
        Me.L_Description.Text = "Bitte legen Sie das Papier für Datensatz ""Max Mustermann"", Seite X in den Drucker und" &
    " fahren Sie dann mit dem Drucken fort."
        '
        'TT_Info
        '
        Me.TT_Info.AutomaticDelay = 50000
        Me.TT_Info.AutoPopDelay = 30000
        Me.TT_Info.InitialDelay = 500
        Me.TT_Info.ReshowDelay = 100
        Me.TT_Info.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TT_Info.ToolTipTitle = "Info"
        '
        'PrintInStageView
        '
        Me.AcceptButton = Me.B_Print
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancel
        Me.ClientSize = New System.Drawing.Size(476, 160)
        Me.Controls.Add(Me.L_Description)
        Me.Controls.Add(Me.CB_PrintInStages)
        Me.Controls.Add(Me.L_CurrentPrintJob)
        Me.Controls.Add(Me.B_Cancel)
        Me.Controls.Add(Me.B_Print)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintInStageView"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents B_Print As Button
    Friend WithEvents B_Cancel As Button
    Friend WithEvents L_CurrentPrintJob As Label
    Friend WithEvents CB_PrintInStages As CheckBox
    Friend WithEvents L_Description As Label
    Friend WithEvents TT_Info As ToolTip
End Class
End Namespace
