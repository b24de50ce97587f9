' Writes the form files in the two layouts that IoUtils reads back. WriteToFileWithBackup takes
' WriteFmpx or WriteFmpz as its writer, fills a .tmp file beside the target, moves the old file to
' .bak, moves the .tmp into place, and deletes the .bak only once that move has worked.
Imports System.IO
Imports System.IO.Compression
Imports AppWorkspace

Namespace App.Common.IOTools
    ''' <summary>
    ''' Schreiben der Formulardateien (Formate: siehe <see cref="IoUtils"/>). Die Datei wird zuerst
    ''' vollständig neben das Ziel geschrieben und erst dann an seine Stelle verschoben; die alte
    ''' Datei bleibt als Sicherung stehen, bis das gelungen ist.
    ''' </summary>
    Public NotInheritable Class SecureSave
        Private Sub New()
        End Sub

        Public Shared Sub WriteFmpx(nodes As IReadOnlyCollection(Of DataNode), stream As Stream)
            Using writer As New BinaryWriter(stream, Text.Encoding.UTF8, True)
                writer.Write(IoUtils.FmpxMagic.ToCharArray())
                ' The field order must match ReadFmpx: magic characters, node count, then per node
                ' the length-prefixed type string, an Int32 length and the bytes.
                writer.Write(nodes.Count)
                For Each node In nodes
                    writer.Write(If(node.DataType, ""))
                    writer.Write(node.Data.Length)
                    writer.Write(node.Data)
                Next
            End Using
        End Sub

        Public Shared Sub WriteFmpz(nodes As IReadOnlyCollection(Of DataNode), stream As Stream)
            Using zip As New ZipArchive(stream, ZipArchiveMode.Create, True)
                Dim index = 0
                For Each node In nodes
                    ' The entry name is position, dot, data type, e.g. "1.jpg" for the second
                    ' node; ReadFmpz needs these numbers to run from 0 without gaps.
                    Using entryStream = zip.CreateEntry(index & "." & node.DataType).Open()
                        entryStream.Write(node.Data, 0, node.Data.Length)
                    End Using
                    index += 1
                Next
            End Using
        End Sub

        Public Shared Sub WriteToFileWithBackup(nodes As DataNode(), path As String, writer As Action(Of IReadOnlyCollection(Of DataNode), Stream))
            Dim fullPath = IO.Path.GetFullPath(path)
            Dim tmpPath = fullPath & ".tmp"
            Dim backupPath = fullPath & ".bak"

            Using stream = IoUtils.OpenFileStreamWithMultipleAttempts(tmpPath, FileMode.Create, FileAccess.Write, TimeSpan.FromMilliseconds(500))
                writer.Invoke(nodes, stream)
                ' Flush(True) pushes the data through to the disk before the rename, so the moved
                ' file holds the full content.
                stream.Flush(True)
            End Using

            Dim hasBackup = File.Exists(fullPath)
            If hasBackup Then
                ' File.Move does not overwrite, so an older backup is deleted first.
                If File.Exists(backupPath) Then File.Delete(backupPath)
                File.Move(fullPath, backupPath)
            End If
            Try
                File.Move(tmpPath, fullPath)
            Catch
                ' alte Datei wiederherstellen
                If hasBackup Then File.Move(backupPath, fullPath)
                Throw
            End Try
            If hasBackup Then File.Delete(backupPath)
        End Sub
    End Class
End Namespace
