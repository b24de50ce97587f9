' Shows the data sources passed to the constructor in a list box and lets the user pick one. OK
' with a selected item stores that source in selectedSource and closes with DialogResult.OK.
' Cancel closes with DialogResult.Cancel and leaves selectedSource as Nothing.
Imports NTwain
Imports NTwain.Data
Friend Class SelectSource
    ''' <summary>
    ''' The list box shows each item through ToString, so this wrapper displays the source name and
    ''' keeps the DataSource for retrieval.
    ''' </summary>
    Private Class Wrapper
        Public Sub New(identity As DataSource)
            Me.Identity = identity
        End Sub
        Public ReadOnly Property Identity As DataSource
        Public Overrides Function ToString() As String
            Return Identity.Name
        End Function
    End Class
    Public ReadOnly Property selectedSource As DataSource = Nothing
    Public Sub New(sourceList As IEnumerable(Of DataSource))
        InitializeComponent()
        LB_SelectScanner.Items.AddRange(sourceList.Select(Function(elem) New Wrapper(elem)).ToArray())
    End Sub

    Private Sub B_Abbrechen_Click(sender As Object, e As EventArgs) Handles B_Abbrechen.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub B_OK_Click(sender As Object, e As EventArgs) Handles B_OK.Click
        ' If no item is selected, the dialog shows a warning and stays open.
        If (LB_SelectScanner.SelectedIndex = -1) Then
            MsgBox("Bitte klicken Sie auf den gewünschten Scanner, um mit diesen den Scan auszuführen.", MsgBoxStyle.Exclamation, "Bitte Scanner wählen")
        Else
            _selectedSource = CType(LB_SelectScanner.SelectedItem, Wrapper).Identity
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
