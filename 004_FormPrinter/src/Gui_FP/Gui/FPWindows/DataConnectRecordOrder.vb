' Lets the user reorder the current form's data-connect records in a list box, by drag and drop or
' by up and down buttons, and writes the new order back on OK. On Shown the list box is filled
' from Context.Formular.DataConnect.Datensätze and given the same selection. Every reordering goes
' through MoveSelectedItem, which moves only list box items. The record collection is changed only
' in B_OK_Click, between opening and closing an undo container. LastDropIndex is shared by the
' drag handlers and DrawItem, which paints the insertion line from it.
Imports FormPrinter.App.Core.DataConnect

Namespace Gui_FP.Gui.FPWindows
Public Class DataConnectRecordOrder

    Private Sub DataConnectSequence_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        LB_RecordSequence.Items.Clear()
        LB_RecordSequence.Items.AddRange(Context.Formular.DataConnect.Datensätze.ToArray())
        LB_RecordSequence.SelectedIndex = Context.Formular.DataConnect.Datensätze.SelectedDatensatzIndex
    End Sub

    Private Sub B_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_OK.Click

        Context.Formular.UndoRedoManager.OpenUndoContainer(Nothing)

        Dim selectedDatensatz As DataConnectManager.Datensatz = _
            Context.Formular.DataConnect.Datensätze.SelectedDatensatz
        Dim datensätze As DataConnectManager.DatensatzCollection = Context.Formular.DataConnect.Datensätze

        ' Walks the positions from the front and, wherever the collection differs from the list
        ' box, moves records until they match; the list box is read but left as it is.
        For i As Integer = 0 To datensätze.Count - 1
            If datensätze(i) IsNot LB_RecordSequence.Items(i) Then
                Dim origIndex = i
                Dim newIndexListBox = LB_RecordSequence.Items.IndexOf(datensätze(i))
                Dim newIndexCollection = datensätze.IndexOf(DirectCast(LB_RecordSequence.Items(i), _
                    DataConnectManager.Datensatz))
                Dim newIndexLoop = i

                ' Verwende den Weg, der am meisten Sinn macht
                If Math.Abs(origIndex - newIndexListBox) > Math.Abs(newIndexCollection - newIndexLoop) Then
                    datensätze.MoveDatensatz(origIndex, newIndexListBox) ' Liste durchschlängeln
                    ' The first move shifts indices, so the wanted record is looked up again and
                    ' moved to i only if it is not already there.
                    newIndexCollection = datensätze.IndexOf(DirectCast(LB_RecordSequence.Items(i), _
                        DataConnectManager.Datensatz))
                    If newIndexCollection <> newIndexLoop Then datensätze.MoveDatensatz(newIndexCollection, newIndexLoop)
                Else
                    datensätze.MoveDatensatz(newIndexCollection, newIndexLoop) ' Umkehren durchschlängeln
                End If
            End If
        Next

        ' Indices changed with the moves, so the selection is restored through the record saved
        ' before the loop.
        datensätze.SelectedDatensatzIndex = datensätze.IndexOf(selectedDatensatz)

        ' Closed after the selection is restored, so both the moves and the selection change
        ' happen while the container is open.
        Context.Formular.UndoRedoManager.CloseUndoContainer()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub B_Chancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Chancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        Close()
    End Sub

