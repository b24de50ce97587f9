Namespace Gui_FP.Gui.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SuggestedValueTuple
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    Me.TLP_Grid = New System.Windows.Forms.TableLayoutPanel()
    Me.TB_Value = New System.Windows.Forms.TextBox()
    Me.TB_Name = New System.Windows.Forms.TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.ToolTip_Style = New System.Windows.Forms.ToolTip(Me.components)
    Me.TLP_Grid.SuspendLayout()
    Me.SuspendLayout()
    '
    'TLP_Grid
    '
    Me.TLP_Grid.BackColor = System.Drawing.Color.Transparent
    Me.TLP_Grid.ColumnCount = 2
    Me.TLP_Grid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
    Me.TLP_Grid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TLP_Grid.Controls.Add(Me.TB_Value, 1, 1)
    Me.TLP_Grid.Controls.Add(Me.TB_Name, 1, 0)
    Me.TLP_Grid.Controls.Add(Me.Label3, 0, 0)
    Me.TLP_Grid.Controls.Add(Me.Label4, 0, 1)
    Me.TLP_Grid.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TLP_Grid.Location = New System.Drawing.Point(0, 0)
    Me.TLP_Grid.Margin = New System.Windows.Forms.Padding(0)
    Me.TLP_Grid.Name = "TLP_Grid"
    Me.TLP_Grid.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
    Me.TLP_Grid.RowCount = 2
    Me.TLP_Grid.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
    Me.TLP_Grid.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TLP_Grid.Size = New System.Drawing.Size(609, 90)
    Me.TLP_Grid.TabIndex = 1
    '
    'TB_Value
    '
    Me.TB_Value.AcceptsReturn = True
    Me.TB_Value.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TB_Value.Location = New System.Drawing.Point(55, 29)
    Me.TB_Value.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.TB_Value.Multiline = True
    Me.TB_Value.Name = "TB_Value"
    Me.TB_Value.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.TB_Value.Size = New System.Drawing.Size(549, 56)
    Me.TB_Value.TabIndex = 2
    '
    'TB_Name
    '
    Me.TB_Name.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TB_Name.Location = New System.Drawing.Point(55, 5)
    Me.TB_Name.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.TB_Name.Name = "TB_Name"
    Me.TB_Name.Size = New System.Drawing.Size(549, 20)
    Me.TB_Name.TabIndex = 1
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
    Me.Label3.Location = New System.Drawing.Point(3, 3)
    Me.Label3.Margin = New System.Windows.Forms.Padding(0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(50, 13)
    Me.Label3.TabIndex = 3
    Me.Label3.Text = "Name:"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
    Me.ToolTip_Style.SetToolTip(Me.Label3, "Der Name wird in der Auswahlliste" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "der verf" & _
        "ügbaren Texte angezeigt.")
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
    Me.Label4.Location = New System.Drawing.Point(3, 27)
    Me.Label4.Margin = New System.Windows.Forms.Padding(0)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(50, 13)
    Me.Label4.TabIndex = 4
    Me.Label4.Text = "Text:"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
    Me.ToolTip_Style.SetToolTip(Me.Label4, "Der Text, mit welchem das Textfeld" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "gefüllt werden kann.")
    '
    'ToolTip_Style
    '
    Me.ToolTip_Style.AutomaticDelay = 50000
    Me.ToolTip_Style.AutoPopDelay = 30000
    Me.ToolTip_Style.InitialDelay = 500
    Me.ToolTip_Style.ReshowDelay = 100
    Me.ToolTip_Style.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
    Me.ToolTip_Style.ToolTipTitle = "Info" 
    '
    'SuggestedValueTuple
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.TLP_Grid)
    Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.Name = "SuggestedValueTuple"
    Me.Size = New System.Drawing.Size(609, 90)
    Me.TLP_Grid.ResumeLayout(False)
    Me.TLP_Grid.PerformLayout()
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents TLP_Grid As TableLayoutPanel
  Friend WithEvents TB_Value As TextBox
  Friend WithEvents TB_Name As TextBox
  Friend WithEvents Label3 As Label
  Friend WithEvents Label4 As Label
  Friend WithEvents ToolTip_Style As ToolTip
End Class
End Namespace
