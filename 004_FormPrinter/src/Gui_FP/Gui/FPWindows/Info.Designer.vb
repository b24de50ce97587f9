Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Info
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
        Me.LL_webseite = New System.Windows.Forms.LinkLabel()
        Me.L_lizenz = New System.Windows.Forms.Label()
        Me.B_close = New System.Windows.Forms.Button()
        Me.TB_Programmname = New System.Windows.Forms.Label()
        Me.LL_Vollversion_erwerben = New System.Windows.Forms.LinkLabel()
        Me.L_lizenziert_für = New System.Windows.Forms.Label()
        Me.P_Lizenziert = New System.Windows.Forms.Panel()
        Me.L_LizenzKey = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LL_Support = New System.Windows.Forms.LinkLabel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.TB_SupportInfos = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LL_SupportInfosToClipboard = New System.Windows.Forms.LinkLabel()
        Me.LL_FreePik = New System.Windows.Forms.LinkLabel()
        Me.P_Lizenziert.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LL_webseite
        '
        Me.LL_webseite.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.LL_webseite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LL_webseite.AutoSize = True
        Me.LL_webseite.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_webseite.LinkArea = New System.Windows.Forms.LinkArea(0, 72)
        Me.LL_webseite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_webseite.LinkColor = System.Drawing.Color.MidnightBlue
        Me.LL_webseite.Location = New System.Drawing.Point(317, 337)
        Me.LL_webseite.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.LL_webseite.Name = "LL_webseite"
        Me.LL_webseite.Size = New System.Drawing.Size(87, 19)
        Me.LL_webseite.TabIndex = 6
        Me.LL_webseite.TabStop = True
        Me.LL_webseite.Text = "formprinter.example"
        Me.LL_webseite.UseCompatibleTextRendering = True
        Me.LL_webseite.VisitedLinkColor = System.Drawing.Color.MediumBlue
        '
        'L_lizenz
        '
        Me.L_lizenz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.L_lizenz.AutoSize = True
        Me.L_lizenz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_lizenz.Location = New System.Drawing.Point(13, 284)
        Me.L_lizenz.Name = "L_lizenz"
        Me.L_lizenz.Size = New System.Drawing.Size(288, 45)
        Me.L_lizenz.TabIndex = 4
        Me.L_lizenz.Text = "Version 1.0.0. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Freeversion. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Copyright © Jan Beispiel. Alle Recht" &
    "e vorbehalten."
        '
        'B_close
        '
        Me.B_close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_close.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_close.Location = New System.Drawing.Point(505, 327)
        Me.B_close.Name = "B_close"
        Me.B_close.Size = New System.Drawing.Size(102, 26)
        Me.B_close.TabIndex = 0
        Me.B_close.Text = "&Ok"
        Me.B_close.UseVisualStyleBackColor = True
        '
        'TB_Programmname
        '
        Me.TB_Programmname.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Programmname.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TB_Programmname.Location = New System.Drawing.Point(12, 12)
        Me.TB_Programmname.Name = "TB_Programmname"
        Me.TB_Programmname.Size = New System.Drawing.Size(523, 22)
        Me.TB_Programmname.TabIndex = 1
        Me.TB_Programmname.Text = "FormPrinter"
        Me.TB_Programmname.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LL_Vollversion_erwerben
        '
        Me.LL_Vollversion_erwerben.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.LL_Vollversion_erwerben.AutoSize = True
        Me.LL_Vollversion_erwerben.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_Vollversion_erwerben.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Vollversion_erwerben.LinkColor = System.Drawing.Color.MidnightBlue
        Me.LL_Vollversion_erwerben.Location = New System.Drawing.Point(30, 91)
        Me.LL_Vollversion_erwerben.Name = "LL_Vollversion_erwerben"
        Me.LL_Vollversion_erwerben.Size = New System.Drawing.Size(239, 15)
        Me.LL_Vollversion_erwerben.TabIndex = 3
        Me.LL_Vollversion_erwerben.TabStop = True
        Me.LL_Vollversion_erwerben.Text = "Andere Edition des FormPrinters erwerben"
        Me.LL_Vollversion_erwerben.VisitedLinkColor = System.Drawing.Color.MediumBlue
        '
        'L_lizenziert_für
        '
        Me.L_lizenziert_für.AutoSize = True
        Me.L_lizenziert_für.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_lizenziert_für.ForeColor = System.Drawing.Color.RoyalBlue
        Me.L_lizenziert_für.Location = New System.Drawing.Point(14, 9)
        Me.L_lizenziert_für.Name = "L_lizenziert_für"
        Me.L_lizenziert_für.Size = New System.Drawing.Size(77, 15)
        Me.L_lizenziert_für.TabIndex = 0
        Me.L_lizenziert_für.Text = "Lizenziert für:"
        '
        'P_Lizenziert
        '
        Me.P_Lizenziert.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.P_Lizenziert.AutoScroll = True
        Me.P_Lizenziert.Controls.Add(Me.L_LizenzKey)
        Me.P_Lizenziert.Controls.Add(Me.L_lizenziert_für)
        Me.P_Lizenziert.Location = New System.Drawing.Point(13, 126)
        Me.P_Lizenziert.Name = "P_Lizenziert"
        Me.P_Lizenziert.Size = New System.Drawing.Size(287, 155)
        Me.P_Lizenziert.TabIndex = 5
        '
        'L_LizenzKey
        '
        Me.L_LizenzKey.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_LizenzKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_LizenzKey.Location = New System.Drawing.Point(14, 31)
        Me.L_LizenzKey.Name = "L_LizenzKey"
        Me.L_LizenzKey.Size = New System.Drawing.Size(272, 102)
        Me.L_LizenzKey.TabIndex = 1
        Me.L_LizenzKey.Text = "Lizenz-Key:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Logo
        Me.PictureBox1.Location = New System.Drawing.Point(548, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(60, 51)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 22
        Me.PictureBox1.TabStop = False
        '
        'LL_Support
        '
        Me.LL_Support.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.LL_Support.AutoSize = True
        Me.LL_Support.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_Support.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Support.LinkColor = System.Drawing.Color.MidnightBlue
        Me.LL_Support.Location = New System.Drawing.Point(30, 66)
        Me.LL_Support.Name = "LL_Support"
        Me.LL_Support.Size = New System.Drawing.Size(151, 15)
        Me.LL_Support.TabIndex = 2
        Me.LL_Support.TabStop = True
        Me.LL_Support.Text = "Lob, Fehler, Anregungen..."
        Me.LL_Support.VisitedLinkColor = System.Drawing.Color.MediumBlue
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.arrow
        Me.PictureBox2.Location = New System.Drawing.Point(16, 68)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(12, 12)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 24
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.arrow
        Me.PictureBox3.Location = New System.Drawing.Point(16, 93)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(12, 12)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 25
        Me.PictureBox3.TabStop = False
        '
        'TB_SupportInfos
        '
        Me.TB_SupportInfos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TB_SupportInfos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_SupportInfos.Location = New System.Drawing.Point(320, 109)
        Me.TB_SupportInfos.Multiline = True
        Me.TB_SupportInfos.Name = "TB_SupportInfos"
        Me.TB_SupportInfos.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_SupportInfos.Size = New System.Drawing.Size(288, 166)
        Me.TB_SupportInfos.TabIndex = 26
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(317, 93)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(173, 15)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Informationen für den Support:"
        '
        'LL_SupportInfosToClipboard
        '
        Me.LL_SupportInfosToClipboard.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.LL_SupportInfosToClipboard.AutoSize = True
        Me.LL_SupportInfosToClipboard.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_SupportInfosToClipboard.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_SupportInfosToClipboard.LinkColor = System.Drawing.Color.MidnightBlue
        Me.LL_SupportInfosToClipboard.Location = New System.Drawing.Point(317, 278)
        Me.LL_SupportInfosToClipboard.Name = "LL_SupportInfosToClipboard"
        Me.LL_SupportInfosToClipboard.Size = New System.Drawing.Size(181, 15)
        Me.LL_SupportInfosToClipboard.TabIndex = 28
        Me.LL_SupportInfosToClipboard.TabStop = True
        Me.LL_SupportInfosToClipboard.Text = "In die Zwischenablage kopieren"
        Me.LL_SupportInfosToClipboard.VisitedLinkColor = System.Drawing.Color.MediumBlue
        '
        'LL_FreePik
        '
        Me.LL_FreePik.ActiveLinkColor = System.Drawing.Color.RoyalBlue
        Me.LL_FreePik.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LL_FreePik.AutoSize = True
        Me.LL_FreePik.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LL_FreePik.LinkArea = New System.Windows.Forms.LinkArea(20, 7)
        Me.LL_FreePik.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_FreePik.LinkColor = System.Drawing.Color.MidnightBlue
        Me.LL_FreePik.Location = New System.Drawing.Point(13, 337)
        Me.LL_FreePik.Name = "LL_FreePik"
        Me.LL_FreePik.Size = New System.Drawing.Size(194, 19)
        Me.LL_FreePik.TabIndex = 29
        Me.LL_FreePik.TabStop = True
        Me.LL_FreePik.Text = "Icons teilweise von Freepik CC 3.0"
        Me.LL_FreePik.UseCompatibleTextRendering = True
        Me.LL_FreePik.VisitedLinkColor = System.Drawing.Color.MediumBlue
        '
        'Info
        '
        Me.AcceptButton = Me.B_close
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = False
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(619, 363)
        Me.Controls.Add(Me.LL_FreePik)
        Me.Controls.Add(Me.LL_SupportInfosToClipboard)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TB_SupportInfos)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.LL_Support)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.P_Lizenziert)
        Me.Controls.Add(Me.LL_Vollversion_erwerben)
        Me.Controls.Add(Me.LL_webseite)
        Me.Controls.Add(Me.L_lizenz)
        Me.Controls.Add(Me.B_close)
        Me.Controls.Add(Me.TB_Programmname)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Info"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Info"
        Me.P_Lizenziert.ResumeLayout(False)
        Me.P_Lizenziert.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LL_webseite As LinkLabel
    Friend WithEvents L_lizenz As Label
    Friend WithEvents B_close As Button
    Friend WithEvents TB_Programmname As Label
    Friend WithEvents LL_Vollversion_erwerben As LinkLabel
    Friend WithEvents L_lizenziert_für As Label
    Friend WithEvents P_Lizenziert As Panel
    Friend WithEvents L_LizenzKey As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents LL_Support As LinkLabel
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents TB_SupportInfos As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents LL_SupportInfosToClipboard As LinkLabel
    Friend WithEvents LL_FreePik As LinkLabel
End Class
End Namespace
