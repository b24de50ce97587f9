Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContinuousPaperSettings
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContinuousPaperSettings))
    Me.B_Abbrechen = New System.Windows.Forms.Button()
    Me.B_OK = New System.Windows.Forms.Button()
    Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
    Me.RB_Horizontal = New System.Windows.Forms.RadioButton()
    Me.RB_Vertical = New System.Windows.Forms.RadioButton()
    Me.CB_UseContinuousPaper = New System.Windows.Forms.CheckBox()
    Me.TabPage1 = New System.Windows.Forms.TabPage()
    Me.L_CurrentPrinterName = New System.Windows.Forms.Label()
    Me.GB_ContinuousPaperLandscape = New System.Windows.Forms.GroupBox()
    Me.PB_Vertical = New System.Windows.Forms.PictureBox()
    Me.PB_Horizontal = New System.Windows.Forms.PictureBox()
    Me.P_RememberSave = New System.Windows.Forms.Panel()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.TabPage1.SuspendLayout()
    Me.GB_ContinuousPaperLandscape.SuspendLayout()
    CType(Me.PB_Vertical, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PB_Horizontal, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TabControl1.SuspendLayout()
    Me.SuspendLayout()
    '
    'B_Abbrechen
    '
    Me.B_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.B_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.B_Abbrechen.Location = New System.Drawing.Point(221, 263)
    Me.B_Abbrechen.Name = "B_Abbrechen"
    Me.B_Abbrechen.Size = New System.Drawing.Size(90, 23)
    Me.B_Abbrechen.TabIndex = 1
    Me.B_Abbrechen.Text = "&Abbrechen"
    Me.B_Abbrechen.UseVisualStyleBackColor = True
    '
    'B_OK
    '
    Me.B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.B_OK.Location = New System.Drawing.Point(125, 263)
    Me.B_OK.Name = "B_OK"
    Me.B_OK.Size = New System.Drawing.Size(90, 23)
    Me.B_OK.TabIndex = 0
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
    'RB_Horizontal
    '
    Me.RB_Horizontal.AutoSize = True
    Me.RB_Horizontal.Checked = True
    Me.RB_Horizontal.Location = New System.Drawing.Point(11, 40)
    Me.RB_Horizontal.Name = "RB_Horizontal"
    Me.RB_Horizontal.Size = New System.Drawing.Size(183, 17)
    Me.RB_Horizontal.TabIndex = 0
    Me.RB_Horizontal.TabStop = True
    Me.RB_Horizontal.Text = "Die Seite wird &horizontal bedruckt"
    Me.ToolTip_Style.SetToolTip(Me.RB_Horizontal, "Das Endlospapier ist so in den Drucker eingespannt," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dass der Text horizo" & _
            "ntal gedruckt werden muss")
    Me.RB_Horizontal.UseVisualStyleBackColor = True
    '
    'RB_Vertical
    '
    Me.RB_Vertical.AutoSize = True
    Me.RB_Vertical.Location = New System.Drawing.Point(11, 84)
    Me.RB_Vertical.Name = "RB_Vertical"
    Me.RB_Vertical.Size = New System.Drawing.Size(172, 17)
    Me.RB_Vertical.TabIndex = 1
    Me.RB_Vertical.TabStop = True
    Me.RB_Vertical.Text = "Die Seite wird &vertikal bedruckt"
    Me.ToolTip_Style.SetToolTip(Me.RB_Vertical, "Das Endlospapier ist so in den Drucker eingespannt," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dass der Text vertikal " & _
            "gedruckt werden muss")
    Me.RB_Vertical.UseVisualStyleBackColor = True
    '
    'CB_UseContinuousPaper
    '
    Me.CB_UseContinuousPaper.AutoSize = True
    Me.CB_UseContinuousPaper.Location = New System.Drawing.Point(6, 43)
    Me.CB_UseContinuousPaper.Name = "CB_UseContinuousPaper"
    Me.CB_UseContinuousPaper.Size = New System.Drawing.Size(217, 17)
    Me.CB_UseContinuousPaper.TabIndex = 0
    Me.CB_UseContinuousPaper.Text = "Dieser Drucker verwendet &Endlospapier."
    Me.ToolTip_Style.SetToolTip(Me.CB_UseContinuousPaper, resources.GetString("CB_UseContinuousPaper.ToolTip"))
    Me.CB_UseContinuousPaper.UseVisualStyleBackColor = True
    '
    'TabPage1
    '
    Me.TabPage1.Controls.Add(Me.L_CurrentPrinterName)
    Me.TabPage1.Controls.Add(Me.GB_ContinuousPaperLandscape)
    Me.TabPage1.Controls.Add(Me.CB_UseContinuousPaper)
    Me.TabPage1.Controls.Add(Me.P_RememberSave)
    Me.TabPage1.Location = New System.Drawing.Point(4, 22)
    Me.TabPage1.Name = "TabPage1"
    Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage1.Size = New System.Drawing.Size(301, 221)
    Me.TabPage1.TabIndex = 0
    Me.TabPage1.Text = "Endlospapier"
    Me.TabPage1.UseVisualStyleBackColor = True
    '
    'L_CurrentPrinterName
    '
    Me.L_CurrentPrinterName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.L_CurrentPrinterName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.L_CurrentPrinterName.Location = New System.Drawing.Point(6, 12)
    Me.L_CurrentPrinterName.Name = "L_CurrentPrinterName"
    Me.L_CurrentPrinterName.Size = New System.Drawing.Size(284, 28)
    Me.L_CurrentPrinterName.TabIndex = 19
    Me.L_CurrentPrinterName.Text = "Drucker: HP F300"
    '
    'GB_ContinuousPaperLandscape
    '
    Me.GB_ContinuousPaperLandscape.Controls.Add(Me.RB_Horizontal)
    Me.GB_ContinuousPaperLandscape.Controls.Add(Me.RB_Vertical)
    Me.GB_ContinuousPaperLandscape.Controls.Add(Me.PB_Vertical)
    Me.GB_ContinuousPaperLandscape.Controls.Add(Me.PB_Horizontal)
    Me.GB_ContinuousPaperLandscape.Location = New System.Drawing.Point(6, 76)
    Me.GB_ContinuousPaperLandscape.Name = "GB_ContinuousPaperLandscape"
    Me.GB_ContinuousPaperLandscape.Size = New System.Drawing.Size(284, 126)
    Me.GB_ContinuousPaperLandscape.TabIndex = 18
    Me.GB_ContinuousPaperLandscape.TabStop = False
    Me.GB_ContinuousPaperLandscape.Text = "Ausrichtung des Endlospapiers im Drucker"
    '
    'PB_Vertical
    '
    Me.PB_Vertical.Image = My.Resources.Resources.landscape_vertical
    Me.PB_Vertical.Location = New System.Drawing.Point(200, 74)
    Me.PB_Vertical.Name = "PB_Vertical"
    Me.PB_Vertical.Size = New System.Drawing.Size(30, 38)
    Me.PB_Vertical.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.PB_Vertical.TabIndex = 15
    Me.PB_Vertical.TabStop = False
    '
    'PB_Horizontal
    '
    Me.PB_Horizontal.Image = My.Resources.Resources.landscape_horizontal
    Me.PB_Horizontal.Location = New System.Drawing.Point(200, 30)
    Me.PB_Horizontal.Name = "PB_Horizontal"
    Me.PB_Horizontal.Size = New System.Drawing.Size(30, 38)
    Me.PB_Horizontal.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.PB_Horizontal.TabIndex = 14
    Me.PB_Horizontal.TabStop = False
    '
    'P_RememberSave
    '
    Me.P_RememberSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.P_RememberSave.AutoSize = True
    Me.P_RememberSave.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.P_RememberSave.Location = New System.Drawing.Point(6, 218)
    Me.P_RememberSave.Name = "P_RememberSave"
    Me.P_RememberSave.Size = New System.Drawing.Size(0, 0)
    Me.P_RememberSave.TabIndex = 2
    '
    'TabControl1
    '
    Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TabControl1.Controls.Add(Me.TabPage1)
    Me.TabControl1.Location = New System.Drawing.Point(7, 10)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(309, 247)
    Me.TabControl1.TabIndex = 2
    '
    'ContinuousPaperSettings
    '
    Me.AcceptButton = Me.B_OK
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.B_Abbrechen
    Me.ClientSize = New System.Drawing.Size(323, 292)
    Me.Controls.Add(Me.B_OK)
    Me.Controls.Add(Me.B_Abbrechen)
    Me.Controls.Add(Me.TabControl1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "ContinuousPaperSettings"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Spezifische Druckereinstellungen"
    Me.TabPage1.ResumeLayout(False)
    Me.TabPage1.PerformLayout()
    Me.GB_ContinuousPaperLandscape.ResumeLayout(False)
    Me.GB_ContinuousPaperLandscape.PerformLayout()
    CType(Me.PB_Vertical, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PB_Horizontal, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TabControl1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents B_Abbrechen As System.Windows.Forms.Button
  Friend WithEvents B_OK As System.Windows.Forms.Button
  Friend WithEvents ToolTip_Style As System.Windows.Forms.ToolTip
  Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents P_RememberSave As System.Windows.Forms.Panel
  Friend WithEvents L_CurrentPrinterName As System.Windows.Forms.Label
  Friend WithEvents GB_ContinuousPaperLandscape As System.Windows.Forms.GroupBox
  Friend WithEvents RB_Horizontal As System.Windows.Forms.RadioButton
  Friend WithEvents RB_Vertical As System.Windows.Forms.RadioButton
  Friend WithEvents PB_Vertical As System.Windows.Forms.PictureBox
  Friend WithEvents PB_Horizontal As System.Windows.Forms.PictureBox
  Friend WithEvents CB_UseContinuousPaper As System.Windows.Forms.CheckBox
End Class
End Namespace
