' Finds which processes hold a file open, for error logs, by scanning each numeric directory under
' /proc and resolving its fd links with the C library's readlink. Matching process ids with their
' names are joined into one text; with no match the answer is "keine", without /proc "unbekannt",
' and any other failure gives "unbekannt" with the exception message, so the call does not throw.
Imports System.IO

Namespace App.Common.IOTools
    ''' <summary>
    ''' Diagnose für Fehlerprotokolle: welche Prozesse die Datei geöffnet haben. Ermittelt über die
    ''' Dateideskriptoren unter /proc (Linux); wo das nicht geht, lautet die Antwort "unbekannt".
    ''' </summary>
    Public NotInheritable Class FileLockDiag
        Private Sub New()
        End Sub

        Public Shared Function GetFileLockingDiagInfo(path As String) As String
            Try
                ' The fd links resolve to absolute paths, so the argument is made absolute before
                ' the comparison.
                Dim fullPath = IO.Path.GetFullPath(path)
                If Not Directory.Exists("/proc") Then Return "unbekannt"
                Dim result As New List(Of String)
                For Each procDir In Directory.GetDirectories("/proc")
                    Dim pid As Integer
                    If Not Integer.TryParse(IO.Path.GetFileName(procDir), pid) Then Continue For
                    Try
                        For Each fd In Directory.GetFiles(IO.Path.Combine(procDir, "fd"))
                            If ReadLink(fd) = fullPath Then
                                result.Add($"{pid} ({File.ReadAllText(IO.Path.Combine(procDir, "comm")).Trim()})")
                                ' One matching descriptor is enough; leaving the loop keeps each
                                ' process id in the list only once.
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        ' fremde Prozesse ohne Zugriffsrecht
                    End Try
                Next
                Return If(result.Count = 0, "keine", String.Join(", ", result))
            Catch ex As Exception
                Return "unbekannt (" & ex.Message & ")"
            End Try
        End Function

        Private Shared Function ReadLink(linkPath As String) As String
            Dim buffer(4095) As Byte
            Dim length = NativeReadLink(linkPath, buffer, buffer.Length)
            If length <= 0 Then Return ""
            Return Text.Encoding.UTF8.GetString(buffer, 0, length)
        End Function

        <Runtime.InteropServices.DllImport("libc", EntryPoint:="readlink", SetLastError:=True)>
        Private Shared Function NativeReadLink(path As String, buffer As Byte(), size As Integer) As Integer
        End Function
    End Class
End Namespace
