' Holds module-wide state shared by the selectable controls: navigation and zoom flags, one
' owner-drawn combo box for choosing a data-connection column, a rounded-rectangle path builder
' and tab-order sorting. The combo box is created once and parented to the main form's workspace
' on first access. The control being edited travels in its Tag. When the drop-down closes, the
' selected index minus one becomes that control's DataConnectColumnIndex, so item 0 maps to -1.
' SortTabIndex numbers objects across all pages row by row, top to bottom and left to right.
Imports System.ComponentModel
Imports AppWorkspace.AppWorkspace
Imports AppWorkspace.Objects
Imports FormPrinter.App.Formular
Imports System.Drawing.Drawing2D

Namespace Gui_FP.Gui.SelControls
Public Module [Global]
    Public FlagSelectedByTabKey As Boolean = False
    Public FlagSelectedByNavigateLeftKey As Boolean = False
    Public FlagSelectedByNavigateRightKey As Boolean = False
    Public FlagChangeZoomFlag As Boolean = False

    Private _lastFocusControlLeft As Integer
    ''' <summary>
    ''' Wenn true, wurde das letze Element abgewählt, und sollte nicht gesetzt werden.
    ''' </summary>
    Public LockLastFocusControlLeft As Boolean = False

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to this combo box. OwnerDrawFixed routes
    ''' all item painting to DrawContextMenuItem.
    ''' </summary>
    Private WithEvents _dataConnectComboBox As New ComboBox() With {
            .DropDownStyle = ComboBoxStyle.DropDownList,
            .DrawMode = DrawMode.OwnerDrawFixed
        }

    Public ReadOnly Property ControlDataConnectComboBox As ComboBox
        Get
            ' The parent is assigned only on the first read, and the combo box is left hidden.
            ' Context.MainForm must already exist when this property is first used.
            If _dataConnectComboBox.Parent Is Nothing Then
                _dataConnectComboBox.Visible = False
                _dataConnectComboBox.Parent = Context.MainForm.Workspace
            End If

            Return _dataConnectComboBox
        End Get
    End Property

    Public Sub DrawContextMenuItem(sender As Object, e As DrawItemEventArgs) Handles _dataConnectComboBox.DrawItem
        ' An index of -1 arrives when there is no item to draw, so nothing is painted.
        If e.Index < 0 Then Return

        Dim comboBox = CType(sender, ComboBox)
        Dim text = comboBox.Items(e.Index).ToString()
        Dim itemBackColor As Color = Color.White

        ' An item is shaded yellow only if it is past item 0, is not focused, selected or the edit
        ' portion, and no SelControl is connected to column e.Index - 1. For example, item 3 stays
        ' white once some control has DataConnectColumnIndex 2.
        If e.Index > 0 AndAlso
            (e.State And DrawItemState.Focus) <> DrawItemState.Focus AndAlso
            (e.State And DrawItemState.ComboBoxEdit) <> DrawItemState.ComboBoxEdit AndAlso
            (e.State And DrawItemState.Selected) <> DrawItemState.Selected AndAlso
            (e.State And DrawItemState.ComboBoxEdit) <> DrawItemState.ComboBoxEdit AndAlso
            Not Context.Formular.SelControls.Any(Function(selControl) selControl.DataConnectColumnIndex >= 0 AndAlso selControl.DataConnectColumnIndex = e.Index - 1) Then

            itemBackColor = Color.FromArgb(255, 237, 157)
        End If

        Theme.[Global].Style.CurrentStyle.DrawStyledItem(e,
            text,
            itemBackColor,
            Color.Black,
            Nothing)
    End Sub

    Private Sub DataConnectComboBox_DropDownClosed(sender As Object, e As EventArgs) Handles _dataConnectComboBox.DropDownClosed
        With _dataConnectComboBox
            ' If the Tag does not hold a SelectableControlBase, closing the drop-down changes
            ' nothing. Otherwise the column is stored and EditDataConectRelation is cleared.
            Dim textObj = TryCast(.Tag, SelectableControlBase)
            If textObj IsNot Nothing Then
                textObj.DataConnectColumnIndex = .SelectedIndex - 1
                textObj.EditDataConectRelation = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' The path is traced from the middle of the right edge down and around clockwise. d is the
    ''' corner diameter, so radius 4 uses 8x8 arc boxes. With onlySeccoundPart, only the lower half
    ''' is traced, and CloseFigure draws a straight line across the middle back to the start. A
    ''' radius below 1 gives a plain rectangle and ignores onlySeccoundPart.
    ''' </summary>
    Public Function RoundedRectanglePath(r As RectangleF, radius As Single, Optional onlySeccoundPart As Boolean = False) As GraphicsPath
        Dim rr As New GraphicsPath()
        Dim d As Single = 2 * radius
        With rr
            If radius < 1 Then
                .AddRectangle(r)
            Else
                .AddLine(r.Right, r.Top + r.Height / 2, r.Right, r.Bottom - radius)
                .AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                .AddLine(r.Right - radius, r.Bottom, r.Left + radius, r.Bottom)
                .AddArc(r.Left, r.Bottom - d, d, d, 90, 90)
                .AddLine(r.Left, r.Bottom - radius, r.Left, r.Top + r.Height / 2)
                If Not onlySeccoundPart Then
                    .AddArc(r.Left, r.Top, d, d, 180, 90)
                    .AddLine(r.Left + radius, r.Top, r.Right - radius, r.Top)
                    .AddArc(r.Right - d, r.Top, d, d, 270, 90)
                End If
            End If

            .CloseFigure()
        End With
        Return rr
    End Function

#Region "Sorting TabOrder"

    Public Sub SortTabIndex(pages As IEnumerable(Of AppWorkspacePage))
        ' Each page contributes only its objects that are SelectableObject instances.
        SortTabIndex(pages.Select(Function(x) x.Objects.OfType(Of SelectableObject)()))
    End Sub

    Public Sub SortTabIndex(pagesWithObjects As IEnumerable(Of IEnumerable(Of SelectableObject)))
        Dim allObjectsSorted = New List(Of SelectableObject)()

        For Each pageObjects In pagesWithObjects
            Dim objectsSortedTopDown = pageObjects.OrderBy(Function(x) x.RotatePoint.Y)
            Dim objectClusters = New List(Of IList(Of SelectableObject))()
            Dim sameLineObjectsSet = New List(Of SelectableObject)()

            For Each pageObject In objectsSortedTopDown
                ' A new row starts when an object lies more than 5 units below the first, topmost
                ' object of the current row, so each row spans at most 5 in Y. For Ys 0, 3 and 6,
                ' the 6 starts a new row even though it is only 3 below its neighbour.
                If sameLineObjectsSet.Count > 0 AndAlso pageObject.RotatePoint.Y - sameLineObjectsSet(0).RotatePoint.Y > 5 Then
                    objectClusters.Add(sameLineObjectsSet.OrderBy(Function(x) x.RotatePoint.X).ToList())
                    sameLineObjectsSet = New List(Of SelectableObject)()
                End If

                sameLineObjectsSet.Add(pageObject)
            Next

            ' The last open row is flushed here, because the loop only closes a row when it meets
            ' the next one.
            If sameLineObjectsSet.Any Then
                objectClusters.Add(sameLineObjectsSet.OrderBy(Function(x) x.RotatePoint.X).ToList())
            End If

            Dim i As Integer = 0

            ' This second pass merges neighbouring rows. The merge happens when the rightmost
            ' object of the next row lies 0 to 5 below the leftmost object of the current row.
            ' Example: A(x50,y0) and B(x10,y5) form the row [B,A], and C(x90,y6) starts a new row
            ' since 6-0 > 5. Because 6-5 = 1, the rows merge into [B,A,C]. i does not advance
            ' after a merge, so the merged row can absorb further rows.
            While i <= objectClusters.Count - 2
                Dim cluster1 As IList(Of SelectableObject) = objectClusters(i)
                Dim cluster2 As IList(Of SelectableObject) = objectClusters(i + 1)

                If (cluster2.Last.RotatePoint.Y - cluster1(0).RotatePoint.Y <= 5) And (cluster2.Last.RotatePoint.Y - cluster1(0).RotatePoint.Y >= 0) Then
                    objectClusters(i + 1) = cluster2.Concat(cluster1).OrderBy(Function(x) x.RotatePoint.X).ToList()
                    objectClusters.RemoveAt(i)
                Else
                    i += 1
                End If
            End While

            allObjectsSorted.AddRange(objectClusters.SelectMany(Function(cluster) cluster))
        Next

        ' Numbering starts at 1 and continues across pages in the order the pages are enumerated.
        Dim index As Integer = 1

        For Each pageObject In allObjectsSorted
            pageObject.TabIndex = index
            index += 1
        Next
    End Sub

#End Region

End Module
End Namespace
