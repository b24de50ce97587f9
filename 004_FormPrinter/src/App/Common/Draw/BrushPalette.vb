Namespace App.Common.Draw
   ''' <summary>
   ''' Solid brushes by colour, made once and kept until the palette is disposed, for controls
   ''' that paint with changing colours.
   ''' </summary>
   Public Class BrushPalette
      Implements IDisposable

      Private ReadOnly brushes As New Dictionary(Of Integer, SolidBrush)

      Public Function GetSolidBrush(color As Color) As SolidBrush
         SyncLock brushes
            Dim brush As SolidBrush = Nothing
            If Not brushes.TryGetValue(color.ToArgb(), brush) Then
               brush = New SolidBrush(color)
               brushes(color.ToArgb()) = brush
            End If
            Return brush
         End SyncLock
      End Function

      Public Sub Dispose() Implements IDisposable.Dispose
         SyncLock brushes
            For Each brush In brushes.Values
               brush.Dispose()
            Next
            brushes.Clear()
         End SyncLock
      End Sub
   End Class
End Namespace
