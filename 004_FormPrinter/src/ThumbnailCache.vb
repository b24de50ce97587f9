Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Thumbnails of the recently opened forms, stored in one zip file (Thumbnails.fpcz): an index
''' "index.xml" (form path, last write time of the form file, image entry) and one PNG a form.
''' A thumbnail is the first page of the form, rendered ThumbnailWidth pixels wide. It is made
''' again when the form file has changed since. All members are thread-safe.
''' </summary>
Public Class ThumbnailCache
   Implements IThumbnailCache

   Public Const ThumbnailWidth As Integer = 300
   Private Const IndexEntryName As String = "index.xml"

   Private Class Entry
      Public FileTimeUtc As Date
      Public Image As Image
   End Class

   Private ReadOnly cachePath As String
   Private ReadOnly items As New Dictionary(Of String, Entry)(StringComparer.OrdinalIgnoreCase)
   Private ReadOnly gate As New Object
   Private ReadOnly renderLock As New Object
   Private renderer As AppWorkspace.AppWorkspace

   Private Sub New(cachePath As String)
      Me.cachePath = cachePath
   End Sub

   Public Shared Function CreateEmptyThumbnailCache(cachePath As String) As ThumbnailCache
      Return New ThumbnailCache(cachePath)
   End Function

   ''' <summary> Reads the cache file; throws if it is missing or not readable. </summary>
   Public Shared Function FromFile(cachePath As String) As ThumbnailCache
      Dim cache = New ThumbnailCache(cachePath)
      Using zip = ZipFile.OpenRead(cachePath)
         Dim indexEntry = zip.GetEntry(IndexEntryName)
         If indexEntry Is Nothing Then Throw New InvalidDataException("Der Thumbnail-Cache enthält keinen Index")
         Dim index As XElement
         Using s = indexEntry.Open()
            index = XElement.Load(s)
         End Using
         For Each item In index.Elements("Thumbnail")
            Dim imageEntry = zip.GetEntry(item.@Image)
            If imageEntry Is Nothing Then Continue For
            Using s = imageEntry.Open(), ms As New MemoryStream
               s.CopyTo(ms)
               ms.Position = 0
               Using img = Image.FromStream(ms)
                  cache.items(item.@Path) = New Entry With {
                     .FileTimeUtc = New Date(Long.Parse(item.@FileTime), DateTimeKind.Utc),
                     .Image = New Bitmap(img)}
               End Using
            End Using
         Next
      End Using
      Return cache
   End Function

   Public Sub Save() Implements IThumbnailCache.Save
      SyncLock gate
         Dim tmpPath = cachePath & ".tmp"
         Using fs As New FileStream(tmpPath, FileMode.Create), zip As New ZipArchive(fs, ZipArchiveMode.Create)
            Dim index As New XElement("Thumbnails")
            Dim i = 0
            For Each kv In items
               Dim entryName = i & ".png"
               i += 1
               Using s = zip.CreateEntry(entryName).Open()
                  kv.Value.Image.Save(s, Imaging.ImageFormat.Png)
               End Using
               index.Add(New XElement("Thumbnail",
                                      New XAttribute("Path", kv.Key),
                                      New XAttribute("FileTime", kv.Value.FileTimeUtc.Ticks),
                                      New XAttribute("Image", entryName)))
            Next
            Using s = zip.CreateEntry(IndexEntryName).Open()
               index.Save(s)
            End Using
         End Using
         If File.Exists(cachePath) Then File.Delete(cachePath)
         File.Move(tmpPath, cachePath)
      End SyncLock
   End Sub

   ''' <summary> A copy of the thumbnail (the caller disposes it), or Nothing. </summary>
   Public Function GetThumbnail(path As String) As Image Implements IThumbnailCache.GetThumbnail
      SyncLock gate
         Dim entry As Entry = Nothing
         If path IsNot Nothing AndAlso items.TryGetValue(path, entry) Then Return New Bitmap(entry.Image)
         Return Nothing
      End SyncLock
   End Function

   Public Sub RemoveItem(path As String) Implements IThumbnailCache.RemoveItem
      SyncLock gate
         Dim entry As Entry = Nothing
         If items.TryGetValue(path, entry) Then
            items.Remove(path)
            entry.Image.Dispose()
         End If
      End SyncLock
   End Sub

   ''' <summary>
   ''' Makes the thumbnail of the form at path if there is none or the file has changed since.
   ''' Returns True when the stored thumbnail changed (made, or removed because the file is gone).
   ''' </summary>
   Public Function CreateOrUpdateFileThumbnail(path As String) As Boolean Implements IThumbnailCache.CreateOrUpdateFileThumbnail
      If Not File.Exists(path) Then
         SyncLock gate
            If Not items.ContainsKey(path) Then Return False
         End SyncLock
         RemoveItem(path)
         Return True
      End If

      Dim fileTime = File.GetLastWriteTimeUtc(path)
      SyncLock gate
         Dim entry As Entry = Nothing
         If items.TryGetValue(path, entry) AndAlso entry.FileTimeUtc = fileTime Then Return False
      End SyncLock

      ' Loaded and rendered outside gate, so Save and GetThumbnail do not wait for it.
      Dim page = App.Core.DataModel.FormularProject.LoadFirstPage(path)
      Dim thumbnail As Image
      SyncLock renderLock
         If renderer Is Nothing Then renderer = New AppWorkspace.AppWorkspace()
         thumbnail = renderer.RenderThumbnail(page, ThumbnailWidth)
      End SyncLock
      SyncLock gate
         RemoveItem(path)
         items(path) = New Entry With {.FileTimeUtc = fileTime, .Image = thumbnail}
      End SyncLock
      Return True
   End Function
End Class

''' <summary>
''' Cache without thumbnails, in use until the real cache is loaded (MainWorkspaceForm.Initialize).
''' </summary>
Public Class FakeThumbnailCache
   Implements IThumbnailCache

   Private Shared ReadOnly instance As New FakeThumbnailCache

   Private Sub New()
   End Sub

   Public Shared Function GetInstance() As FakeThumbnailCache
      Return instance
   End Function

   Public Sub Save() Implements IThumbnailCache.Save
   End Sub

   Public Function GetThumbnail(path As String) As Image Implements IThumbnailCache.GetThumbnail
      Return Nothing
   End Function

   Public Sub RemoveItem(path As String) Implements IThumbnailCache.RemoveItem
   End Sub

   Public Function CreateOrUpdateFileThumbnail(path As String) As Boolean Implements IThumbnailCache.CreateOrUpdateFileThumbnail
      Return False
   End Function
End Class
