Imports System.IO

Namespace App.Common.IOTools
    ''' <summary>
    ''' Opens a folder in the file manager with the given files of it selected. Collect the folder
    ''' and the file names, then Commit opens the window.
    ''' </summary>
    Public Class ExplorerSelectItems
        Implements IDisposable

        Private _folder As String
        Private ReadOnly _files As New List(Of String)

        Public Sub SetFolder(folder As String)
            If folder Is Nothing Then Throw New ArgumentNullException(NameOf(folder))
            _folder = folder
        End Sub

        ''' <summary>
        ''' A file name within the folder set by SetFolder.
        ''' </summary>
        Public Sub AddFile(fileName As String)
            If fileName Is Nothing Then Throw New ArgumentNullException(NameOf(fileName))
            _files.Add(fileName)
        End Sub

        Public Sub Commit()
            If _folder Is Nothing Then Throw New InvalidOperationException("Der Ordner wurde nicht festgelegt.")
            Dim startInfo As ProcessStartInfo
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso _files.Any Then
                ' The Explorer selects one file by its command line.
                startInfo = New ProcessStartInfo("explorer.exe", $"/select,""{Path.Combine(_folder, _files.First)}""")
            Else
                ' Other file managers open the folder; the files are not selected.
                startInfo = New ProcessStartInfo(_folder) With {.UseShellExecute = True}
            End If
            Using Process.Start(startInfo)
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _files.Clear()
        End Sub
    End Class
End Namespace
