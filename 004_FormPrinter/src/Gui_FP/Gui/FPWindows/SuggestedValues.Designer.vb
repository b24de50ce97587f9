Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SuggestedValues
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
        Me.B_OK = New System.Windows.Forms.Button()
        Me.B_Abbrechen = New System.Windows.Forms.Button()
        Me.TT_Simple = New System.Windows.Forms.ToolTip(Me.components)
        Me.B_Delete = New System.Windows.Forms.Button()
        Me.B_Add = New System.Windows.Forms.Button()
        Me.HTC_Basis = New FormPrinter.Gui_FP.Gui.Controls.HideableTabControl()
        Me.TP_Multiline = New System.Windows.Forms.TabPage()
        Me.P_Container = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TP_SingleLine = New System.Windows.Forms.TabPage()
        Me.TB_SingleLineSuggestedValues = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HTC_Basis.SuspendLayout()
        Me.TP_Multiline.SuspendLayout()
        Me.TP_SingleLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'B_OK
        '
        Me.B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_OK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_OK.Location = New System.Drawing.Point(417, 388)
        Me.B_OK.Name = "B_OK"
        Me.B_OK.Size = New System.Drawing.Size(90, 26)
        Me.B_OK.TabIndex = 1
        Me.B_OK.Text = "&OK"
        Me.B_OK.UseVisualStyleBackColor = True
        '
        'B_Abbrechen
        '
        Me.B_Abbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Abbrechen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Abbrechen.Location = New System.Drawing.Point(513, 388)
        Me.B_Abbrechen.Name = "B_Abbrechen"
        Me.B_Abbrechen.Size = New System.Drawing.Size(90, 26)
        Me.B_Abbrechen.TabIndex = 2
        Me.B_Abbrechen.Text = "&Abbrechen"
        Me.B_Abbrechen.UseVisualStyleBackColor = True
        '
        'TT_Simple
        '
        Me.TT_Simple.AutomaticDelay = 50000
        Me.TT_Simple.AutoPopDelay = 30000
        Me.TT_Simple.InitialDelay = 500
        Me.TT_Simple.ReshowDelay = 100
        Me.TT_Simple.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.TT_Simple.ToolTipTitle = "Info"
        '
        'B_Delete
        '
        Me.B_Delete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Delete.Image = My.Resources.Resources.DeleteHS
        Me.B_Delete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B_Delete.Location = New System.Drawing.Point(476, 94)
        Me.B_Delete.Name = "B_Delete"
        Me.B_Delete.Size = New System.Drawing.Size(115, 27)
        Me.B_Delete.TabIndex = 2
        Me.B_Delete.Text = " &Löschen"
        Me.B_Delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.TT_Simple.SetToolTip(Me.B_Delete, "Markierten Standardwert löschen")
        Me.B_Delete.UseVisualStyleBackColor = True
        '
        'B_Add
        '
        Me.B_Add.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Add.Image = My.Resources.Resources.Add_16x
        Me.B_Add.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B_Add.Location = New System.Drawing.Point(476, 60)
        Me.B_Add.Name = "B_Add"
        Me.B_Add.Size = New System.Drawing.Size(115, 28)
        Me.B_Add.TabIndex = 1
        Me.B_Add.Text = " &Hinzufügen"
        Me.B_Add.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.TT_Simple.SetToolTip(Me.B_Add, "neuen Standardwert hinzufügen")
        Me.B_Add.UseVisualStyleBackColor = True
        '
        'HTC_Basis
        '
        Me.HTC_Basis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.HTC_Basis.Controls.Add(Me.TP_Multiline)
        Me.HTC_Basis.Controls.Add(Me.TP_SingleLine)
        Me.HTC_Basis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HTC_Basis.Location = New System.Drawing.Point(0, 0)
        Me.HTC_Basis.Margin = New System.Windows.Forms.Padding(2)
        Me.HTC_Basis.Multiline = True
        Me.HTC_Basis.Name = "HTC_Basis"
        Me.HTC_Basis.SelectedIndex = 0
        Me.HTC_Basis.Size = New System.Drawing.Size(615, 384)
        Me.HTC_Basis.TabIndex = 1
        Me.HTC_Basis.TabStop = False
        '
        'TP_Multiline
        '
        Me.TP_Multiline.Controls.Add(Me.P_Container)
        Me.TP_Multiline.Controls.Add(Me.Label1)
        Me.TP_Multiline.Controls.Add(Me.B_Delete)
        Me.TP_Multiline.Controls.Add(Me.B_Add)
        Me.TP_Multiline.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TP_Multiline.Location = New System.Drawing.Point(4, 25)
        Me.TP_Multiline.Margin = New System.Windows.Forms.Padding(2)
        Me.TP_Multiline.Name = "TP_Multiline"
        Me.TP_Multiline.Padding = New System.Windows.Forms.Padding(2)
        Me.TP_Multiline.Size = New System.Drawing.Size(607, 355)
        Me.TP_Multiline.TabIndex = 0
        Me.TP_Multiline.Text = "TP_Multiline"
        Me.TP_Multiline.UseVisualStyleBackColor = True
        '
        'P_Container
        '
        Me.P_Container.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.P_Container.AutoScroll = True
        Me.P_Container.Location = New System.Drawing.Point(19, 60)
        Me.P_Container.Margin = New System.Windows.Forms.Padding(2)
        Me.P_Container.Name = "P_Container"
        Me.P_Container.Size = New System.Drawing.Size(448, 276)
        Me.P_Container.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(17, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(574, 49)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Mit gespeicherten Texten können Sie das Textfeld beim Ausfüllen aus einem Aufklapp" &
    "menü füllen." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Schreiben Sie einen Standardtext pro Zeile."
        '
        'TP_SingleLine
        '
        Me.TP_SingleLine.Controls.Add(Me.TB_SingleLineSuggestedValues)
        Me.TP_SingleLine.Controls.Add(Me.Label2)
        Me.TP_SingleLine.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TP_SingleLine.Location = New System.Drawing.Point(4, 23)
        Me.TP_SingleLine.Margin = New System.Windows.Forms.Padding(2)
        Me.TP_SingleLine.Name = "TP_SingleLine"
        Me.TP_SingleLine.Padding = New System.Windows.Forms.Padding(2)
        Me.TP_SingleLine.Size = New System.Drawing.Size(607, 357)
        Me.TP_SingleLine.TabIndex = 1
        Me.TP_SingleLine.Text = "TP_SingleLine"
        Me.TP_SingleLine.UseVisualStyleBackColor = True
        '
        'TB_SingleLineSuggestedValues
        '
        Me.TB_SingleLineSuggestedValues.AcceptsReturn = True
        Me.TB_SingleLineSuggestedValues.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_SingleLineSuggestedValues.Location = New System.Drawing.Point(19, 60)
        Me.TB_SingleLineSuggestedValues.Margin = New System.Windows.Forms.Padding(2)
        Me.TB_SingleLineSuggestedValues.Multiline = True
        Me.TB_SingleLineSuggestedValues.Name = "TB_SingleLineSuggestedValues"
        Me.TB_SingleLineSuggestedValues.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TB_SingleLineSuggestedValues.Size = New System.Drawing.Size(569, 282)
        Me.TB_SingleLineSuggestedValues.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(17, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(571, 49)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Mit gespeicherten Texten können Sie das Textfeld beim Ausfüllen aus einem Aufklapp" &
    "menü füllen." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Schreiben Sie einen Standardtext pro Zeile."
        '
        'SuggestedValues
        '
        Me.AcceptButton = Me.B_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Abbrechen
        Me.ClientSize = New System.Drawing.Size(615, 420)
        Me.Controls.Add(Me.HTC_Basis)
        Me.Controls.Add(Me.B_OK)
        Me.Controls.Add(Me.B_Abbrechen)
        Me.MinimizeBox = False
        Me.Name = "SuggestedValues"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Gespeicherte Texte"
        Me.HTC_Basis.ResumeLayout(False)
        Me.TP_Multiline.ResumeLayout(False)
        Me.TP_SingleLine.ResumeLayout(False)
        Me.TP_SingleLine.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents B_OK As Button
    Friend WithEvents B_Abbrechen As Button
    Friend WithEvents TT_Simple As ToolTip
    Friend WithEvents HTC_Basis As Controls.HideableTabControl
    Friend WithEvents TP_Multiline As TabPage
    Friend WithEvents B_Delete As Button
    Friend WithEvents B_Add As Button
    Friend WithEvents TP_SingleLine As TabPage
    Friend WithEvents Label2 As Label
    Friend WithEvents TB_SingleLineSuggestedValues As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents P_Container As Panel
End Class
End Namespace
