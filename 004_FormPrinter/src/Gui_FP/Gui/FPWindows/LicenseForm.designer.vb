Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseForm))
        Me.HTC_Seite = New FormPrinter.Gui_FP.Gui.Controls.HideableTabControl
        Me.TP_Testzeitraum = New System.Windows.Forms.TabPage
        Me.Label4 = New System.Windows.Forms.Label
        Me.T1_L_Zeitraum = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.T1_B_Testen = New System.Windows.Forms.Button
        Me.T1_B_Registrieren = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TP_Freischalten = New System.Windows.Forms.TabPage
        Me.T2_TB_Schlüssel = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.T2_B_Kaufen = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.T2_B_Abbrechen = New System.Windows.Forms.Button
        Me.T2_B_OK = New System.Windows.Forms.Button
        Me.T2_L_Titel = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.TP_Test = New System.Windows.Forms.TabPage
        Me.T3_B_Chancel = New System.Windows.Forms.Button
        Me.T3_B_Buy = New System.Windows.Forms.Button
        Me.T3_B_Test = New System.Windows.Forms.Button
        Me.T3_L_Description = New System.Windows.Forms.Label
        Me.T3_L_Title = New System.Windows.Forms.Label
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.HTC_Seite.SuspendLayout()
        Me.TP_Testzeitraum.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_Freischalten.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_Test.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HTC_Seite
        '
        Me.HTC_Seite.Controls.Add(Me.TP_Testzeitraum)
        Me.HTC_Seite.Controls.Add(Me.TP_Freischalten)
        Me.HTC_Seite.Controls.Add(Me.TP_Test)
        Me.HTC_Seite.Location = New System.Drawing.Point(0, 0)
        Me.HTC_Seite.Multiline = True
        Me.HTC_Seite.Name = "HTC_Seite"
        Me.HTC_Seite.SelectedIndex = 0
        Me.HTC_Seite.Size = New System.Drawing.Size(420, 243)
        Me.HTC_Seite.TabIndex = 0
        '
        'TP_Testzeitraum
        '
        Me.TP_Testzeitraum.Controls.Add(Me.Label4)
        Me.TP_Testzeitraum.Controls.Add(Me.T1_L_Zeitraum)
        Me.TP_Testzeitraum.Controls.Add(Me.Label2)
        Me.TP_Testzeitraum.Controls.Add(Me.T1_B_Testen)
        Me.TP_Testzeitraum.Controls.Add(Me.T1_B_Registrieren)
        Me.TP_Testzeitraum.Controls.Add(Me.Label1)
        Me.TP_Testzeitraum.Controls.Add(Me.PictureBox1)
        Me.TP_Testzeitraum.Location = New System.Drawing.Point(4, 23)
        Me.TP_Testzeitraum.Name = "TP_Testzeitraum"
        Me.TP_Testzeitraum.Padding = New System.Windows.Forms.Padding(3)
        Me.TP_Testzeitraum.Size = New System.Drawing.Size(412, 216)
        Me.TP_Testzeitraum.TabIndex = 0
        Me.TP_Testzeitraum.Text = "Testzeitraum"
        Me.TP_Testzeitraum.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(65, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(309, 45)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Nach Ablauf müssen Sie den FormPrinter kaufen, um ihn  weiter nutzen zu können."
        '
        'T1_L_Zeitraum
        '
        Me.T1_L_Zeitraum.AutoSize = True
        Me.T1_L_Zeitraum.BackColor = System.Drawing.Color.Transparent
        Me.T1_L_Zeitraum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T1_L_Zeitraum.Location = New System.Drawing.Point(65, 121)
        Me.T1_L_Zeitraum.Name = "T1_L_Zeitraum"
        Me.T1_L_Zeitraum.Size = New System.Drawing.Size(284, 13)
        Me.T1_L_Zeitraum.TabIndex = 12
        Me.T1_L_Zeitraum.Text = "Sie können den FormPrinter noch X Tage testen."
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(65, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(309, 50)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Sie können den FormPrinter 10 Tage lang testen. Als einzige Einschränkung wird i" & _
            "n dieser Zeit beim Ausdruck ein Hinweis auf die Testversion mitgedruckt."
        '
        'T1_B_Testen
        '
        Me.T1_B_Testen.Location = New System.Drawing.Point(219, 210)
        Me.T1_B_Testen.Name = "T1_B_Testen"
        Me.T1_B_Testen.Size = New System.Drawing.Size(98, 23)
        Me.T1_B_Testen.TabIndex = 1
        Me.T1_B_Testen.Text = "weiter testen"
        Me.T1_B_Testen.UseVisualStyleBackColor = True
        '
        'T1_B_Registrieren
        '
        Me.T1_B_Registrieren.Location = New System.Drawing.Point(104, 210)
        Me.T1_B_Registrieren.Name = "T1_B_Registrieren"
        Me.T1_B_Registrieren.Size = New System.Drawing.Size(98, 23)
        Me.T1_B_Registrieren.TabIndex = 0
        Me.T1_B_Registrieren.Text = "Freischalten >>"
        Me.T1_B_Registrieren.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(64, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(259, 22)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Testversion des FormPrinters"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = Global.FormPrinter.My.Resources.Resources.Lock
        Me.PictureBox1.Location = New System.Drawing.Point(14, 11)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'TP_Freischalten
        '
        Me.TP_Freischalten.Controls.Add(Me.T2_TB_Schlüssel)
        Me.TP_Freischalten.Controls.Add(Me.Label5)
        Me.TP_Freischalten.Controls.Add(Me.T2_B_Kaufen)
        Me.TP_Freischalten.Controls.Add(Me.Label7)
        Me.TP_Freischalten.Controls.Add(Me.T2_B_Abbrechen)
        Me.TP_Freischalten.Controls.Add(Me.T2_B_OK)
        Me.TP_Freischalten.Controls.Add(Me.T2_L_Titel)
        Me.TP_Freischalten.Controls.Add(Me.PictureBox2)
        Me.TP_Freischalten.Location = New System.Drawing.Point(4, 23)
        Me.TP_Freischalten.Name = "TP_Freischalten"
        Me.TP_Freischalten.Padding = New System.Windows.Forms.Padding(3)
        Me.TP_Freischalten.Size = New System.Drawing.Size(412, 216)
        Me.TP_Freischalten.TabIndex = 1
        Me.TP_Freischalten.Text = "Testversion freischalten"
        Me.TP_Freischalten.UseVisualStyleBackColor = True
        '
        'T2_TB_Schlüssel
        '
        Me.T2_TB_Schlüssel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T2_TB_Schlüssel.Location = New System.Drawing.Point(68, 168)
        Me.T2_TB_Schlüssel.MaxLength = 11
        Me.T2_TB_Schlüssel.Name = "T2_TB_Schlüssel"
        Me.T2_TB_Schlüssel.Size = New System.Drawing.Size(139, 20)
        Me.T2_TB_Schlüssel.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(65, 130)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(309, 35)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Nachdem Sie den Registrierschlüssel zugeschickt bekommen haben, geben Sie ihn bit" & _
            "te hier ein:"
        '
        'T2_B_Kaufen
        '
        Me.T2_B_Kaufen.Location = New System.Drawing.Point(68, 90)
        Me.T2_B_Kaufen.Name = "T2_B_Kaufen"
        Me.T2_B_Kaufen.Size = New System.Drawing.Size(149, 23)
        Me.T2_B_Kaufen.TabIndex = 0
        Me.T2_B_Kaufen.Text = "Lizenzschlüssel anfordern"
        Me.T2_B_Kaufen.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(65, 52)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(309, 35)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Wenn Sie das Programm nun kaufen möchten, klicken Sie bitte auf ""Lizenzschlüssel " & _
            "anfordern""."
        '
        'T2_B_Abbrechen
        '
        Me.T2_B_Abbrechen.Location = New System.Drawing.Point(331, 210)
        Me.T2_B_Abbrechen.Name = "T2_B_Abbrechen"
        Me.T2_B_Abbrechen.Size = New System.Drawing.Size(74, 23)
        Me.T2_B_Abbrechen.TabIndex = 3
        Me.T2_B_Abbrechen.Text = "&Abbrechen"
        Me.T2_B_Abbrechen.UseVisualStyleBackColor = True
        '
        'T2_B_OK
        '
        Me.T2_B_OK.Enabled = False
        Me.T2_B_OK.Location = New System.Drawing.Point(248, 210)
        Me.T2_B_OK.Name = "T2_B_OK"
        Me.T2_B_OK.Size = New System.Drawing.Size(74, 23)
        Me.T2_B_OK.TabIndex = 2
        Me.T2_B_OK.Text = "&OK"
        Me.T2_B_OK.UseVisualStyleBackColor = True
        '
        'T2_L_Titel
        '
        Me.T2_L_Titel.AutoSize = True
        Me.T2_L_Titel.BackColor = System.Drawing.Color.Transparent
        Me.T2_L_Titel.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T2_L_Titel.Location = New System.Drawing.Point(64, 15)
        Me.T2_L_Titel.Name = "T2_L_Titel"
        Me.T2_L_Titel.Size = New System.Drawing.Size(204, 22)
        Me.T2_L_Titel.TabIndex = 15
        Me.T2_L_Titel.Text = "Vollversion freischalten"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Image = Global.FormPrinter.My.Resources.Resources.Lock
        Me.PictureBox2.Location = New System.Drawing.Point(14, 11)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 14
        Me.PictureBox2.TabStop = False
        '
        'TP_Test
        '
        Me.TP_Test.Controls.Add(Me.T3_B_Chancel)
        Me.TP_Test.Controls.Add(Me.T3_B_Buy)
        Me.TP_Test.Controls.Add(Me.T3_B_Test)
        Me.TP_Test.Controls.Add(Me.T3_L_Description)
        Me.TP_Test.Controls.Add(Me.T3_L_Title)
        Me.TP_Test.Controls.Add(Me.PictureBox3)
        Me.TP_Test.Location = New System.Drawing.Point(4, 23)
        Me.TP_Test.Name = "TP_Test"
        Me.TP_Test.Size = New System.Drawing.Size(412, 216)
        Me.TP_Test.TabIndex = 2
        Me.TP_Test.Text = "Test"
        Me.TP_Test.UseVisualStyleBackColor = True
        '
        'T3_B_Chancel
        '
        Me.T3_B_Chancel.Image = Global.FormPrinter.My.Resources.Resources.Delete_32x32
        Me.T3_B_Chancel.Location = New System.Drawing.Point(149, 163)
        Me.T3_B_Chancel.Name = "T3_B_Chancel"
        Me.T3_B_Chancel.Size = New System.Drawing.Size(75, 53)
        Me.T3_B_Chancel.TabIndex = 28
        Me.T3_B_Chancel.Text = "&Abbrechen"
        Me.T3_B_Chancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.T3_B_Chancel.UseVisualStyleBackColor = True
        '
        'T3_B_Buy
        '
        Me.T3_B_Buy.Image = Global.FormPrinter.My.Resources.Resources.Keys
        Me.T3_B_Buy.Location = New System.Drawing.Point(328, 163)
        Me.T3_B_Buy.Name = "T3_B_Buy"
        Me.T3_B_Buy.Size = New System.Drawing.Size(75, 53)
        Me.T3_B_Buy.TabIndex = 27
        Me.T3_B_Buy.Text = "&Lizenzieren"
        Me.T3_B_Buy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.T3_B_Buy.UseVisualStyleBackColor = True
        '
        'T3_B_Test
        '
        Me.T3_B_Test.Image = Global.FormPrinter.My.Resources.Resources.Tick
        Me.T3_B_Test.Location = New System.Drawing.Point(68, 163)
        Me.T3_B_Test.Name = "T3_B_Test"
        Me.T3_B_Test.Size = New System.Drawing.Size(75, 53)
        Me.T3_B_Test.TabIndex = 26
        Me.T3_B_Test.Text = "&Testen"
        Me.T3_B_Test.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.T3_B_Test.UseVisualStyleBackColor = True
        '
        'T3_L_Description
        '
        Me.T3_L_Description.BackColor = System.Drawing.Color.Transparent
        Me.T3_L_Description.Location = New System.Drawing.Point(65, 58)
        Me.T3_L_Description.Name = "T3_L_Description"
        Me.T3_L_Description.Size = New System.Drawing.Size(331, 101)
        Me.T3_L_Description.TabIndex = 14
        Me.T3_L_Description.Text = resources.GetString("T3_L_Description.Text")
        '
        'T3_L_Title
        '
        Me.T3_L_Title.AutoSize = True
        Me.T3_L_Title.BackColor = System.Drawing.Color.Transparent
        Me.T3_L_Title.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T3_L_Title.Location = New System.Drawing.Point(64, 15)
        Me.T3_L_Title.Name = "T3_L_Title"
        Me.T3_L_Title.Size = New System.Drawing.Size(178, 22)
        Me.T3_L_Title.TabIndex = 13
        Me.T3_L_Title.Text = "{EDITION}-Funktion"
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.Image = Global.FormPrinter.My.Resources.Resources.Lock
        Me.PictureBox3.Location = New System.Drawing.Point(14, 11)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 12
        Me.PictureBox3.TabStop = False
        '
        'LicenseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(419, 243)
        Me.Controls.Add(Me.HTC_Seite)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Registrierung"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.HTC_Seite.ResumeLayout(False)
        Me.TP_Testzeitraum.ResumeLayout(False)
        Me.TP_Testzeitraum.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_Freischalten.ResumeLayout(False)
        Me.TP_Freischalten.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_Test.ResumeLayout(False)
        Me.TP_Test.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HTC_Seite As FormPrinter.Gui_FP.Gui.Controls.HideableTabControl
    Friend WithEvents TP_Testzeitraum As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents T1_L_Zeitraum As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents T1_B_Testen As System.Windows.Forms.Button
    Friend WithEvents T1_B_Registrieren As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TP_Freischalten As System.Windows.Forms.TabPage
    Friend WithEvents T2_TB_Schlüssel As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents T2_B_Kaufen As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents T2_B_Abbrechen As System.Windows.Forms.Button
    Friend WithEvents T2_B_OK As System.Windows.Forms.Button
    Friend WithEvents T2_L_Titel As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TP_Test As System.Windows.Forms.TabPage
    Friend WithEvents T3_L_Description As System.Windows.Forms.Label
    Friend WithEvents T3_L_Title As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents T3_B_Test As System.Windows.Forms.Button
    Friend WithEvents T3_B_Chancel As System.Windows.Forms.Button
    Friend WithEvents T3_B_Buy As System.Windows.Forms.Button

End Class
End Namespace
