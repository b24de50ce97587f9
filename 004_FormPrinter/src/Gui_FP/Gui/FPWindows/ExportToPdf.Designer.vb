Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportToPdf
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportToPdf))
        Me.CB_EineDateiProDatensatz = New System.Windows.Forms.CheckBox()
        Me.TB_Namensvergabe = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.B_Export = New System.Windows.Forms.Button()
        Me.B_Abbrechen = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CB_OpenFolderAfterExport = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CB_EineDateiProDatensatz
        '
        Me.CB_EineDateiProDatensatz.AutoSize = True
        Me.CB_EineDateiProDatensatz.Checked = True
        Me.CB_EineDateiProDatensatz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_EineDateiProDatensatz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_EineDateiProDatensatz.Location = New System.Drawing.Point(15, 15)
        Me.CB_EineDateiProDatensatz.Name = "CB_EineDateiProDatensatz"
        Me.CB_EineDateiProDatensatz.Size = New System.Drawing.Size(285, 19)
        Me.CB_EineDateiProDatensatz.TabIndex = 3
        Me.CB_EineDateiProDatensatz.Text = "Für jeden Datensatz ein eigenes PDF erzeugen"
        Me.CB_EineDateiProDatensatz.UseVisualStyleBackColor = True
        '
        'TB_Namensvergabe
        '
        Me.TB_Namensvergabe.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Namensvergabe.Location = New System.Drawing.Point(15, 99)
        Me.TB_Namensvergabe.Name = "TB_Namensvergabe"
        Me.TB_Namensvergabe.Size = New System.Drawing.Size(327, 21)
        Me.TB_Namensvergabe.TabIndex = 0
        Me.TB_Namensvergabe.Text = "{Datensatzname}"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(171, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Schema der Namensvergabe:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 126)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(276, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Beispiel: ""Rundschreiben Nr. 3 {Datensatzname}"""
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
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.StatusInformation_16x
        Me.PictureBox1.Location = New System.Drawing.Point(324, 77)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        Me.ToolTip_Style.SetToolTip(Me.PictureBox1, resources.GetString("PictureBox1.ToolTip"))
        '
        'B_Export
        '
        Me.B_Export.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_Export.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Export.Location = New System.Drawing.Point(113, 169)
        Me.B_Export.Margin = New System.Windows.Forms.Padding(5)
        Me.B_Export.Name = "B_Export"
        Me.B_Export.Size = New System.Drawing.Size(119, 32)
        Me.B_Export.TabIndex = 1
        Me.B_Export.Text = "&Exportieren"
        Me.B_Export.UseVisualStyleBackColor = True
        '
        'B_Abbrechen
        '
        Me.B_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Abbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Abbrechen.Location = New System.Drawing.Point(246, 169)
        Me.B_Abbrechen.Margin = New System.Windows.Forms.Padding(5)
        Me.B_Abbrechen.Name = "B_Abbrechen"
        Me.B_Abbrechen.Size = New System.Drawing.Size(119, 32)
        Me.B_Abbrechen.TabIndex = 2
        Me.B_Abbrechen.Text = "&Abbrechen"
        Me.B_Abbrechen.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(343, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 15)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = ".pdf"
        '
        'CB_OpenFolderAfterExport
        '
        Me.CB_OpenFolderAfterExport.AutoSize = True
        Me.CB_OpenFolderAfterExport.Checked = True
        Me.CB_OpenFolderAfterExport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_OpenFolderAfterExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_OpenFolderAfterExport.Location = New System.Drawing.Point(14, 42)
        Me.CB_OpenFolderAfterExport.Name = "CB_OpenFolderAfterExport"
        Me.CB_OpenFolderAfterExport.Size = New System.Drawing.Size(197, 19)
        Me.CB_OpenFolderAfterExport.TabIndex = 4
        Me.CB_OpenFolderAfterExport.Text = "Ordner nach dem Export öffnen"
        Me.CB_OpenFolderAfterExport.UseVisualStyleBackColor = True
        '
        'ExportToPdf
        '
        Me.AcceptButton = Me.B_Export
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Abbrechen
        Me.ClientSize = New System.Drawing.Size(383, 216)
        Me.Controls.Add(Me.CB_OpenFolderAfterExport)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.B_Export)
        Me.Controls.Add(Me.B_Abbrechen)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TB_Namensvergabe)
        Me.Controls.Add(Me.CB_EineDateiProDatensatz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportToPdf"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Datensätze als PDF exportieren"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CB_EineDateiProDatensatz As CheckBox
    Friend WithEvents TB_Namensvergabe As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ToolTip_Style As ToolTip
    Friend WithEvents B_Export As Button
    Friend WithEvents B_Abbrechen As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label3 As Label
    Friend WithEvents CB_OpenFolderAfterExport As CheckBox
End Class
End Namespace
