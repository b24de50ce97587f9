' Holds a rectangular block of cells as two normalised corners and lists its cells in reading
' order. The constructor sorts any two corners into top-left and bottom-right. The counts are
' derived from those corners, and the enumerator walks row offsets as the outer loop and column
' offsets as the inner one, starting from Cell1. A single TableCell converts implicitly into a
' one-cell range, and ToString prints the address with or without the sheet name.
Namespace App.Core.DataConnect
    ''' <summary>
    ''' Ein rechteckiger Zellbereich eines Tabellenblattes, z.B. "Tabelle1!B11:D11".
    ''' Die Aufzählung liefert die Zellen zeilenweise (erst alle Spalten der ersten Zeile).
    ''' Eine einzelne Zelle wird implizit zu einem Bereich aus dieser Zelle.
    ''' </summary>
    <DebuggerDisplay("{ToString()}")>
    Public NotInheritable Class TableCellRange
        Implements IEnumerable(Of TableCell)

        ''' <summary>obere linke Zelle</summary>
        Public ReadOnly Property Cell1 As TableCell
        ''' <summary>untere rechte Zelle</summary>
        Public ReadOnly Property Cell2 As TableCell

        Public Sub New(cell1 As TableCell, cell2 As TableCell)
            If cell1 Is Nothing Then Throw New ArgumentNullException(NameOf(cell1))
            If cell2 Is Nothing Then Throw New ArgumentNullException(NameOf(cell2))
            ' Corners may come in any order: D11 and B9 give Cell1 B9 and Cell2 D11. Both corners
            ' are built from cell1 via WithSmallValue, so cell2 only contributes its column and
            ' row.
            Dim left = Math.Min(cell1.ColumnNumber, cell2.ColumnNumber)
            Dim top = Math.Min(cell1.Row, cell2.Row)
            Me.Cell1 = cell1.WithSmallValue(TableCell.ColumnName(left), top)
            Me.Cell2 = cell1.WithSmallValue(TableCell.ColumnName(Math.Max(cell1.ColumnNumber, cell2.ColumnNumber)), Math.Max(cell1.Row, cell2.Row))
        End Sub

        Public ReadOnly Property ColumnCount As Integer
            Get
                ' With the normalised corners this is never below 1, e.g. B9:D11 gives 4 - 2 + 1 =
                ' 3.
                Return Cell2.ColumnNumber - Cell1.ColumnNumber + 1
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return Cell2.Row - Cell1.Row + 1
            End Get
        End Property

        Public Shared Widening Operator CType(cell As TableCell) As TableCellRange
            Return New TableCellRange(cell, cell)
        End Operator

        Public Function GetEnumerator() As IEnumerator(Of TableCell) Implements IEnumerable(Of TableCell).GetEnumerator
            Return Cells().GetEnumerator()
        End Function

        Private Iterator Function Cells() As IEnumerable(Of TableCell)
            ' Rows form the outer loop, so every column offset of one row is yielded before the
            ' next row starts; B9:D11 yields 3 × 3 = 9 cells.
            For r = 0 To RowCount - 1
                For c = 0 To ColumnCount - 1
                    Yield Cell1.AddRows(r).AddColumns(c)
                Next
            Next
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Overrides Function ToString() As String
            Return ToString(True)
        End Function

        ''' <summary>
        ''' Adresse des Bereichs, mit Tabellenblatt z.B. "Tabelle1!B11:D11", ohne "B11:D11"
        ''' </summary>
        Public Overloads Function ToString(withTable As Boolean) As String
            Dim address = Cell1.ToString(False)
            ' When both corners are equal, as for a converted single cell, only one address is
            ' printed, e.g. "Tabelle1!B11".
            If Not Cell2.Equals(Cell1) Then address &= ":" & Cell2.ToString(False)
            If withTable Then Return Cell1.Table & "!" & address
            Return address
        End Function
    End Class
End Namespace
