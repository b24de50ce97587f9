Namespace Gui_FP.Gui.SetupWindow
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupWindowBase
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
                DisposeInternal()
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
        Me.PB_Zurück = New System.Windows.Forms.PictureBox()
        Me.P_Header = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BT_Weiter = New FormPrinter.Gui_FP.Gui.Controls.DebounceButton()
        Me.BT_Abbrechen = New FormPrinter.Gui_FP.Gui.Controls.DebounceButton()
        Me.TT_Info = New System.Windows.Forms.ToolTip(Me.components)
        Me.p_BottomBorderLine = New System.Windows.Forms.Panel()
        Me.P_Footer = New System.Windows.Forms.Panel()
        Me.P_CurrentPage = New System.Windows.Forms.Panel()
        CType(Me.PB_Zurück, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.P_Header.SuspendLayout()
        Me.P_Footer.SuspendLayout()
        Me.SuspendLayout()
        '
        'PB_Zurück
        '
        Me.PB_Zurück.BackColor = System.Drawing.Color.Transparent
        Me.PB_Zurück.Location = New System.Drawing.Point(27, 1)
        Me.PB_Zurück.Margin = New System.Windows.Forms.Padding(4)
        Me.PB_Zurück.Name = "PB_Zurück"
        Me.PB_Zurück.Size = New System.Drawing.Size(29, 29)
        Me.PB_Zurück.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_Zurück.TabIndex = 6
        Me.PB_Zurück.TabStop = False
        Me.PB_Zurück.Tag = "disabled"
        '
        'P_Header
        '
        Me.P_Header.BackColor = System.Drawing.Color.FromArgb(CType(CType(184, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.P_Header.Controls.Add(Me.Label1)
        Me.P_Header.Controls.Add(Me.PB_Zurück)
        Me.P_Header.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Header.Location = New System.Drawing.Point(0, 0)
        Me.P_Header.Margin = New System.Windows.Forms.Padding(4)
        Me.P_Header.Name = "P_Header"
        Me.P_Header.Size = New System.Drawing.Size(717, 40)
        Me.P_Header.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(77, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(149, 15)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Set this text in code, please"
        Me.Label1.Visible = False
        '
        'BT_Weiter
        '
        Me.BT_Weiter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BT_Weiter.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BT_Weiter.Location = New System.Drawing.Point(468, 11)
        Me.BT_Weiter.Margin = New System.Windows.Forms.Padding(4)
        Me.BT_Weiter.Name = "BT_Weiter"
        Me.BT_Weiter.Size = New System.Drawing.Size(115, 26)
        Me.BT_Weiter.TabIndex = 0
        Me.BT_Weiter.Text = "&Weiter"
        Me.BT_Weiter.UseVisualStyleBackColor = True
        '
        'BT_Abbrechen
        '
        Me.BT_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BT_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BT_Abbrechen.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BT_Abbrechen.Location = New System.Drawing.Point(589, 11)
        Me.BT_Abbrechen.Margin = New System.Windows.Forms.Padding(4)
        Me.BT_Abbrechen.Name = "BT_Abbrechen"
        Me.BT_Abbrechen.Size = New System.Drawing.Size(116, 26)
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
        'p_BottomBorderLine
        '
        Me.p_BottomBorderLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.p_BottomBorderLine.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.p_BottomBorderLine.Location = New System.Drawing.Point(0, 1)
        Me.p_BottomBorderLine.Margin = New System.Windows.Forms.Padding(4)
        Me.p_BottomBorderLine.Name = "p_BottomBorderLine"
        Me.p_BottomBorderLine.Size = New System.Drawing.Size(1201, 1)
        Me.p_BottomBorderLine.TabIndex = 10
        '
        'P_Footer
        '
        Me.P_Footer.Controls.Add(Me.p_BottomBorderLine)
        Me.P_Footer.Controls.Add(Me.BT_Abbrechen)
        Me.P_Footer.Controls.Add(Me.BT_Weiter)
        Me.P_Footer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.P_Footer.Location = New System.Drawing.Point(0, 514)
        Me.P_Footer.Name = "P_Footer"
        Me.P_Footer.Size = New System.Drawing.Size(717, 50)
        Me.P_Footer.TabIndex = 12
        '
        'P_CurrentPage
        '
        Me.P_CurrentPage.AutoScroll = True
        Me.P_CurrentPage.AutoScrollMinSize = New System.Drawing.Size(0, 399)
        Me.P_CurrentPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_CurrentPage.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P_CurrentPage.Location = New System.Drawing.Point(0, 40)
        Me.P_CurrentPage.Margin = New System.Windows.Forms.Padding(4)
        Me.P_CurrentPage.Name = "P_CurrentPage"
        Me.P_CurrentPage.Size = New System.Drawing.Size(717, 474)
        Me.P_CurrentPage.TabIndex = 13
        '
        'SetupWindowBase
        '
        Me.AcceptButton = Me.BT_Weiter
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.BT_Abbrechen
        Me.ClientSize = New System.Drawing.Size(717, 564)
        Me.Controls.Add(Me.P_CurrentPage)
        Me.Controls.Add(Me.P_Footer)
        Me.Controls.Add(Me.P_Header)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupWindowBase"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PB_Zurück, System.ComponentModel.ISupportInitialize).EndInit()
        Me.P_Header.ResumeLayout(False)
        Me.P_Header.PerformLayout()
        Me.P_Footer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PB_Zurück As PictureBox
    Friend WithEvents BT_Weiter As FormPrinter.Gui_FP.Gui.Controls.DebounceButton
    Friend WithEvents BT_Abbrechen As FormPrinter.Gui_FP.Gui.Controls.DebounceButton
    Friend WithEvents TT_Info As ToolTip
    Private WithEvents P_Header As Panel
    Private WithEvents Label1 As Label
    Private WithEvents p_BottomBorderLine As Panel
    Friend WithEvents P_Footer As Panel
    Friend WithEvents P_CurrentPage As Panel
End Class
End Namespace
