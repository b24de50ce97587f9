' Stands in as a record that holds no data. Paths pass through unchanged, every column reads as an
' empty string and writes are discarded, and only Flush raises an event.
Imports FormPrinter.App.Core.DataConnect

Namespace App.Core.DataConnect
Public Class FakeRecord
    Implements IRecordContent

    Private Sub New()
        'Singleton
    End Sub

    Public Shared Function InstanceOf() As FakeRecord
        ' The Static local is created on the first call and kept afterwards, so every caller
        ' shares one object.
        Static instance As New FakeRecord
        Return instance
    End Function

    Public Function MakeRelativePath(path As String) As String Implements IRecordContent.MakeRelativePath
        Return path
    End Function

    Public Function ResolveToAbsolutePath(path As String) As String Implements IRecordContent.ResolveToAbsolutePath
        Return path
    End Function

    Public Property RecordItem(columnIndex As Integer) As String Implements IRecordContent.RecordItem
        Get
            ' Any column index, even a negative one, yields an empty string; the setter drops the
            ' value and never raises RecordValueChanged.
            Return ""
        End Get
        Set(value As String)
        End Set
    End Property

    Public Event RecordValueChanged As EventHandler(Of RecordValueChangedEventArgs) Implements IRecordContent.RecordValueChanged

    Public Event Flushed As EventHandler(Of EventArgs) Implements IRecordContent.Flushed

    Public Sub Flush() Implements IRecordContent.Flush
        ' Raising Flushed still lets listeners react even though nothing is written.
        RaiseEvent Flushed(Me, New EventArgs)
    End Sub
End Class
End Namespace
