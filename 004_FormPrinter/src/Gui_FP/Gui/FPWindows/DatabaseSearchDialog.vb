' Provides a dialog that searches a database table for rows matching words typed into a text box
' and returns the row the user picks. A timer polls the search text and starts a background thread
' once the text is long enough and differs from the last search. The Search button runs the same
' search on the UI thread after any running thread ends. Results are marshalled into the grid with
' Invoke. Closing by Open or double-click sets SelectedRow with DialogResult OK, while Abort and
' search errors close with Cancel.
Imports System.Threading
Imports FormPrinter.App.Core.Database
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Interactions

Namespace Gui_FP.Gui.FPWindows
Public Class DatabaseSearchDialog

    ''' <summary>
    ''' Passed to FindRows as the row cap and reused to show the hint that results may be
    ''' incomplete.
    ''' </summary>
    Private Const RowLimit As Integer = 50

    Private Const AutoSearchCharacterThreshold As Integer = 3

    Public Sub New()
        ' Der Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Must be set, along with DatabaseProvider, before the form loads, because the timer started
    ''' in Load can call Search, which uses both.
    ''' </summary>
    Public Property TableName As String

    Public Property DatabaseProvider As IDatabaseProvider


    ''' <summary>
    ''' Set only in CloseWithRow, so it stays Nothing when the dialog is cancelled.
    ''' </summary>
    Private _selectedRow As DataRow

    Public ReadOnly Property SelectedRow As DataRow
        Get
            Return _selectedRow
        End Get
    End Property

    Private _searchThread As Thread

    ''' <summary>
    ''' Holds the trimmed text of the last search that finished without error, so the timer skips
    ''' text already searched.
    ''' </summary>
    Private _searchedKeyword As String = ""


    Private Sub DatabaseSearchDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SearchTimer.Start()
    End Sub


    Private Sub StartSearch()
        Me._searchThread = New Thread(
            Sub()
                Me.Search(Me.GetSearchText())
            End Sub)

        Me._searchThread.Start()
    End Sub

    Private Sub Search(searchText As String)
        Try
            Dim searchResult As DataTable

            Me.Invoke(New MethodInvoker(Sub()
                                            Me.L_Loading.Visible = True
                                        End Sub))

            searchResult = Me.DatabaseProvider.FindRows(Me.TableName,
                                                        searchText.Split(" "c).Where(Function(x) x <> ""), DatabaseSearchDialog.RowLimit)

            Me.Invoke(New MethodInvoker(Sub()
                                            Me.DGV_SearchResult.DataSource = searchResult
                                            ' Mono sizes DisplayedCells columns only before the rows are bound.
                                            Me.DGV_SearchResult.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
                                            Me.L_Loading.Visible = False
                                            ' With a limit of 50, a result of exactly 50 rows also
                                            ' shows the hint, since more rows may exist.
                                            Me.L_ResultNotComplete.Visible = (searchResult.Rows.Count >= RowLimit)
                                        End Sub))

            Me._searchedKeyword = searchText
        Catch ex As Exception
            Context.Interactions.InformUser(String.Format("Fehler beim Ermitteln der Suchergebnisse: {0}{0}{1}", vbNewLine, ex.Message), NotificationLevel.[Error])
            ' A failed search closes the whole dialog with Cancel rather than leaving an empty
            ' grid.
            Me.Invoke(New MethodInvoker(AddressOf Me.Abort))
        End Try
    End Sub


    Private Sub B_Search_Click(sender As Object, e As EventArgs) Handles B_Search.Click
        Me.Cursor = Cursors.WaitCursor

        Try
            ' Warten bis erster Thread beendet, falls dieser noch läuft
            If (Me._searchThread IsNot Nothing) Then
                ' Join waits only 50 ms at a time while DoEvents keeps the UI thread pumping
                ' messages; the worker's Invoke calls need the UI thread, so a plain blocking Join
                ' would never return.
                Do While Not Me._searchThread.Join(50)
                    Application.DoEvents()
                Loop
            End If

            Me.Search(Me.GetSearchText())
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub DGV_SearchResult_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DGV_SearchResult.SelectionChanged
        Me.B_Open.Enabled = (Me.DGV_SearchResult.SelectedRows.Count > 0)
    End Sub

    Private Sub B_Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Open.Click
        Me.CloseWithRow(CType(Me.DGV_SearchResult.CurrentRow.DataBoundItem, DataRowView).Row)
    End Sub


    Private Sub CloseWithRow(dataRow As DataRow)
        Me._selectedRow = dataRow

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub B_Abort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Abort.Click
        Me.Abort()
    End Sub

    Private Sub Abort()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DatabaseSearchDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Me.TB_Search.Focus()
    End Sub

    Private Sub SearchTimer_Tick(sender As Object, e As EventArgs) Handles SearchTimer.Tick
        ' For example, "ab" does not search, "abc" does, and "abc " trims back to "abc", so it is
        ' not searched again.
        Dim searchText As String = Me.GetSearchText

        ' Prüfen ob Text ein Keyword lang ist, ob er anders als vorher ist und ob zur Zeit gerade was geladen wird
        If (searchText.Length >= AutoSearchCharacterThreshold AndAlso searchText <> Me._searchedKeyword AndAlso
                (Me._searchThread Is Nothing OrElse Me._searchThread.ThreadState = Threading.ThreadState.Stopped)) Then

            ' Suche starten
            Me.StartSearch()
        End If
    End Sub

    Private Function GetSearchText() As String
        Return Me.TB_Search.Text.Trim()
    End Function

    Private Sub DGV_SearchResult_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGV_SearchResult.CellDoubleClick
        ' A negative index means the header row was double-clicked, which has no bound data row.
        If (e.RowIndex < 0) Then
            Return
        End If

        CloseWithRow(CType(DGV_SearchResult.Rows(e.RowIndex).DataBoundItem, DataRowView).Row)
    End Sub

    Private Sub TB_Search_KeyDown(sender As Object, e As KeyEventArgs) Handles TB_Search.KeyDown
        Try
            If (Me.DGV_SearchResult.CurrentRow IsNot Nothing) Then
                Dim current As Integer = Me.DGV_SearchResult.Rows.IndexOf(Me.DGV_SearchResult.CurrentRow),
                    [next] As Integer = -1

                If (e.KeyCode = Keys.Down) Then
                    ' With 10 rows and row 9 current, Down keeps row 9. Up on row 0 keeps row 0.
                    ' Other keys leave next at -1, so nothing moves.
                    [next] = Math.Min(Me.DGV_SearchResult.Rows.Count - 1, current + 1)
                ElseIf (e.KeyCode = Keys.Up) Then
                    [next] = Math.Max(0, current - 1)
                End If

                If ([next] >= 0) Then
                    Me.DGV_SearchResult.CurrentCell = Me.DGV_SearchResult.Rows([next]).Cells(0)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
