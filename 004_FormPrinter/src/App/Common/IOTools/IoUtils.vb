Imports System.IO
Imports System.IO.Compression
Imports System.Threading
Imports AppWorkspace

Namespace App.Common.IOTools
    ''' <summary>
    ''' Lesen der Formulardateien und Öffnen von Dateien, die ein anderer Prozess kurz blockiert.
    ''' Formate (geschrieben von <see cref="SecureSave"/>):
    ''' .fmpx – die einfache Form: Kennung "FMPX", Anzahl der Datenknoten, je Knoten Datentyp, Länge und Bytes;
    ''' .fmpz – ein Zip-Container mit einem Eintrag je Datenknoten ("0.xml", "1.jpg" …, Nummer = Position).
    ''' Datenknoten 0 ist immer das XML des <see cref="SerXMLFileFormat"/>.
    ''' </summary>
    Public NotInheritable Class IoUtils
        Friend Const FmpxMagic As String = "FMPX"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Öffnet die Datei; solange sie von einem anderen Prozess gesperrt ist (IOException), wird bis
        ''' <paramref name="timeout"/> erneut versucht. Fehlende Dateien/Ordner scheitern sofort.
        ''' </summary>
        Public Shared Function OpenFileStreamWithMultipleAttempts(path As String, mode As FileMode, access As FileAccess, timeout As TimeSpan) As FileStream
            Dim share = If(access = FileAccess.Read, FileShare.Read, FileShare.None)
            Dim watch = Diagnostics.Stopwatch.StartNew()
            Do
                Try
                    Return New FileStream(path, mode, access, share)
                Catch ex As FileNotFoundException
                    Throw
                Catch ex As DirectoryNotFoundException
                    Throw
                Catch ex As IOException When watch.Elapsed < timeout
                    Thread.Sleep(50)
                End Try
            Loop
        End Function

        Public Shared Function ReadFmpx(stream As Stream) As SerXMLFileFormat
            Dim nodes As New List(Of DataNode)
            Try
                Using reader As New BinaryReader(stream, Text.Encoding.UTF8, True)
                    If New String(reader.ReadChars(FmpxMagic.Length)) <> FmpxMagic Then Throw New InvalidDataException("Keine FMPX-Datei")
                    Dim count = reader.ReadInt32()
                    If count < 1 Then Throw New InvalidDataException("Die FMPX-Datei enthält keine Daten")
                    For i = 1 To count
                        Dim dataType = reader.ReadString()
                        Dim length = reader.ReadInt32()
                        If length < 0 OrElse length > stream.Length - stream.Position Then Throw New InvalidDataException("Die FMPX-Datei ist unvollständig")
                        nodes.Add(New DataNode(reader.ReadBytes(length), dataType))
                    Next
                End Using
            Catch ex As EndOfStreamException
                Throw New InvalidDataException("Die FMPX-Datei ist unvollständig", ex)
            End Try
            Return New SerXMLFileFormat(nodes)
        End Function

        Public Shared Function ReadFmpz(stream As Stream) As SerXMLFileFormat
            Dim nodes As New SortedDictionary(Of Integer, DataNode)
            Using zip As New ZipArchive(stream, ZipArchiveMode.Read, True)
                For Each entry In zip.Entries
                    Dim dot = entry.Name.IndexOf("."c)
                    Dim index As Integer
                    If dot < 1 OrElse Not Integer.TryParse(entry.Name.Substring(0, dot), index) OrElse nodes.ContainsKey(index) Then
                        Throw New InvalidDataException("Unbekannter Eintrag in der FMPZ-Datei: " & entry.FullName)
                    End If
                    Using entryStream = entry.Open(), buffer As New MemoryStream()
                        entryStream.CopyTo(buffer)
                        nodes.Add(index, New DataNode(buffer.ToArray(), entry.Name.Substring(dot + 1)))
                    End Using
                Next
            End Using
            ' die Positionen müssen lückenlos bei 0 beginnen, da die Links im XML auf sie verweisen
            If nodes.Count = 0 OrElse nodes.Keys.Last() <> nodes.Count - 1 Then Throw New InvalidDataException("Die FMPZ-Datei ist unvollständig")
            Return New SerXMLFileFormat(nodes.Values)
        End Function
    End Class
End Namespace
