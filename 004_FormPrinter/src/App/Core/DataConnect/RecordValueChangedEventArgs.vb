Namespace App.Core.DataConnect
    ''' <summary>
    ''' Änderung eines Feldes (Spalte) eines Datensatzes
    ''' </summary>
    Public Class RecordValueChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property ColumnIndex As Integer
        ''' <summary>True, wenn der geänderte Datensatz der ausgewählte ist</summary>
        Public ReadOnly Property IsSelected As Boolean
        Public ReadOnly Property Value As String

        Public Sub New(columnIndex As Integer, isSelected As Boolean, value As String)
            Me.ColumnIndex = columnIndex
            Me.IsSelected = isSelected
            Me.Value = value
        End Sub
    End Class
End Namespace
