Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseSearchDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseSearchDialog))
        Me.DGV_SearchResult = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TB_Search = New System.Windows.Forms.TextBox()
        Me.B_Search = New System.Windows.Forms.Button()
        Me.B_Open = New System.Windows.Forms.Button()
        Me.B_Abort = New System.Windows.Forms.Button()
        Me.L_ResultNotComplete = New System.Windows.Forms.Label()
        Me.L_Loading = New System.Windows.Forms.Label()
        Me.SearchTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.DGV_SearchResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGV_SearchResult
        '
        Me.DGV_SearchResult.AllowUserToAddRows = False
        Me.DGV_SearchResult.AllowUserToDeleteRows = False
        Me.DGV_SearchResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_SearchResult.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.DGV_SearchResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_SearchResult.Location = New System.Drawing.Point(12, 104)
        Me.DGV_SearchResult.MultiSelect = False
        Me.DGV_SearchResult.Name = "DGV_SearchResult"
        Me.DGV_SearchResult.ReadOnly = True
        Me.DGV_SearchResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_SearchResult.Size = New System.Drawing.Size(860, 320)
        Me.DGV_SearchResult.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Zu suchende Begriffe:"
        '
        'TB_Search
        '
        Me.TB_Search.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_Search.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Search.Location = New System.Drawing.Point(144, 27)
        Me.TB_Search.Name = "TB_Search"
        Me.TB_Search.Size = New System.Drawing.Size(573, 22)
        Me.TB_Search.TabIndex = 4
        '
        'B_Search
        '
        Me.B_Search.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Search.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Search.Image = My.Resources.Resources.base_binoculars_32
        Me.B_Search.Location = New System.Drawing.Point(727, 12)
        Me.B_Search.Name = "B_Search"
        Me.B_Search.Size = New System.Drawing.Size(145, 51)
        Me.B_Search.TabIndex = 5
        Me.B_Search.Text = "Suchen"
        Me.B_Search.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.B_Search.UseVisualStyleBackColor = True
        '
        'B_Open
        '
        Me.B_Open.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Open.Enabled = False
        Me.B_Open.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Open.Image = My.Resources.Resources.Tick
        Me.B_Open.Location = New System.Drawing.Point(727, 438)
        Me.B_Open.Name = "B_Open"
        Me.B_Open.Size = New System.Drawing.Size(146, 51)
        Me.B_Open.TabIndex = 9
        Me.B_Open.Text = "Datensatz öffnen"
        Me.B_Open.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.B_Open.UseVisualStyleBackColor = True
        '
        'B_Abort
        '
        Me.B_Abort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Abort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Abort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_Abort.Location = New System.Drawing.Point(574, 438)
        Me.B_Abort.Name = "B_Abort"
        Me.B_Abort.Size = New System.Drawing.Size(146, 51)
        Me.B_Abort.TabIndex = 8
        Me.B_Abort.Text = "Abbrechen"
        Me.B_Abort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.B_Abort.UseVisualStyleBackColor = True
        '
        'L_ResultNotComplete
        '
        Me.L_ResultNotComplete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_ResultNotComplete.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.L_ResultNotComplete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_ResultNotComplete.Location = New System.Drawing.Point(12, 79)
        Me.L_ResultNotComplete.Name = "L_ResultNotComplete"
        Me.L_ResultNotComplete.Size = New System.Drawing.Size(860, 24)
        Me.L_ResultNotComplete.TabIndex = 3
        Me.L_ResultNotComplete.Text = "Es werden nicht alle Treffer angezeigt. Bitte schränken Sie die Suche weiter ein."
        Me.L_ResultNotComplete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.L_ResultNotComplete.Visible = False
        '
        'L_Loading
        '
        Me.L_Loading.AutoSize = True
        Me.L_Loading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Loading.Location = New System.Drawing.Point(348, 56)
        Me.L_Loading.Name = "L_Loading"
        Me.L_Loading.Size = New System.Drawing.Size(193, 15)
        Me.L_Loading.TabIndex = 10
        Me.L_Loading.Text = "Suche Übereinstimmungen..."
        Me.L_Loading.Visible = False
        '
        'SearchTimer
        '
        Me.SearchTimer.Interval = 1000
        '
        'DatabaseSearchDialog
        '
        Me.AcceptButton = Me.B_Open
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Abort
        Me.ClientSize = New System.Drawing.Size(884, 501)
        Me.Controls.Add(Me.L_Loading)
        Me.Controls.Add(Me.B_Open)
        Me.Controls.Add(Me.B_Abort)
        Me.Controls.Add(Me.B_Search)
        Me.Controls.Add(Me.TB_Search)
        Me.Controls.Add(Me.L_ResultNotComplete)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DGV_SearchResult)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "DatabaseSearchDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Datensatz suchen"
        CType(Me.DGV_SearchResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DGV_SearchResult As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents TB_Search As TextBox
    Friend WithEvents B_Search As Button
    Friend WithEvents B_Open As Button
    Friend WithEvents B_Abort As Button
    Friend WithEvents L_ResultNotComplete As Label
    Friend WithEvents L_Loading As Label
    Friend WithEvents SearchTimer As Timer
End Class
End Namespace
