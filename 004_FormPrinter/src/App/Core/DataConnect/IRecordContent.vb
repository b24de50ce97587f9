' Record values are read and written by column index through the default property. The interface
' also converts paths between absolute and relative forms, and announces value changes and each
' Flush through events.
Namespace App.Core.DataConnect
  Public Interface IRecordContent

    Default Property RecordItem(columnIndex As Integer) As String

    Function ResolveToAbsolutePath(path As String) As String

    Function MakeRelativePath(path As String) As String

    Event RecordValueChanged As EventHandler(Of RecordValueChangedEventArgs)

    Sub Flush()

    Event Flushed As EventHandler(Of EventArgs)

  End Interface
End Namespace
