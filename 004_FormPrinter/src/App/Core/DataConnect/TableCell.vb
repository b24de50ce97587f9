Imports System.Text.RegularExpressions

Namespace App.Core.DataConnect
    ''' <summary>
    ''' Eine Zelle eines Tabellenblattes, z.B. "Tabelle1!B11" (Tabelle, Spalte als Buchstaben, Zeile ab 1).
    ''' Die Instanzen sind unveränderlich, jede Verschiebung liefert eine neue Zelle.
    ''' </summary>
    <DebuggerDisplay("{ToString()}")>
    Public NotInheritable Class TableCell

        Private Shared ReadOnly AddressPattern As New Regex("^\$?([A-Za-z]{1,3})\$?([0-9]{1,7})$")

        Public ReadOnly Property Table As String
        ''' <summary>Spalte in Buchstaben, z.B. "B"</summary>
        Public ReadOnly Property Column As String
        ''' <summary>Zeile, die erste Zeile hat die Nummer 1</summary>
        Public ReadOnly Property Row As Integer

        ''' <summary>
        ''' Erzeugt eine Zelle aus einem Text mit Tabellenblatt, z.B. "Tabelle1!B11"
        ''' </summary>
        Public Sub New(text As String)
            Me.New(SplitTable(text), SplitAddress(text))
        End Sub

        ''' <summary>
        ''' Erzeugt eine Zelle aus Tabellenblatt und Adresse, z.B. ("Tabelle1", "B11")
        ''' </summary>
        Public Sub New(table As String, address As String)
            If table Is Nothing Then Throw New InvalidTableCellException("Das Tabellenblatt der Zelle fehlt")
            Dim m = AddressPattern.Match(If(address, "").Trim())
            If Not m.Success Then Throw New InvalidTableCellException("Ungültige Zelladresse: " & address)
            Me.Table = table
            Me.Column = m.Groups(1).Value.ToUpperInvariant()
            Me.Row = Integer.Parse(m.Groups(2).Value)
            If Me.Row < 1 Then Throw New InvalidTableCellException("Ungültige Zeile: " & address)
        End Sub

        ''' <summary>
        ''' Erzeugt eine Zelle aus Tabellenblatt, Spalte und Zeile, z.B. ("Tabelle1", "A", "1")
        ''' </summary>
        Public Sub New(table As String, column As String, row As String)
            Me.New(table, column & row)
        End Sub

        Private Sub New(table As String, columnNumber As Integer, row As Integer)
            If columnNumber < 1 OrElse row < 1 Then Throw New InvalidTableCellException("Die Zelle liegt außerhalb des Tabellenblattes")
            Me.Table = table
            Me.Column = ColumnName(columnNumber)
            Me.Row = row
        End Sub

        ''' <summary>
        ''' Liest eine Zelle im Format "Tabelle!B11"; wirft <see cref="InvalidTableCellException"/> bei ungültigem Text
        ''' </summary>
        Public Shared Function Parse(text As String) As TableCell
            Return New TableCell(text)
        End Function

        Private Shared Function SplitTable(text As String) As String
            Dim pos = If(text, "").LastIndexOf("!"c)
            If pos < 1 Then Throw New InvalidTableCellException("Das Tabellenblatt der Zelle fehlt: " & text)
            Return text.Substring(0, pos).Trim("'"c)
        End Function

        Private Shared Function SplitAddress(text As String) As String
            Return text.Substring(text.LastIndexOf("!"c) + 1)
        End Function

        ''' <summary>Spaltennummer ab 1 ("A" = 1, "AA" = 27)</summary>
        Public ReadOnly Property ColumnNumber As Integer
            Get
                Return ColumnNumberOf(Column)
            End Get
        End Property

        Public Shared Function ColumnNumberOf(column As String) As Integer
            Dim result = 0
            For Each c In column.ToUpperInvariant()
                result = result * 26 + (AscW(c) - AscW("A"c) + 1)
            Next
            Return result
        End Function

        Public Shared Function ColumnName(columnNumber As Integer) As String
            Dim result = ""
            While columnNumber > 0
                Dim m = (columnNumber - 1) Mod 26
                result = ChrW(AscW("A"c) + m) & result
                columnNumber = (columnNumber - m) \ 26
            End While
            Return result
        End Function

        Public Function AddRows(count As Integer) As TableCell
            Return New TableCell(Table, ColumnNumber, Row + count)
        End Function

        Public Function AddColumns(count As Integer) As TableCell
            Return New TableCell(Table, ColumnNumber + count, Row)
        End Function

        ''' <summary>
        ''' Eine Zelle desselben Tabellenblattes an der angegebenen (absoluten) Spalte und Zeile
        ''' </summary>
        Public Function WithSmallValue(column As String, row As Integer) As TableCell
            Return New TableCell(Table, column, row.ToString())
        End Function

        Public Function ChangeTable(table As String) As TableCell
            Return New TableCell(table, Column, Row.ToString())
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, TableCell)
            Return other IsNot Nothing AndAlso other.Table = Table AndAlso other.Column = Column AndAlso other.Row = Row
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return ToString().GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return ToString(True)
        End Function

        ''' <summary>
        ''' Adresse der Zelle, mit Tabellenblatt z.B. "Tabelle1!B11", ohne "B11"
        ''' </summary>
        Public Overloads Function ToString(withTable As Boolean, Optional separator As String = "!") As String
            If withTable Then Return Table & separator & Column & Row
            Return Column & Row
        End Function
    End Class
End Namespace