#Region "Drag und Drop"
    ''' <summary>
    ''' Used as the data format when reading the dragged object, so a drag carrying no Datensatz is
    ''' refused.
    ''' </summary>
    ReadOnly _listBoxItemType As Type = GetType(DataConnectManager.Datensatz)
    ''' <summary>
    ''' -1 means no drop marker; a value equal to Items.Count means the drop goes after the last
    ''' item.
    ''' </summary>
    Private _LastDropIndex As Integer = -1
    Public Property LastDropIndex As Integer
        Set(value As Integer)
            ' Repaints only when the index changes, since DragOver fires repeatedly while the
            ' pointer rests on one item.
            If value <> LastDropIndex Then
                _LastDropIndex = value
                LB_RecordSequence.Invalidate()
            End If
        End Set
        Get
            Return _LastDropIndex
        End Get
    End Property

    Private Sub LB_RecordSequence_MouseMove(sender As Object, e As MouseEventArgs) Handles LB_RecordSequence.MouseMove
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' A selection is needed because the drop moves the selected item, not the dragged data.
        If LB_RecordSequence.SelectedIndex < 0 Then Exit Sub

        LB_RecordSequence.DoDragDrop(LB_RecordSequence.SelectedItem, DragDropEffects.Move)
    End Sub

    Private Sub LB_RecordSequence_DragEnter(sender As Object, e As DragEventArgs) _
        Handles LB_RecordSequence.DragEnter

        If e.Data.GetData(_listBoxItemType) Is Nothing OrElse _
                Not LB_RecordSequence.Items.Contains(e.Data.GetData(_listBoxItemType)) Then
            e.Effect = DragDropEffects.None

        Else
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub LB_RecordSequence_DragOver(sender As Object, e As DragEventArgs) _
        Handles LB_RecordSequence.DragOver

        LastDropIndex = LB_RecordSequence.IndexFromPoint(
            LB_RecordSequence.PointToClient(New Point(e.X, e.Y)))

        ' A pointer below the last item gives -1, which becomes Count to mark the end of the list.
        If LastDropIndex = -1 Then
            LastDropIndex = LB_RecordSequence.Items.Count
        End If
    End Sub

    Private Sub LB_RecordSequence_DragDrop(sender As Object, e As DragEventArgs) Handles LB_RecordSequence.DragDrop
        Dim dropSelectedIndex = LastDropIndex
        ' Removing the item first shifts later items up by one. With item 1 selected and four
        ' items, a drop before item 4 inserts at 3, and a drop past the end turns Count 4 into 3,
        ' the last place.
        If LastDropIndex > LB_RecordSequence.SelectedIndex Then
            dropSelectedIndex -= 1
        End If

        MoveSelectedItem(dropSelectedIndex)
        LastDropIndex = -1
    End Sub

    Private Sub B_Up_Click(sender As Object, e As EventArgs) Handles B_Up.Click
        ' At the top, Max keeps 0, which equals the selection, so nothing moves.
        MoveSelectedItem(Math.Max(0, LB_RecordSequence.SelectedIndex - 1))
    End Sub

    Private Sub B_Down_Click(sender As Object, e As EventArgs) Handles B_Down.Click
        ' For the last item this yields Count, which MoveSelectedItem rejects, so the item stays.
        MoveSelectedItem(Math.Min(LB_RecordSequence.Items.Count, _
            LB_RecordSequence.SelectedIndex + 1))
    End Sub

    Private Sub LB_RecordSequence_DrawItem(sender As Object, e As DrawItemEventArgs) Handles LB_RecordSequence.DrawItem
        If e.Index < 0 Then Exit Sub

        e.DrawBackground()
        ' The marker is a line on the top edge of the item the drop would go before, or on the
        ' bottom edge of the last item when the drop index is Count.
        If e.Index = LastDropIndex Then
            Using dropPen As New Pen(Brushes.LightBlue, 2)
                e.Graphics.DrawLine(dropPen, e.Bounds.Location, New Point(e.Bounds.Right, e.Bounds.Top))
            End Using
        ElseIf LastDropIndex = LB_RecordSequence.Items.Count AndAlso e.Index = (LastDropIndex - 1) Then
            Using dropPen As New Pen(Brushes.LightBlue, 2)
                e.Graphics.DrawLine(dropPen, New Point(e.Bounds.Left, e.Bounds.Bottom), New Point(e.Bounds.Right, e.Bounds.Bottom))
            End Using
        End If
        e.DrawFocusRectangle()
        Using textBrush As New SolidBrush(e.ForeColor)
            ' The list box is owner-drawn, so each record's Title is painted here.
            e.Graphics.DrawString((DirectCast(LB_RecordSequence.Items(e.Index), DataConnectManager.Datensatz)).Title, _
                e.Font, textBrush, e.Bounds)
        End Using
    End Sub

    Private Sub MoveSelectedItem(newIndex As Integer)
        ' Rejects a missing selection and any target outside 0 to Count - 1.
        If LB_RecordSequence.SelectedIndex <= -1 OrElse newIndex <= -1 _
            OrElse newIndex >= LB_RecordSequence.Items.Count Then Exit Sub

        Dim selectedIndex = LB_RecordSequence.SelectedIndex
        Dim item = LB_RecordSequence.Items(selectedIndex)

        If selectedIndex = newIndex Then Exit Sub

        ' The item is reinserted at newIndex and reselected, so repeated up or down clicks keep
        ' moving the same item.
        LB_RecordSequence.Items.Remove(item)
        LB_RecordSequence.Items.Insert(newIndex, item)
        LB_RecordSequence.SelectedIndex = newIndex
    End Sub
#End Region

End Class

End Namespace
