Namespace Gui_FP.Gui.FPWindows.SetupWindow
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupWindowBase
	Inherits System.Windows.Forms.Form

	'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.PB_Zurück = New System.Windows.Forms.PictureBox
		Me.p_BottomBorderLine = New System.Windows.Forms.Panel
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.Label1 = New System.Windows.Forms.Label
		Me.BT_Weiter = New System.Windows.Forms.Button
		Me.BT_Abbrechen = New System.Windows.Forms.Button
		Me.TT_Info = New System.Windows.Forms.ToolTip(Me.components)
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PB_Zurück, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel3.SuspendLayout()
		Me.SuspendLayout()
		'
		'PictureBox1
		'
		Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
		Me.PictureBox1.Location = New System.Drawing.Point(39, 11)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
		Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.PictureBox1.TabIndex = 6
		Me.PictureBox1.TabStop = False
		'
		'PB_Zurück
		'
		Me.PB_Zurück.BackColor = System.Drawing.Color.Transparent
		Me.PB_Zurück.Image = My.Resources.Resources.back_disabled
		Me.PB_Zurück.Location = New System.Drawing.Point(2, 7)
		Me.PB_Zurück.Name = "PB_Zurück"
		Me.PB_Zurück.Size = New System.Drawing.Size(25, 25)
		Me.PB_Zurück.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.PB_Zurück.TabIndex = 6
		Me.PB_Zurück.TabStop = False
		Me.PB_Zurück.Tag = "disabled"
		'
		'p_BottomBorderLine
		'
		Me.p_BottomBorderLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.p_BottomBorderLine.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer))
		Me.p_BottomBorderLine.Location = New System.Drawing.Point(0, 447)
		Me.p_BottomBorderLine.Name = "p_BottomBorderLine"
		Me.p_BottomBorderLine.Size = New System.Drawing.Size(616, 1)
		Me.p_BottomBorderLine.TabIndex = 10
		'
		'Panel3
		'
		Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(184, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(233, Byte), Integer))
		Me.Panel3.Controls.Add(Me.Label1)
		Me.Panel3.Controls.Add(Me.PictureBox1)
		Me.Panel3.Controls.Add(Me.PB_Zurück)
		Me.Panel3.Location = New System.Drawing.Point(0, 0)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(616, 41)
		Me.Panel3.TabIndex = 11
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.ForeColor = System.Drawing.Color.White
		Me.Label1.Location = New System.Drawing.Point(66, 14)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(140, 13)
		Me.Label1.TabIndex = 7
		Me.Label1.Text = "Set this text in code, please."
		Me.Label1.Visible = False
		'
		'BT_Weiter
		'
		Me.BT_Weiter.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.BT_Weiter.Location = New System.Drawing.Point(400, 457)
		Me.BT_Weiter.Name = "BT_Weiter"
		Me.BT_Weiter.Size = New System.Drawing.Size(98, 23)
		Me.BT_Weiter.TabIndex = 0
		Me.BT_Weiter.Text = "&Weiter"
		Me.BT_Weiter.UseVisualStyleBackColor = True
		'
		'BT_Abbrechen
		'
		Me.BT_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.BT_Abbrechen.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.BT_Abbrechen.Location = New System.Drawing.Point(504, 457)
		Me.BT_Abbrechen.Name = "BT_Abbrechen"
		Me.BT_Abbrechen.Size = New System.Drawing.Size(99, 23)
		Me.BT_Abbrechen.TabIndex = 1
		Me.BT_Abbrechen.Text = "&Abbrechen"
		Me.BT_Abbrechen.UseVisualStyleBackColor = True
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
		'SetupWindowBase
		'
		Me.AcceptButton = Me.BT_Weiter
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.BT_Abbrechen
		Me.ClientSize = New System.Drawing.Size(614, 489)
		Me.Controls.Add(Me.BT_Abbrechen)
		Me.Controls.Add(Me.Panel3)
		Me.Controls.Add(Me.p_BottomBorderLine)
		Me.Controls.Add(Me.BT_Weiter)
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SetupWindowBase"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PB_Zurück, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel3.ResumeLayout(False)
		Me.Panel3.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents PB_Zurück As System.Windows.Forms.PictureBox
	Friend WithEvents BT_Weiter As System.Windows.Forms.Button
	Friend WithEvents BT_Abbrechen As System.Windows.Forms.Button
	Friend WithEvents TT_Info As System.Windows.Forms.ToolTip
	Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Private WithEvents p_BottomBorderLine As System.Windows.Forms.Panel
	Private WithEvents Panel3 As System.Windows.Forms.Panel
	Private WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
