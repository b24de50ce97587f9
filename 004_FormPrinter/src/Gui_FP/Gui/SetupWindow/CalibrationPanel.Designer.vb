Namespace Gui_FP.Gui.SetupWindow
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrationPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalibrationPanel))
        Me.P_AdjustLimitWarning = New System.Windows.Forms.Panel()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.LL_AdjustShouldPos = New System.Windows.Forms.LinkLabel()
        Me.ll_options = New System.Windows.Forms.LinkLabel()
        Me.ll_selectOtherControl = New System.Windows.Forms.LinkLabel()
        Me.LL_selectOtherPage = New System.Windows.Forms.LinkLabel()
        Me.ll_resetCalibrationControl = New System.Windows.Forms.LinkLabel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.NUP_VerticalDelta = New System.Windows.Forms.NumericUpDown()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.NUP_HorizontalDelta = New System.Windows.Forms.NumericUpDown()
        Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.TT_Simple = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.AW_Correction = New AppWorkspace.AppWorkspace()
        Me.P_AdjustLimitWarning.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel16.SuspendLayout()
        CType(Me.NUP_VerticalDelta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUP_HorizontalDelta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'P_AdjustLimitWarning
        '
        Me.P_AdjustLimitWarning.Controls.Add(Me.Label48)
        Me.P_AdjustLimitWarning.Controls.Add(Me.Label47)
        Me.P_AdjustLimitWarning.Controls.Add(Me.PictureBox6)
        Me.P_AdjustLimitWarning.Location = New System.Drawing.Point(0, 258)
        Me.P_AdjustLimitWarning.Margin = New System.Windows.Forms.Padding(0)
        Me.P_AdjustLimitWarning.Name = "P_AdjustLimitWarning"
        Me.P_AdjustLimitWarning.Size = New System.Drawing.Size(513, 57)
        Me.P_AdjustLimitWarning.TabIndex = 33
        Me.P_AdjustLimitWarning.Visible = False
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(38, -2)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(373, 17)
        Me.Label48.TabIndex = 23
        Me.Label48.Text = "Der Text weicht um mehr als 1cm von der Soll-Position ab?"
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(41, 16)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(471, 38)
        Me.Label47.TabIndex = 22
        Me.Label47.Text = "Klicken Sie auf ""Zurück"" (links oben) und wählen Sie anschließend" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """Das Formular wurde vollkommen verkehrt bedruckt"""
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = Global.FormPrinter.My.Resources.Resources.StatusWarning_32x
        Me.PictureBox6.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox6.TabIndex = 0
        Me.PictureBox6.TabStop = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.LL_AdjustShouldPos)
        Me.FlowLayoutPanel1.Controls.Add(Me.ll_options)
        Me.FlowLayoutPanel1.Controls.Add(Me.ll_selectOtherControl)
        Me.FlowLayoutPanel1.Controls.Add(Me.LL_selectOtherPage)
        Me.FlowLayoutPanel1.Controls.Add(Me.ll_resetCalibrationControl)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(260, 186)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(189, 76)
        Me.FlowLayoutPanel1.TabIndex = 2
        '
        'LL_AdjustShouldPos
        '
        Me.LL_AdjustShouldPos.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_AdjustShouldPos.AutoSize = True
        Me.LL_AdjustShouldPos.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_AdjustShouldPos.LinkColor = System.Drawing.Color.Navy
        Me.LL_AdjustShouldPos.Location = New System.Drawing.Point(47, 0)
        Me.LL_AdjustShouldPos.Margin = New System.Windows.Forms.Padding(0)
        Me.LL_AdjustShouldPos.Name = "LL_AdjustShouldPos"
        Me.LL_AdjustShouldPos.Size = New System.Drawing.Size(142, 20)
        Me.LL_AdjustShouldPos.TabIndex = 5
        Me.LL_AdjustShouldPos.TabStop = True
        Me.LL_AdjustShouldPos.Text = "Soll-Position ändern"
        Me.LL_AdjustShouldPos.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip_Style.SetToolTip(Me.LL_AdjustShouldPos, resources.GetString("LL_AdjustShouldPos.ToolTip"))
        Me.LL_AdjustShouldPos.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        '
        'll_options
        '
        Me.ll_options.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ll_options.AutoSize = True
        Me.ll_options.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ll_options.LinkColor = System.Drawing.Color.Navy
        Me.ll_options.Location = New System.Drawing.Point(62, 20)
        Me.ll_options.Margin = New System.Windows.Forms.Padding(0)
        Me.ll_options.Name = "ll_options"
        Me.ll_options.Size = New System.Drawing.Size(127, 20)
        Me.ll_options.TabIndex = 0
        Me.ll_options.TabStop = True
        Me.ll_options.Text = "Weiter Optionen..."
        Me.ll_options.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ll_options.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        '
        'll_selectOtherControl
        '
        Me.ll_selectOtherControl.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ll_selectOtherControl.AutoSize = True
        Me.ll_selectOtherControl.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ll_selectOtherControl.Location = New System.Drawing.Point(66, 40)
        Me.ll_selectOtherControl.Margin = New System.Windows.Forms.Padding(0)
        Me.ll_selectOtherControl.Name = "ll_selectOtherControl"
        Me.ll_selectOtherControl.Size = New System.Drawing.Size(123, 13)
        Me.ll_selectOtherControl.TabIndex = 1
        Me.ll_selectOtherControl.TabStop = True
        Me.ll_selectOtherControl.Text = "Anderen Text ausrichten"
        Me.ll_selectOtherControl.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip_Style.SetToolTip(Me.ll_selectOtherControl, "Sie können an dieser Textstelle die Abweichung nicht gut erkennen?" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Dann können Sie hier eine andere Textstelle wählen.")
        Me.ll_selectOtherControl.Visible = False
        Me.ll_selectOtherControl.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        '
        'LL_selectOtherPage
        '
        Me.LL_selectOtherPage.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_selectOtherPage.AutoSize = True
        Me.LL_selectOtherPage.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_selectOtherPage.Location = New System.Drawing.Point(56, 53)
        Me.LL_selectOtherPage.Margin = New System.Windows.Forms.Padding(0)
        Me.LL_selectOtherPage.Name = "LL_selectOtherPage"
        Me.LL_selectOtherPage.Size = New System.Drawing.Size(133, 13)
        Me.LL_selectOtherPage.TabIndex = 2
        Me.LL_selectOtherPage.TabStop = True
        Me.LL_selectOtherPage.Text = "Anderere Seite verwenden"
        Me.LL_selectOtherPage.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip_Style.SetToolTip(Me.LL_selectOtherPage, resources.GetString("LL_selectOtherPage.ToolTip"))
        Me.LL_selectOtherPage.Visible = False
        Me.LL_selectOtherPage.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        '
        'll_resetCalibrationControl
        '
        Me.ll_resetCalibrationControl.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ll_resetCalibrationControl.AutoSize = True
        Me.ll_resetCalibrationControl.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ll_resetCalibrationControl.Location = New System.Drawing.Point(117, 66)
        Me.ll_resetCalibrationControl.Margin = New System.Windows.Forms.Padding(0)
        Me.ll_resetCalibrationControl.Name = "ll_resetCalibrationControl"
        Me.ll_resetCalibrationControl.Size = New System.Drawing.Size(72, 13)
        Me.ll_resetCalibrationControl.TabIndex = 3
        Me.ll_resetCalibrationControl.TabStop = True
        Me.ll_resetCalibrationControl.Text = "Zurücksetzen"
        Me.ll_resetCalibrationControl.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ToolTip_Style.SetToolTip(Me.ll_resetCalibrationControl, "Setzt die Abweichung des angezeigten" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Elements auf 0 zurück.")
        Me.ll_resetCalibrationControl.Visible = False
        Me.ll_resetCalibrationControl.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        '
        'Panel15
        '
        Me.Panel15.BackColor = System.Drawing.Color.DimGray
        Me.Panel15.Controls.Add(Me.Panel16)
        Me.Panel15.Location = New System.Drawing.Point(0, 0)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel15.Size = New System.Drawing.Size(443, 179)
        Me.Panel15.TabIndex = 31
        '
        'Panel16
        '
        Me.Panel16.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel16.Controls.Add(Me.AW_Correction)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel16.Location = New System.Drawing.Point(2, 2)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(439, 175)
        Me.Panel16.TabIndex = 0
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(2, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(110, 21)
        Me.Label44.TabIndex = 30
        Me.Label44.Text = "Abweichung:"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(-3, 14)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(110, 21)
        Me.Label43.TabIndex = 29
        Me.Label43.Text = "Abweichung:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(81, 26)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(40, 21)
        Me.Label42.TabIndex = 28
        Me.Label42.Text = "mm"
        '
        'NUP_VerticalDelta
        '
        Me.NUP_VerticalDelta.DecimalPlaces = 1
        Me.NUP_VerticalDelta.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUP_VerticalDelta.Increment = New Decimal(New Integer() {3, 0, 0, 65536})
        Me.NUP_VerticalDelta.Location = New System.Drawing.Point(17, 24)
        Me.NUP_VerticalDelta.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NUP_VerticalDelta.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.NUP_VerticalDelta.Name = "NUP_VerticalDelta"
        Me.NUP_VerticalDelta.Size = New System.Drawing.Size(60, 29)
        Me.NUP_VerticalDelta.TabIndex = 1
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(177, 14)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(40, 21)
        Me.Label39.TabIndex = 26
        Me.Label39.Text = "mm"
        '
        'NUP_HorizontalDelta
        '
        Me.NUP_HorizontalDelta.DecimalPlaces = 1
        Me.NUP_HorizontalDelta.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NUP_HorizontalDelta.Increment = New Decimal(New Integer() {3, 0, 0, 65536})
        Me.NUP_HorizontalDelta.Location = New System.Drawing.Point(113, 12)
        Me.NUP_HorizontalDelta.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NUP_HorizontalDelta.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.NUP_HorizontalDelta.Name = "NUP_HorizontalDelta"
        Me.NUP_HorizontalDelta.Size = New System.Drawing.Size(60, 29)
        Me.NUP_HorizontalDelta.TabIndex = 0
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
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 26)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(10, 24)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 24
        Me.PictureBox1.TabStop = False
        Me.TT_Simple.SetToolTip(Me.PictureBox1, "Vertikale Abweichung")
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(124, -1)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(24, 10)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 34
        Me.PictureBox2.TabStop = False
        Me.TT_Simple.SetToolTip(Me.PictureBox2, "Horizontale Abweichung")
        '
        'TT_Simple
        '
        Me.TT_Simple.AutoPopDelay = 5000
        Me.TT_Simple.InitialDelay = 200
        Me.TT_Simple.ReshowDelay = 400
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label43)
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Controls.Add(Me.NUP_HorizontalDelta)
        Me.Panel1.Controls.Add(Me.Label39)
        Me.Panel1.Location = New System.Drawing.Point(29, 182)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(229, 100)
        Me.Panel1.TabIndex = 35
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label44)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.NUP_VerticalDelta)
        Me.Panel2.Controls.Add(Me.Label42)
        Me.Panel2.Location = New System.Drawing.Point(447, 51)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(124, 100)
        Me.Panel2.TabIndex = 36
        '
        'AW_Correction
        '
        Me.AW_Correction.AutoMoveViewPoint = False
        Me.AW_Correction.AutoScrollMinSize = New System.Drawing.Size(439, 0)
        Me.AW_Correction.Cursor = System.Windows.Forms.Cursors.Default
        Me.AW_Correction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AW_Correction.ImportantCursor = System.Windows.Forms.Cursors.Default
        Me.AW_Correction.Location = New System.Drawing.Point(0, 0)
        Me.AW_Correction.Margin = New System.Windows.Forms.Padding(6)
        Me.AW_Correction.Name = "AW_Correction"
        Me.AW_Correction.RubberBandModus = AppWorkspace.AppWorkspace.RubberBandModie.Intersect
        Me.AW_Correction.SelectedPage = Nothing
        Me.AW_Correction.SelectedPageIndex = -1
        Me.AW_Correction.ShowRubberband = False
        Me.AW_Correction.Size = New System.Drawing.Size(439, 175)
        Me.AW_Correction.TabIndex = 0
        Me.AW_Correction.TabStop = False
        Me.AW_Correction.ViewPointScaled = New System.Drawing.Point(0, 0)
        '
        'CalibrationPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.P_AdjustLimitWarning)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.Panel15)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "CalibrationPanel"
        Me.Size = New System.Drawing.Size(571, 315)
        Me.P_AdjustLimitWarning.ResumeLayout(False)
        Me.P_AdjustLimitWarning.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        CType(Me.NUP_VerticalDelta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUP_HorizontalDelta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents P_AdjustLimitWarning As Panel
    Friend WithEvents Label48 As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents ll_options As LinkLabel
    Friend WithEvents ll_selectOtherControl As LinkLabel
    Friend WithEvents LL_selectOtherPage As LinkLabel
    Friend WithEvents ll_resetCalibrationControl As LinkLabel
    Friend WithEvents Panel15 As Panel
    Friend WithEvents Panel16 As Panel
    Friend WithEvents AW_Correction As AppWorkspace.AppWorkspace
    Friend WithEvents Label44 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents NUP_VerticalDelta As NumericUpDown
    Friend WithEvents Label39 As Label
    Friend WithEvents NUP_HorizontalDelta As NumericUpDown
    Friend WithEvents LL_AdjustShouldPos As LinkLabel
    Friend WithEvents ToolTip_Style As ToolTip
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents TT_Simple As ToolTip
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
End Class
End Namespace
