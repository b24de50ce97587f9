Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Updates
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
        Me.TB_Neuerungen = New System.Windows.Forms.TextBox()
        Me.B_JetztAktualisieren = New System.Windows.Forms.Button()
        Me.B_SpäterAktualisieren = New System.Windows.Forms.Button()
        Me.B_nichtAktualisieren = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cb_searchUpdates = New System.Windows.Forms.CheckBox()
        Me.L_Überschrift = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PB_Action = New System.Windows.Forms.ProgressBar()
        Me.L_Status = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TB_Neuerungen
        '
        Me.TB_Neuerungen.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Neuerungen.Location = New System.Drawing.Point(24, 45)
        Me.TB_Neuerungen.Margin = New System.Windows.Forms.Padding(4)
        Me.TB_Neuerungen.Multiline = True
        Me.TB_Neuerungen.Name = "TB_Neuerungen"
        Me.TB_Neuerungen.ReadOnly = True
        Me.TB_Neuerungen.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_Neuerungen.Size = New System.Drawing.Size(514, 164)
        Me.TB_Neuerungen.TabIndex = 5
        Me.TB_Neuerungen.Text = "(keine Beschreibung)"
        '
        'B_JetztAktualisieren
        '
        Me.B_JetztAktualisieren.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_JetztAktualisieren.Location = New System.Drawing.Point(375, 271)
        Me.B_JetztAktualisieren.Margin = New System.Windows.Forms.Padding(4)
        Me.B_JetztAktualisieren.Name = "B_JetztAktualisieren"
        Me.B_JetztAktualisieren.Size = New System.Drawing.Size(163, 30)
        Me.B_JetztAktualisieren.TabIndex = 1
        Me.B_JetztAktualisieren.Text = "&Jetzt aktualisieren"
        Me.ToolTip1.SetToolTip(Me.B_JetztAktualisieren, "Das Update wird jetzt heruntergeladen und installiert. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Das dauert nur ein paar Sekunden.")
        Me.B_JetztAktualisieren.UseVisualStyleBackColor = True
        '
        'B_SpäterAktualisieren
        '
        Me.B_SpäterAktualisieren.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_SpäterAktualisieren.Location = New System.Drawing.Point(195, 271)
        Me.B_SpäterAktualisieren.Margin = New System.Windows.Forms.Padding(4)
        Me.B_SpäterAktualisieren.Name = "B_SpäterAktualisieren"
        Me.B_SpäterAktualisieren.Size = New System.Drawing.Size(163, 30)
        Me.B_SpäterAktualisieren.TabIndex = 2
        Me.B_SpäterAktualisieren.Text = "&Später aktualisieren"
        Me.ToolTip1.SetToolTip(Me.B_SpäterAktualisieren, "Dieses Fenster wird beim nächsten Programmstart noch einmal angezeigt." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Das Update wird jetzt nicht installiert.")
        Me.B_SpäterAktualisieren.UseVisualStyleBackColor = True
        '
        'B_nichtAktualisieren
        '
        Me.B_nichtAktualisieren.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_nichtAktualisieren.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_nichtAktualisieren.Location = New System.Drawing.Point(24, 271)
        Me.B_nichtAktualisieren.Margin = New System.Windows.Forms.Padding(4)
        Me.B_nichtAktualisieren.Name = "B_nichtAktualisieren"
        Me.B_nichtAktualisieren.Size = New System.Drawing.Size(163, 30)
        Me.B_nichtAktualisieren.TabIndex = 3
        Me.B_nichtAktualisieren.Text = "&Nicht aktualisieren"
        Me.ToolTip1.SetToolTip(Me.B_nichtAktualisieren, "Dieses Update wird nicht installiert." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Dieses Fenster wird für dieses Update nicht mehr angezeigt." &
                Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Wenn Sie generell keine Updates wünschen, enthaken Sie bitte das obere Kästchen.")
        Me.B_nichtAktualisieren.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 50000
        Me.ToolTip1.AutoPopDelay = 30000
        Me.ToolTip1.InitialDelay = 600
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Info"
        '
        'cb_searchUpdates
        '
        Me.cb_searchUpdates.AutoSize = True
        Me.cb_searchUpdates.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_searchUpdates.Location = New System.Drawing.Point(24, 245)
        Me.cb_searchUpdates.Name = "cb_searchUpdates"
        Me.cb_searchUpdates.Size = New System.Drawing.Size(290, 19)
        Me.cb_searchUpdates.TabIndex = 4
        Me.cb_searchUpdates.Text = "Bei &Programmstart immer nach Updates suchen"
        Me.ToolTip1.SetToolTip(Me.cb_searchUpdates, "Wenn Sie nicht automatisch auf neue Uptdate aufmerksam gemacht werden wollen," &
                Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "können Sie das Kästchen enthaken." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
                "Sie können marnuell nach Updates suchen unter Hilfe-->Nach Updates suchen ")
        Me.cb_searchUpdates.UseVisualStyleBackColor = True
        '
        'L_Überschrift
        '
        Me.L_Überschrift.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_Überschrift.Font = New System.Drawing.Font("Trebuchet MS", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Überschrift.ForeColor = System.Drawing.Color.Olive
        Me.L_Überschrift.Location = New System.Drawing.Point(24, 9)
        Me.L_Überschrift.Name = "L_Überschrift"
        Me.L_Überschrift.Size = New System.Drawing.Size(514, 20)
        Me.L_Überschrift.TabIndex = 7
        Me.L_Überschrift.Text = "Eine neue Version ist verfügbar (Version ?)"
        Me.L_Überschrift.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(21, 213)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(376, 18)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Das Update erfolgt automatisch und dauert nur wenige Sekunden."
        '
        'PB_Action
        '
        Me.PB_Action.Location = New System.Drawing.Point(133, 108)
        Me.PB_Action.Name = "PB_Action"
        Me.PB_Action.Size = New System.Drawing.Size(231, 17)
        Me.PB_Action.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.PB_Action.TabIndex = 9
        Me.PB_Action.Visible = False
        '
        'L_Status
        '
        Me.L_Status.AutoSize = True
        Me.L_Status.Font = New System.Drawing.Font("Trebuchet MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Status.Location = New System.Drawing.Point(130, 128)
        Me.L_Status.Name = "L_Status"
        Me.L_Status.Size = New System.Drawing.Size(46, 18)
        Me.L_Status.TabIndex = 10
        Me.L_Status.Text = "Status:"
        Me.L_Status.Visible = False
        '
        'Updates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_nichtAktualisieren
        Me.ClientSize = New System.Drawing.Size(565, 315)
        Me.Controls.Add(Me.L_Status)
        Me.Controls.Add(Me.PB_Action)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.L_Überschrift)
        Me.Controls.Add(Me.cb_searchUpdates)
        Me.Controls.Add(Me.B_nichtAktualisieren)
        Me.Controls.Add(Me.B_SpäterAktualisieren)
        Me.Controls.Add(Me.B_JetztAktualisieren)
        Me.Controls.Add(Me.TB_Neuerungen)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Updates"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Neue Version verfügbar!"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TB_Neuerungen As System.Windows.Forms.TextBox
    Friend WithEvents B_JetztAktualisieren As System.Windows.Forms.Button
    Friend WithEvents B_SpäterAktualisieren As System.Windows.Forms.Button
    Friend WithEvents B_nichtAktualisieren As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cb_searchUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents L_Überschrift As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PB_Action As System.Windows.Forms.ProgressBar
    Friend WithEvents L_Status As System.Windows.Forms.Label
End Class
End Namespace
