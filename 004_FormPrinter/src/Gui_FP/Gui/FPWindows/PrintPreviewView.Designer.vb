Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintPreviewView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintPreviewView))
        Me.B_Print = New System.Windows.Forms.Button()
        Me.B_AbortOrClose = New System.Windows.Forms.Button()
        Me.PC_Preview = New AppWorkspace.AdditionalControls.PreviewControl()
        Me.l_Zoom = New System.Windows.Forms.Label()
        Me.ZC_Zoom = New AppWorkspace.AdditionalControls.ZoomControl()
        Me.B_AutoAdjustZoom = New System.Windows.Forms.Button()
        Me.L_CurrentAndMaxPage = New System.Windows.Forms.Label()
        Me.B_NextPage = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.B_PreviousPage = New System.Windows.Forms.Button()
        Me.CB_RenderBackground = New System.Windows.Forms.CheckBox()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'B_Print
        '
        Me.B_Print.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Print.Location = New System.Drawing.Point(713, 12)
        Me.B_Print.Name = "B_Print"
        Me.B_Print.Size = New System.Drawing.Size(107, 30)
        Me.B_Print.TabIndex = 0
        Me.B_Print.Text = "&Drucken"
        Me.B_Print.UseVisualStyleBackColor = True
        '
        'B_AbortOrClose
        '
        Me.B_AbortOrClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_AbortOrClose.Location = New System.Drawing.Point(826, 12)
        Me.B_AbortOrClose.Name = "B_AbortOrClose"
        Me.B_AbortOrClose.Size = New System.Drawing.Size(107, 30)
        Me.B_AbortOrClose.TabIndex = 1
        Me.B_AbortOrClose.Text = "Abbrechen"
        Me.B_AbortOrClose.UseVisualStyleBackColor = True
        '
        'PC_Preview
        '
        Me.PC_Preview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PC_Preview.AutoScrollMinSize = New System.Drawing.Size(921, 0)
        Me.PC_Preview.CollisionBehavior = AppWorkspace.AppWorkspace.CollisionBehaviors.Demarcation
        Me.PC_Preview.Cursor = System.Windows.Forms.Cursors.Default
        Me.PC_Preview.ImportantCursor = System.Windows.Forms.Cursors.Default
        Me.PC_Preview.Location = New System.Drawing.Point(11, 49)
        Me.PC_Preview.LogicScaleFactor = 1.0!
        Me.PC_Preview.Name = "PC_Preview"
        Me.PC_Preview.Renderer = Nothing
        Me.PC_Preview.RubberBandModus = AppWorkspace.AppWorkspace.RubberBandModie.Intersect
        Me.PC_Preview.SelectedPage = Nothing
        Me.PC_Preview.SelectedPageIndex = -1
        Me.PC_Preview.ShowRubberband = False
        Me.PC_Preview.Size = New System.Drawing.Size(921, 503)
        Me.PC_Preview.TabIndex = 2
        Me.PC_Preview.TabStop = False
        Me.PC_Preview.ViewPointScaled = New System.Drawing.Point(0, 0)
        '
        'l_Zoom
        '
        Me.l_Zoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.l_Zoom.AutoSize = True
        Me.l_Zoom.BackColor = System.Drawing.Color.Transparent
        Me.l_Zoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.l_Zoom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(23, Byte), Integer), CType(CType(43, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.l_Zoom.Location = New System.Drawing.Point(728, 565)
        Me.l_Zoom.Name = "l_Zoom"
        Me.l_Zoom.Size = New System.Drawing.Size(42, 15)
        Me.l_Zoom.TabIndex = 4
        Me.l_Zoom.Text = "100 %"
        '
        'ZC_Zoom
        '
        Me.ZC_Zoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZC_Zoom.BackColor = System.Drawing.Color.Transparent
        Me.ZC_Zoom.LargeChange = 0.1!
        Me.ZC_Zoom.Location = New System.Drawing.Point(775, 564)
        Me.ZC_Zoom.MaxValue = 4.0!
        Me.ZC_Zoom.MinValue = 0.1!
        Me.ZC_Zoom.Name = "ZC_Zoom"
        Me.ZC_Zoom.Size = New System.Drawing.Size(132, 16)
        Me.ZC_Zoom.SmallChange = 0.01!
        Me.ZC_Zoom.TabIndex = 5
        Me.ZC_Zoom.Text = "ZoomControl1"
        Me.ZC_Zoom.Value = 1.0!
        '
        'B_AutoAdjustZoom
        '
        Me.B_AutoAdjustZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_AutoAdjustZoom.BackgroundImage = Global.FormPrinter.My.Resources.Resources.AutoAdjustZoom
        Me.B_AutoAdjustZoom.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.B_AutoAdjustZoom.Location = New System.Drawing.Point(913, 563)
        Me.B_AutoAdjustZoom.Name = "B_AutoAdjustZoom"
        Me.B_AutoAdjustZoom.Size = New System.Drawing.Size(20, 20)
        Me.B_AutoAdjustZoom.TabIndex = 6
        Me.B_AutoAdjustZoom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.B_AutoAdjustZoom.UseVisualStyleBackColor = False
        '
        'L_CurrentAndMaxPage
        '
        Me.L_CurrentAndMaxPage.AutoSize = True
        Me.L_CurrentAndMaxPage.Location = New System.Drawing.Point(26, 5)
        Me.L_CurrentAndMaxPage.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.L_CurrentAndMaxPage.Name = "L_CurrentAndMaxPage"
        Me.L_CurrentAndMaxPage.Size = New System.Drawing.Size(46, 15)
        Me.L_CurrentAndMaxPage.TabIndex = 1
        Me.L_CurrentAndMaxPage.Text = "0 von 0"
        '
        'B_NextPage
        '
        Me.B_NextPage.Location = New System.Drawing.Point(75, 0)
        Me.B_NextPage.Margin = New System.Windows.Forms.Padding(0)
        Me.B_NextPage.Name = "B_NextPage"
        Me.B_NextPage.Size = New System.Drawing.Size(23, 23)
        Me.B_NextPage.TabIndex = 2
        Me.B_NextPage.Text = ">"
        Me.B_NextPage.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.B_PreviousPage)
        Me.FlowLayoutPanel1.Controls.Add(Me.L_CurrentAndMaxPage)
        Me.FlowLayoutPanel1.Controls.Add(Me.B_NextPage)
        Me.FlowLayoutPanel1.Controls.Add(Me.CB_RenderBackground)
        Me.FlowLayoutPanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(9, 560)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(546, 26)
        Me.FlowLayoutPanel1.TabIndex = 3
        '
        'B_PreviousPage
        '
        Me.B_PreviousPage.Location = New System.Drawing.Point(0, 0)
        Me.B_PreviousPage.Margin = New System.Windows.Forms.Padding(0)
        Me.B_PreviousPage.Name = "B_PreviousPage"
        Me.B_PreviousPage.Size = New System.Drawing.Size(23, 23)
        Me.B_PreviousPage.TabIndex = 0
        Me.B_PreviousPage.Text = "<"
        Me.B_PreviousPage.UseVisualStyleBackColor = True
        '
        'CB_RenderBackground
        '
        Me.CB_RenderBackground.AutoSize = True
        Me.CB_RenderBackground.Location = New System.Drawing.Point(118, 5)
        Me.CB_RenderBackground.Margin = New System.Windows.Forms.Padding(20, 5, 3, 3)
        Me.CB_RenderBackground.Name = "CB_RenderBackground"
        Me.CB_RenderBackground.Size = New System.Drawing.Size(275, 19)
        Me.CB_RenderBackground.TabIndex = 3
        Me.CB_RenderBackground.Text = "Hintergrund anzeigen (wird nicht mitgedruckt)"
        Me.CB_RenderBackground.UseVisualStyleBackColor = True
        '
        'PrintPreviewView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(945, 591)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.l_Zoom)
        Me.Controls.Add(Me.PC_Preview)
        Me.Controls.Add(Me.ZC_Zoom)
        Me.Controls.Add(Me.B_AutoAdjustZoom)
        Me.Controls.Add(Me.B_AbortOrClose)
        Me.Controls.Add(Me.B_Print)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "PrintPreviewView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Druckvorschau"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents B_Print As Button
    Friend WithEvents B_AbortOrClose As Button
    Friend WithEvents PC_Preview As AppWorkspace.AdditionalControls.PreviewControl
    Friend WithEvents l_Zoom As Label
    Friend WithEvents ZC_Zoom As AppWorkspace.AdditionalControls.ZoomControl
    Friend WithEvents B_AutoAdjustZoom As Button
    Friend WithEvents L_CurrentAndMaxPage As Label
    Friend WithEvents B_NextPage As Button
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents B_PreviousPage As Button
    Friend WithEvents CB_RenderBackground As CheckBox
End Class
End Namespace
