Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataConnectRecordOrder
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
        Me.LB_RecordSequence = New System.Windows.Forms.ListBox()
        Me.B_Up = New System.Windows.Forms.Button()
        Me.B_Down = New System.Windows.Forms.Button()
        Me.B_Chancel = New System.Windows.Forms.Button()
        Me.B_OK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LB_RecordSequence
        '
        Me.LB_RecordSequence.AllowDrop = True
        Me.LB_RecordSequence.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LB_RecordSequence.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.LB_RecordSequence.FormattingEnabled = True
        Me.LB_RecordSequence.Location = New System.Drawing.Point(12, 25)
        Me.LB_RecordSequence.Name = "LB_RecordSequence"
        Me.LB_RecordSequence.Size = New System.Drawing.Size(198, 186)
        Me.LB_RecordSequence.TabIndex = 1
        '
        'B_Up
        '
        Me.B_Up.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Up.Location = New System.Drawing.Point(222, 25)
        Me.B_Up.Name = "B_Up"
        Me.B_Up.Size = New System.Drawing.Size(96, 25)
        Me.B_Up.TabIndex = 2
        Me.B_Up.Text = "Nach &Oben"
        Me.B_Up.UseVisualStyleBackColor = True
        '
        'B_Down
        '
        Me.B_Down.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Down.Location = New System.Drawing.Point(222, 56)
        Me.B_Down.Name = "B_Down"
        Me.B_Down.Size = New System.Drawing.Size(96, 25)
        Me.B_Down.TabIndex = 3
        Me.B_Down.Text = "Nach &Unten"
        Me.B_Down.UseVisualStyleBackColor = True
        '
        'B_Chancel
        '
        Me.B_Chancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Chancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Chancel.Location = New System.Drawing.Point(222, 187)
        Me.B_Chancel.Name = "B_Chancel"
        Me.B_Chancel.Size = New System.Drawing.Size(96, 25)
        Me.B_Chancel.TabIndex = 5
        Me.B_Chancel.Text = "&Abbrechen"
        Me.B_Chancel.UseVisualStyleBackColor = True
        '
        'B_OK
        '
        Me.B_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_OK.Location = New System.Drawing.Point(222, 156)
        Me.B_OK.Name = "B_OK"
        Me.B_OK.Size = New System.Drawing.Size(96, 25)
        Me.B_OK.TabIndex = 4
        Me.B_OK.Text = "&Ok"
        Me.B_OK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(258, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Ziehen Sie die Datensätze in eine neue Reihenfolge"
        '
        'DataConnectRecordOrder
        '
        Me.AcceptButton = Me.B_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Chancel
        Me.ClientSize = New System.Drawing.Size(330, 226)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.B_Chancel)
        Me.Controls.Add(Me.B_OK)
        Me.Controls.Add(Me.B_Down)
        Me.Controls.Add(Me.B_Up)
        Me.Controls.Add(Me.LB_RecordSequence)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataConnectRecordOrder"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datensätze verschieben"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LB_RecordSequence As System.Windows.Forms.ListBox
    Friend WithEvents B_Up As System.Windows.Forms.Button
    Friend WithEvents B_Down As System.Windows.Forms.Button
    Friend WithEvents B_Chancel As System.Windows.Forms.Button
    Friend WithEvents B_OK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
