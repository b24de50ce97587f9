''' <summary>
''' Path-keyed thumbnail cache: lookup, removal, a Boolean create-or-update, and saving.
''' </summary>
Public Interface IThumbnailCache
  Sub Save()

  Function GetThumbnail(path As String) As Drawing.Image

  Sub RemoveItem(path As String)

  Function CreateOrUpdateFileThumbnail(path As String) As Boolean
End Interface
