Namespace Gui_FP.Gui.FPWindows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SetupWindowDatabase
    Inherits Gui_FP.Gui.SetupWindow.SetupWindowBase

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
        Me.SP_DB_Datenquelle = New FormPrinter.Gui_FP.Gui.Controls.SetupPage()
        Me.L_DQ_Title = New System.Windows.Forms.Label()
        Me.L_DQ_Description = New System.Windows.Forms.Label()
        Me.LB_Connections = New System.Windows.Forms.ListBox()
        Me.L_Name = New System.Windows.Forms.Label()
        Me.TB_Name = New System.Windows.Forms.TextBox()
        Me.L_ConnectionString = New System.Windows.Forms.Label()
        Me.TB_ConnectionString = New System.Windows.Forms.TextBox()
        Me.BT_AddOrUpdate = New System.Windows.Forms.Button()
        Me.BT_Delete = New System.Windows.Forms.Button()
        Me.BT_Test = New System.Windows.Forms.Button()
        Me.LL_CloseConnection = New System.Windows.Forms.LinkLabel()
        Me.SP_DB_Tabelle = New FormPrinter.Gui_FP.Gui.Controls.SetupPage()
        Me.L_TB_Title = New System.Windows.Forms.Label()
        Me.L_Table = New System.Windows.Forms.Label()
        Me.CB_Table = New System.Windows.Forms.ComboBox()
        Me.L_TitleColumn = New System.Windows.Forms.Label()
        Me.CB_TitleColumn = New System.Windows.Forms.ComboBox()
        Me.SP_DB_Datenquelle.SuspendLayout()
        Me.SP_DB_Tabelle.SuspendLayout()
        Me.SuspendLayout()
        '
        'SP_DB_Datenquelle
        '
        Me.SP_DB_Datenquelle.Controls.Add(Me.L_DQ_Title)
        Me.SP_DB_Datenquelle.Controls.Add(Me.L_DQ_Description)
        Me.SP_DB_Datenquelle.Controls.Add(Me.LB_Connections)
        Me.SP_DB_Datenquelle.Controls.Add(Me.L_Name)
        Me.SP_DB_Datenquelle.Controls.Add(Me.TB_Name)
        Me.SP_DB_Datenquelle.Controls.Add(Me.L_ConnectionString)
        Me.SP_DB_Datenquelle.Controls.Add(Me.TB_ConnectionString)
        Me.SP_DB_Datenquelle.Controls.Add(Me.BT_AddOrUpdate)
        Me.SP_DB_Datenquelle.Controls.Add(Me.BT_Delete)
        Me.SP_DB_Datenquelle.Controls.Add(Me.BT_Test)
        Me.SP_DB_Datenquelle.Controls.Add(Me.LL_CloseConnection)
        Me.SP_DB_Datenquelle.Name = "SP_DB_Datenquelle"
        Me.SP_DB_Datenquelle.Size = New System.Drawing.Size(604, 378)
        '
        'L_DQ_Title
        '
        Me.L_DQ_Title.AutoSize = True
        Me.L_DQ_Title.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_DQ_Title.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.L_DQ_Title.Location = New System.Drawing.Point(28, 15)
        Me.L_DQ_Title.Name = "L_DQ_Title"
        Me.L_DQ_Title.Text = "Wählen Sie die Datenbank-Verbindung aus"
        '
        'L_DQ_Description
        '
        Me.L_DQ_Description.Location = New System.Drawing.Point(48, 45)
        Me.L_DQ_Description.Name = "L_DQ_Description"
        Me.L_DQ_Description.Size = New System.Drawing.Size(520, 34)
        Me.L_DQ_Description.Text = "Die Felder des Formulars können mit einer Tabelle einer MySQL-Datenbank (ODBC) verbunden werden. Die Tabelle benötigt eine Spalte ""ID""."
        '
        'LB_Connections
        '
        Me.LB_Connections.Location = New System.Drawing.Point(48, 85)
        Me.LB_Connections.Name = "LB_Connections"
        Me.LB_Connections.Size = New System.Drawing.Size(180, 160)
        Me.LB_Connections.TabIndex = 0
        '
        'L_Name
        '
        Me.L_Name.AutoSize = True
        Me.L_Name.Location = New System.Drawing.Point(240, 85)
        Me.L_Name.Name = "L_Name"
        Me.L_Name.Text = "Name:"
        '
        'TB_Name
        '
        Me.TB_Name.Location = New System.Drawing.Point(240, 103)
        Me.TB_Name.Name = "TB_Name"
        Me.TB_Name.Size = New System.Drawing.Size(330, 20)
        Me.TB_Name.TabIndex = 1
        '
        'L_ConnectionString
        '
        Me.L_ConnectionString.AutoSize = True
        Me.L_ConnectionString.Location = New System.Drawing.Point(240, 131)
        Me.L_ConnectionString.Name = "L_ConnectionString"
        Me.L_ConnectionString.Text = "Verbindungszeichenfolge (ODBC):"
        '
        'TB_ConnectionString
        '
        Me.TB_ConnectionString.Location = New System.Drawing.Point(240, 149)
        Me.TB_ConnectionString.Multiline = True
        Me.TB_ConnectionString.Name = "TB_ConnectionString"
        Me.TB_ConnectionString.Size = New System.Drawing.Size(330, 60)
        Me.TB_ConnectionString.TabIndex = 2
        '
        'BT_AddOrUpdate
        '
        Me.BT_AddOrUpdate.Location = New System.Drawing.Point(240, 217)
        Me.BT_AddOrUpdate.Name = "BT_AddOrUpdate"
        Me.BT_AddOrUpdate.Size = New System.Drawing.Size(120, 26)
        Me.BT_AddOrUpdate.TabIndex = 3
        Me.BT_AddOrUpdate.Text = "Speichern"
        '
        'BT_Delete
        '
        Me.BT_Delete.Location = New System.Drawing.Point(365, 217)
        Me.BT_Delete.Name = "BT_Delete"
        Me.BT_Delete.Size = New System.Drawing.Size(100, 26)
        Me.BT_Delete.TabIndex = 4
        Me.BT_Delete.Text = "Löschen"
        '
        'BT_Test
        '
        Me.BT_Test.Location = New System.Drawing.Point(470, 217)
        Me.BT_Test.Name = "BT_Test"
        Me.BT_Test.Size = New System.Drawing.Size(100, 26)
        Me.BT_Test.TabIndex = 5
        Me.BT_Test.Text = "Testen"
        '
        'LL_CloseConnection
        '
        Me.LL_CloseConnection.AutoSize = True
        Me.LL_CloseConnection.Location = New System.Drawing.Point(48, 265)
        Me.LL_CloseConnection.Name = "LL_CloseConnection"
        Me.LL_CloseConnection.TabIndex = 6
        Me.LL_CloseConnection.TabStop = True
        Me.LL_CloseConnection.Text = "Verbindung des Formulars beenden"
        '
        'SP_DB_Tabelle
        '
        Me.SP_DB_Tabelle.Controls.Add(Me.L_TB_Title)
        Me.SP_DB_Tabelle.Controls.Add(Me.L_Table)
        Me.SP_DB_Tabelle.Controls.Add(Me.CB_Table)
        Me.SP_DB_Tabelle.Controls.Add(Me.L_TitleColumn)
        Me.SP_DB_Tabelle.Controls.Add(Me.CB_TitleColumn)
        Me.SP_DB_Tabelle.Name = "SP_DB_Tabelle"
        Me.SP_DB_Tabelle.Size = New System.Drawing.Size(604, 378)
        '
        'L_TB_Title
        '
        Me.L_TB_Title.AutoSize = True
        Me.L_TB_Title.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_TB_Title.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.L_TB_Title.Location = New System.Drawing.Point(28, 15)
        Me.L_TB_Title.Name = "L_TB_Title"
        Me.L_TB_Title.Text = "Wählen Sie die Tabelle aus"
        '
        'L_Table
        '
        Me.L_Table.AutoSize = True
        Me.L_Table.Location = New System.Drawing.Point(48, 60)
        Me.L_Table.Name = "L_Table"
        Me.L_Table.Text = "Tabelle:"
        '
        'CB_Table
        '
        Me.CB_Table.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Table.Location = New System.Drawing.Point(48, 78)
        Me.CB_Table.Name = "CB_Table"
        Me.CB_Table.Size = New System.Drawing.Size(300, 21)
        Me.CB_Table.TabIndex = 0
        '
        'L_TitleColumn
        '
        Me.L_TitleColumn.AutoSize = True
        Me.L_TitleColumn.Location = New System.Drawing.Point(48, 115)
        Me.L_TitleColumn.Name = "L_TitleColumn"
        Me.L_TitleColumn.Text = "Spalte mit dem Titel eines Datensatzes:"
        '
        'CB_TitleColumn
        '
        Me.CB_TitleColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_TitleColumn.Location = New System.Drawing.Point(48, 133)
        Me.CB_TitleColumn.Name = "CB_TitleColumn"
        Me.CB_TitleColumn.Size = New System.Drawing.Size(300, 21)
        Me.CB_TitleColumn.TabIndex = 1
        '
        'SetupWindowDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 489)
        Me.Name = "SetupWindowDatabase"
        Me.Title = ""
        Me.SP_DB_Datenquelle.ResumeLayout(False)
        Me.SP_DB_Datenquelle.PerformLayout()
        Me.SP_DB_Tabelle.ResumeLayout(False)
        Me.SP_DB_Tabelle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SP_DB_Datenquelle As Gui.Controls.SetupPage
    Friend WithEvents L_DQ_Title As System.Windows.Forms.Label
    Friend WithEvents L_DQ_Description As System.Windows.Forms.Label
    Friend WithEvents LB_Connections As System.Windows.Forms.ListBox
    Friend WithEvents L_Name As System.Windows.Forms.Label
    Friend WithEvents TB_Name As System.Windows.Forms.TextBox
    Friend WithEvents L_ConnectionString As System.Windows.Forms.Label
    Friend WithEvents TB_ConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents BT_AddOrUpdate As System.Windows.Forms.Button
    Friend WithEvents BT_Delete As System.Windows.Forms.Button
    Friend WithEvents BT_Test As System.Windows.Forms.Button
    Friend WithEvents LL_CloseConnection As System.Windows.Forms.LinkLabel
    Friend WithEvents SP_DB_Tabelle As Gui.Controls.SetupPage
    Friend WithEvents L_TB_Title As System.Windows.Forms.Label
    Friend WithEvents L_Table As System.Windows.Forms.Label
    Friend WithEvents CB_Table As System.Windows.Forms.ComboBox
    Friend WithEvents L_TitleColumn As System.Windows.Forms.Label
    Friend WithEvents CB_TitleColumn As System.Windows.Forms.ComboBox
End Class
End Namespace
