' Presents a fixed array of column values as a record. The title and the values come from the
' constructor, while both path conversions are forwarded to the wrapped record, which must not be
' Nothing for those calls to succeed.
Imports FormPrinter.App.Common

Namespace App.Core.DataConnect
    Public Class ConsecutiveStaticRecord : Implements IRecord
        ReadOnly _inner As IRecord
        ReadOnly _data As String()

        Public Sub New(inner As IRecord, title As String, data As String())
            _inner = inner
            _data = data
            Me.Title = title
        End Sub

        Public Property Title As String Implements IRecord.Title

        Public Function MakeRelativePath(path As String) As String Implements IRecordContent.MakeRelativePath
            Return _inner.MakeRelativePath(path)
        End Function

        Public Function ResolveToAbsolutePath(path As String) As String Implements IRecordContent.ResolveToAbsolutePath
            Return _inner.ResolveToAbsolutePath(path)
        End Function

        Default Public Property RecordItem(columnIndex As Integer) As String Implements IRecordContent.RecordItem
            Get
                ' Indexes the constructor's array directly, so an index outside it throws
                ' IndexOutOfRangeException.
                Return _data(columnIndex)
            End Get
            Set(value As String)
                ' Every write throws, so the values stay exactly as they were given at
                ' construction.
                Throw New InvalidOperationException(
                    "Der Inhalt eines fortlaufenden Datensatz kann nicht geändert werden")
            End Set
        End Property

        Public Event RecordValueChanged As EventHandler(Of RecordValueChangedEventArgs) Implements IRecordContent.RecordValueChanged

        Public Event Flushed As EventHandler(Of EventArgs) Implements IRecordContent.Flushed

        Public Sub Flush() Implements IRecordContent.Flush
            ' Only notifies Flushed subscribers; since the values cannot change, there is nothing
            ' to write back.
            RaiseEvent Flushed(Me, New EventArgs())
        End Sub
    End Class
End Namespace
