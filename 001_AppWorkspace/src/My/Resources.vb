Namespace My.Resources
   ''' <summary>
   ''' Bildressourcen des AppWorkspace. DeleteHS ist ein leerer Platzhalter, das Originalbild fehlt.
   ''' </summary>
   Friend Module Resources
      Friend ReadOnly Property DeleteHS As Bitmap
         Get
            Return New Bitmap(16, 16)
         End Get
      End Property
   End Module
End Namespace
