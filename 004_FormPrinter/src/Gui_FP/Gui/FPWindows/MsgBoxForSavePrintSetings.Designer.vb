Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MsgBoxForSavePrintSetings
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.B_Abort = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CL_NoSave = New FormPrinter.Gui_FP.Gui.Controls.CommandLink()
        Me.CL_SaveOnlyPrintConfiguration = New FormPrinter.Gui_FP.Gui.Controls.CommandLink()
        Me.CL_SaveAll = New FormPrinter.Gui_FP.Gui.Controls.CommandLink()
        CType(Me.PB_Icon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PB_Icon
        '
        Me.PB_Icon.Image = My.Resources.Resources.StatusWarning_32x
        Me.PB_Icon.Location = New System.Drawing.Point(24, 26)
        Me.PB_Icon.Name = "PB_Icon"
        Me.PB_Icon.Size = New System.Drawing.Size(32, 32)
        Me.PB_Icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_Icon.TabIndex = 0
        Me.PB_Icon.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel1.Controls.Add(Me.B_Abort)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 319)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(467, 48)
        Me.Panel1.TabIndex = 4
        '
        'B_Abort
        '
        Me.B_Abort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Abort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Abort.Location = New System.Drawing.Point(369, 11)
        Me.B_Abort.Name = "B_Abort"
        Me.B_Abort.Size = New System.Drawing.Size(86, 26)
        Me.B_Abort.TabIndex = 4
        Me.B_Abort.Text = "&Abbrechen"
        Me.B_Abort.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(61, 26)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(394, 60)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Möchten Sie die geänderte Druckkonfiguration des Formulars speichern?"
        '
        'CL_NoSave
        '
        Me.CL_NoSave.Description = ""
        Me.CL_NoSave.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CL_NoSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.CL_NoSave.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.CL_NoSave.Image = My.Resources.Resources.arrow
        Me.CL_NoSave.Location = New System.Drawing.Point(47, 241)
        Me.CL_NoSave.Name = "CL_NoSave"
        Me.CL_NoSave.Size = New System.Drawing.Size(386, 70)
        Me.CL_NoSave.TabIndex = 3
        Me.CL_NoSave.Tag = ""
        Me.CL_NoSave.Text = "Änderungen verwerfen"
        Me.CL_NoSave.Title = "Änderungen verwerfen"
        Me.CL_NoSave.UseVisualStyleBackColor = True
        '
        'CL_SaveOnlyPrintConfiguration
        '
        Me.CL_SaveOnlyPrintConfiguration.Description = "Nur Einstellungen zum Drucken speichern (z.B. Kalibrierung), nicht aber Änderunge" &
    "n im Formularinhalt"
        Me.CL_SaveOnlyPrintConfiguration.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CL_SaveOnlyPrintConfiguration.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.CL_SaveOnlyPrintConfiguration.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.CL_SaveOnlyPrintConfiguration.Image = My.Resources.Resources.arrow
        Me.CL_SaveOnlyPrintConfiguration.Location = New System.Drawing.Point(47, 165)
        Me.CL_SaveOnlyPrintConfiguration.Name = "CL_SaveOnlyPrintConfiguration"
        Me.CL_SaveOnlyPrintConfiguration.Size = New System.Drawing.Size(386, 70)
        Me.CL_SaveOnlyPrintConfiguration.TabIndex = 2
        Me.CL_SaveOnlyPrintConfiguration.Tag = ""
        Me.CL_SaveOnlyPrintConfiguration.Text = "Nur Druckkonfiguration speichern"
        Me.CL_SaveOnlyPrintConfiguration.Title = "Nur Druckkonfiguration speichern"
        Me.CL_SaveOnlyPrintConfiguration.UseVisualStyleBackColor = True
        '
        'CL_SaveAll
        '
        Me.CL_SaveAll.Description = "Alle Änderungen im Formular speichern"
        Me.CL_SaveAll.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CL_SaveAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.CL_SaveAll.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(12, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.CL_SaveAll.Image = My.Resources.Resources.arrow
        Me.CL_SaveAll.Location = New System.Drawing.Point(47, 89)
        Me.CL_SaveAll.Name = "CL_SaveAll"
        Me.CL_SaveAll.Size = New System.Drawing.Size(386, 70)
        Me.CL_SaveAll.TabIndex = 1
        Me.CL_SaveAll.Tag = ""
        Me.CL_SaveAll.Text = "Alles speichern"
        Me.CL_SaveAll.Title = "Alles speichern"
        Me.CL_SaveAll.UseVisualStyleBackColor = True
        '
        'MsgBoxForSavePrintSetings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.B_Abort
        Me.ClientSize = New System.Drawing.Size(467, 367)
        Me.Controls.Add(Me.CL_NoSave)
        Me.Controls.Add(Me.CL_SaveOnlyPrintConfiguration)
        Me.Controls.Add(Me.CL_SaveAll)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PB_Icon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MsgBoxForSavePrintSetings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormPrinter"
        CType(Me.PB_Icon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PB_Icon As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents B_Abort As Button
    Friend WithEvents Label13 As Label
    Friend WithEvents CL_SaveAll As Gui.Controls.CommandLink
    Friend WithEvents CL_SaveOnlyPrintConfiguration As Gui.Controls.CommandLink
    Friend WithEvents CL_NoSave As Gui.Controls.CommandLink
End Class
End Namespace
