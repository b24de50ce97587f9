Namespace App.Common.Utils
   ''' <summary>
   ''' Resolution in dots per inch, for each axis.
   ''' </summary>
   <Serializable>
   Public Structure Resolution
      Public Sub New(dpi As Single)
         Me.New(dpi, dpi)
      End Sub

      Public Sub New(dpiX As Single, dpiY As Single)
         Me.DpiX = dpiX
         Me.DpiY = dpiY
      End Sub

      Public ReadOnly Property DpiX As Single
      Public ReadOnly Property DpiY As Single

      Public Overrides Function ToString() As String
         Return String.Format("{{DpiX={0}, DpiY={1}}}", DpiX, DpiY)
      End Function
   End Structure

   ''' <summary>
   ''' Conversion between pixels and units of 1/100 inch (Zoll/100) at a resolution.
   ''' </summary>
   Public Module UUnitMethods
      Public Function PixelToZoll100(pixel As Single, dpi As Single) As Single
         Return pixel * 100.0F / dpi
      End Function

      Public Function Zoll100ToPixel(zoll100 As Single, dpi As Single) As Single
         Return zoll100 * dpi / 100.0F
      End Function
   End Module
End Namespace
