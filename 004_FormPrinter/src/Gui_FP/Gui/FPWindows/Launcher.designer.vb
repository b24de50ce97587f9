Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Launcher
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
        Me.PB_Thumbnail = New System.Windows.Forms.PictureBox()
        Me.CB_ShowStartupWindow = New System.Windows.Forms.CheckBox()
        Me.TT_Simple = New System.Windows.Forms.ToolTip(Me.components)
        Me.LB_LastOpened = New System.Windows.Forms.ListBox()
        Me.CMS_LastForms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMS_FormularÖffnen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_OpenFormularPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMS_remove = New System.Windows.Forms.ToolStripMenuItem()
        Me.L_No_Items = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.L_LastOpened = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.RMB_OpenFormular = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        Me.RMB_NewFormular = New FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton()
        CType(Me.PB_Thumbnail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMS_LastForms.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PB_Thumbnail
        '
        Me.PB_Thumbnail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PB_Thumbnail.BackColor = System.Drawing.Color.Transparent
        Me.PB_Thumbnail.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PB_Thumbnail.Location = New System.Drawing.Point(344, 202)
        Me.PB_Thumbnail.Name = "PB_Thumbnail"
        Me.PB_Thumbnail.Size = New System.Drawing.Size(306, 197)
        Me.PB_Thumbnail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Thumbnail.TabIndex = 5
        Me.PB_Thumbnail.TabStop = False
        '
        'CB_ShowStartupWindow
        '
        Me.CB_ShowStartupWindow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_ShowStartupWindow.AutoSize = True
        Me.CB_ShowStartupWindow.BackColor = System.Drawing.Color.Transparent
        Me.CB_ShowStartupWindow.Checked = True
        Me.CB_ShowStartupWindow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_ShowStartupWindow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_ShowStartupWindow.Location = New System.Drawing.Point(26, 422)
        Me.CB_ShowStartupWindow.Name = "CB_ShowStartupWindow"
        Me.CB_ShowStartupWindow.Size = New System.Drawing.Size(271, 19)
        Me.CB_ShowStartupWindow.TabIndex = 2
        Me.CB_ShowStartupWindow.Text = "Willkommensbildschirm beim Start anzeigen"
        Me.CB_ShowStartupWindow.UseVisualStyleBackColor = False
        '
        'TT_Simple
        '
        Me.TT_Simple.AutoPopDelay = 5000
        Me.TT_Simple.InitialDelay = 1300
        Me.TT_Simple.ReshowDelay = 400
        '
        'LB_LastOpened
        '
        Me.LB_LastOpened.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LB_LastOpened.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.LB_LastOpened.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LB_LastOpened.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LB_LastOpened.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.LB_LastOpened.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_LastOpened.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.LB_LastOpened.FormattingEnabled = True
        Me.LB_LastOpened.ItemHeight = 20
        Me.LB_LastOpened.Location = New System.Drawing.Point(38, 202)
        Me.LB_LastOpened.Name = "LB_LastOpened"
        Me.LB_LastOpened.Size = New System.Drawing.Size(292, 197)
        Me.LB_LastOpened.TabIndex = 0
        '
        'CMS_LastForms
        '
        Me.CMS_LastForms.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CMS_LastForms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS_FormularÖffnen, Me.TSM_OpenFormularPath, Me.CMS_remove})
        Me.CMS_LastForms.Name = "ContextMenuStrip1"
        Me.CMS_LastForms.Size = New System.Drawing.Size(223, 70)
        '
        'CMS_FormularÖffnen
        '
        Me.CMS_FormularÖffnen.Name = "CMS_FormularÖffnen"
        Me.CMS_FormularÖffnen.Size = New System.Drawing.Size(222, 22)
        Me.CMS_FormularÖffnen.Text = "&Formular öffnen"
        '
        'TSM_OpenFormularPath
        '
        Me.TSM_OpenFormularPath.Name = "TSM_OpenFormularPath"
        Me.TSM_OpenFormularPath.Size = New System.Drawing.Size(222, 22)
        Me.TSM_OpenFormularPath.Text = "&Enthaltenden Ordner öffnen"
        '
        'CMS_remove
        '
        Me.CMS_remove.Name = "CMS_remove"
        Me.CMS_remove.Size = New System.Drawing.Size(222, 22)
        Me.CMS_remove.Text = "Aus der Liste &entfernen"
        '
        'L_No_Items
        '
        Me.L_No_Items.AutoSize = True
        Me.L_No_Items.BackColor = System.Drawing.Color.Transparent
        Me.L_No_Items.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_No_Items.Location = New System.Drawing.Point(33, 282)
        Me.L_No_Items.Name = "L_No_Items"
        Me.L_No_Items.Size = New System.Drawing.Size(238, 30)
        Me.L_No_Items.TabIndex = 1
        Me.L_No_Items.Text = "Schade :-( " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Es wurden noch keine Formulare geöffnet."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Times New Roman", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(22, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(489, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Füllen Sie Formulare schnell && sauber am Computer aus!"
        '
        'L_LastOpened
        '
        Me.L_LastOpened.AutoSize = True
        Me.L_LastOpened.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.L_LastOpened.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_LastOpened.ForeColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.L_LastOpened.Location = New System.Drawing.Point(21, 159)
        Me.L_LastOpened.Name = "L_LastOpened"
        Me.L_LastOpened.Padding = New System.Windows.Forms.Padding(0, 0, 6, 0)
        Me.L_LastOpened.Size = New System.Drawing.Size(251, 20)
        Me.L_LastOpened.TabIndex = 6
        Me.L_LastOpened.Text = "Zuletzt geöffnete Formularvorlagen"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.FormPrinter.My.Resources.Resources.Seperator2
        Me.PictureBox1.Location = New System.Drawing.Point(309, 171)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(286, 1)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.FormPrinter.My.Resources.Resources.Logo
        Me.PictureBox2.Location = New System.Drawing.Point(590, 66)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(60, 51)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 12
        Me.PictureBox2.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = Global.FormPrinter.My.Resources.Resources.Seperator2
        Me.PictureBox4.Location = New System.Drawing.Point(364, 171)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(286, 1)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 14
        Me.PictureBox4.TabStop = False
        '
        'RMB_OpenFormular
        '
        Me.RMB_OpenFormular.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_OpenFormular.BackColor = System.Drawing.Color.Transparent
        Me.RMB_OpenFormular.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_OpenFormular.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_OpenFormular.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_OpenFormular.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_OpenFormular.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_OpenFormular.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_OpenFormular.FadingSpeed = 0
        Me.RMB_OpenFormular.FlatAppearance.BorderSize = 0
        Me.RMB_OpenFormular.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_OpenFormular.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_OpenFormular.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_OpenFormular.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_OpenFormular.Image = Global.FormPrinter.My.Resources.Resources.OpenFolder_32x
        Me.RMB_OpenFormular.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_OpenFormular.ImageOffset = New System.Drawing.Point(0, 3)
        Me.RMB_OpenFormular.IsPressed = False
        Me.RMB_OpenFormular.KeepPress = False
        Me.RMB_OpenFormular.Location = New System.Drawing.Point(105, 54)
        Me.RMB_OpenFormular.MaxImageSize = New System.Drawing.Point(32, 32)
        Me.RMB_OpenFormular.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_OpenFormular.Name = "RMB_OpenFormular"
        Me.RMB_OpenFormular.Radius = 0.1!
        Me.RMB_OpenFormular.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_OpenFormular.Size = New System.Drawing.Size(70, 82)
        Me.RMB_OpenFormular.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_OpenFormular.SplitDistance = 0
        Me.RMB_OpenFormular.TabIndex = 5
        Me.RMB_OpenFormular.Text = "Vorlage &öffnen"
        Me.RMB_OpenFormular.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_OpenFormular.Title = ""
        Me.TT_Simple.SetToolTip(Me.RMB_OpenFormular, "Eine Vorlage aus der Datei öffnen")
        Me.RMB_OpenFormular.UseVisualStyleBackColor = False
        '
        'RMB_NewFormular
        '
        Me.RMB_NewFormular.Arrow = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Arrow.None
        Me.RMB_NewFormular.BackColor = System.Drawing.Color.Transparent
        Me.RMB_NewFormular.ColorBase = System.Drawing.Color.Transparent
        Me.RMB_NewFormular.ColorBaseStroke = System.Drawing.Color.Transparent
        Me.RMB_NewFormular.ColorOn = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.RMB_NewFormular.ColorOnStroke = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.RMB_NewFormular.ColorPress = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_NewFormular.ColorPressStroke = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RMB_NewFormular.FadingSpeed = 0
        Me.RMB_NewFormular.FlatAppearance.BorderSize = 0
        Me.RMB_NewFormular.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RMB_NewFormular.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMB_NewFormular.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RMB_NewFormular.GroupPos = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_groupPos.None
        Me.RMB_NewFormular.Image = Global.FormPrinter.My.Resources.Resources.NewFile_32x
        Me.RMB_NewFormular.ImageLocation = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Imagelocation.Top
        Me.RMB_NewFormular.ImageOffset = New System.Drawing.Point(0, 3)
        Me.RMB_NewFormular.IsPressed = False
        Me.RMB_NewFormular.KeepPress = False
        Me.RMB_NewFormular.Location = New System.Drawing.Point(28, 54)
        Me.RMB_NewFormular.MaxImageSize = New System.Drawing.Point(32, 32)
        Me.RMB_NewFormular.MenuPos = New System.Drawing.Point(0, 0)
        Me.RMB_NewFormular.Name = "RMB_NewFormular"
        Me.RMB_NewFormular.Radius = 0.1!
        Me.RMB_NewFormular.ShowBase = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Showbase.No
        Me.RMB_NewFormular.Size = New System.Drawing.Size(70, 82)
        Me.RMB_NewFormular.SplitButton = FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton.E_Splitbutton.No
        Me.RMB_NewFormular.SplitDistance = 0
        Me.RMB_NewFormular.TabIndex = 4
        Me.RMB_NewFormular.Text = "&Neue" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Vorlage"
        Me.RMB_NewFormular.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.RMB_NewFormular.Title = ""
        Me.TT_Simple.SetToolTip(Me.RMB_NewFormular, "Eine neue Vorlage für eigene Formulare erstellen")
        Me.RMB_NewFormular.UseVisualStyleBackColor = False
        '
        'Launcher
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(689, 462)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.L_LastOpened)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RMB_OpenFormular)
        Me.Controls.Add(Me.RMB_NewFormular)
        Me.Controls.Add(Me.L_No_Items)
        Me.Controls.Add(Me.LB_LastOpened)
        Me.Controls.Add(Me.CB_ShowStartupWindow)
        Me.Controls.Add(Me.PB_Thumbnail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Launcher"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Willkommen beim FormPrinter"
        CType(Me.PB_Thumbnail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMS_LastForms.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PB_Thumbnail As System.Windows.Forms.PictureBox
    Friend WithEvents CB_ShowStartupWindow As System.Windows.Forms.CheckBox
    Friend WithEvents LB_LastOpened As System.Windows.Forms.ListBox
    Friend WithEvents TT_Simple As System.Windows.Forms.ToolTip
    Friend WithEvents CMS_LastForms As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS_FormularÖffnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS_remove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents L_No_Items As System.Windows.Forms.Label
    Friend WithEvents TSM_OpenFormularPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RMB_NewFormular As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents RMB_OpenFormular As FormPrinter.Gui_FP.Gui.Controls.RibbonMenuButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents L_LastOpened As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
End Class
End Namespace
