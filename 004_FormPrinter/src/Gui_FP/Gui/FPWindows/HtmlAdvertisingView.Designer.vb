Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HtmlAdvertisingView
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
        Me.WB_AdvertisingBrowser = New System.Windows.Forms.WebBrowser()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.B_Refresh = New System.Windows.Forms.Button()
        Me.B_Close = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'WB_AdvertisingBrowser
        '
        Me.WB_AdvertisingBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WB_AdvertisingBrowser.IsWebBrowserContextMenuEnabled = False
        Me.WB_AdvertisingBrowser.Location = New System.Drawing.Point(0, 0)
        Me.WB_AdvertisingBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WB_AdvertisingBrowser.Name = "WB_AdvertisingBrowser"
        Me.WB_AdvertisingBrowser.Size = New System.Drawing.Size(646, 418)
        Me.WB_AdvertisingBrowser.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.B_Refresh)
        Me.Panel1.Controls.Add(Me.B_Close)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 418)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(646, 41)
        Me.Panel1.TabIndex = 3
        '
        'B_Refresh
        '
        Me.B_Refresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Refresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Refresh.Location = New System.Drawing.Point(528, 7)
        Me.B_Refresh.Name = "B_Refresh"
        Me.B_Refresh.Size = New System.Drawing.Size(106, 26)
        Me.B_Refresh.TabIndex = 3
        Me.B_Refresh.Text = "Aktualisieren"
        Me.B_Refresh.UseVisualStyleBackColor = True
        Me.B_Refresh.Visible = False
        '
        'B_Close
        '
        Me.B_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Close.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.B_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.B_Close.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Close.Location = New System.Drawing.Point(268, 7)
        Me.B_Close.Name = "B_Close"
        Me.B_Close.Size = New System.Drawing.Size(110, 26)
        Me.B_Close.TabIndex = 2
        Me.B_Close.Text = "Schließen"
        Me.B_Close.UseVisualStyleBackColor = False
        '
        'HtmlAdvertisingView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(646, 459)
        Me.Controls.Add(Me.WB_AdvertisingBrowser)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HtmlAdvertisingView"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WB_AdvertisingBrowser As WebBrowser
    Friend WithEvents Panel1 As Panel
    Friend WithEvents B_Close As Button
    Friend WithEvents B_Refresh As Button
End Class
End Namespace
