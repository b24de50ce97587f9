Namespace App.Common.Filesystem
   ''' <summary>
   ''' Shows files in the file manager: SetFolder, then AddFile for each file (names in that
   ''' folder), then Commit. On Windows the Explorer opens with the files selected; where there is
   ''' no Explorer, the folder is opened with the desktop's file manager.
   ''' </summary>
   Public Class ExplorerSelectItems
      Implements IDisposable

      Private folder As String
      Private ReadOnly files As New List(Of String)

      Public Sub SetFolder(folderPath As String)
         folder = folderPath
         files.Clear()
      End Sub

      Public Sub AddFile(fileName As String)
         files.Add(fileName)
      End Sub

      Public Sub Commit()
         If String.IsNullOrEmpty(folder) Then Throw New InvalidOperationException("Es wurde kein Ordner angegeben")
         If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso files.Count > 0 Then
            Process.Start("explorer.exe", $"/select,""{IO.Path.Combine(folder, files.First())}""")
         Else
            Process.Start(New ProcessStartInfo(folder) With {.UseShellExecute = True})
         End If
      End Sub

      Public Sub Dispose() Implements IDisposable.Dispose
         files.Clear()
      End Sub
   End Class
End Namespace
