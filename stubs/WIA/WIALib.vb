' Stand-in for the WIA 1.0 scripting objects (wiascr.dll: Wia, DeviceInfo, Item, Collection),
' which are COM objects of Windows and need a WIA scanner driver. 003_WIALib holds their COM
' interop types; without COM they can't be created here, so FPHelper32 compiles against these
' managed classes of the same names instead. Only the members WIA_XP.vb calls. It stands for one
' scanner device without a driver UI: it "scans" by copying the image file named by the
' environment variable FP_SCANNER_IMAGE to the file Transfer is given (the caller deletes it).
' With the variable unset the device list holds no scanner.
Imports System.IO

Public Enum WiaFlag
   SingleImage = 2
End Enum

Public Enum WiaIntent
   ImageTypeColor = 1
End Enum

Public Interface IWiaDeviceInfo
   ReadOnly Property Type As String
End Interface

Public Interface DeviceInfo
   Inherits IWiaDeviceInfo
End Interface

Public Class DeviceInfoClass
   Implements DeviceInfo

   Public ReadOnly Property Type As String = "Scanner" Implements IWiaDeviceInfo.Type
End Class

Public Interface Collection
   Inherits IEnumerable
End Interface

Public Class CollectionClass
   Implements Collection
   Private ReadOnly items As Object()

   Friend Sub New(ParamArray items As Object())
      Me.items = items
   End Sub

   Public ReadOnly Property Count As Integer
      Get
         Return items.Length
      End Get
   End Property

   Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return items.GetEnumerator()
   End Function
End Class

''' <summary>The device's root item (from Create) and the image items it hands out.</summary>
Public Class ItemClass
   Private ReadOnly imagePath As String

   Friend Sub New(imagePath As String)
      Me.imagePath = imagePath
   End Sub

   ''' <summary>The device has no UI: the one page on the glass is the chosen image.</summary>
   Public Function GetItemsFromUI(Flags As WiaFlag, Intent As WiaIntent) As CollectionClass
      Return New CollectionClass(New ItemClass(imagePath))
   End Function

   Public Sub Transfer(Filename As String, AsyncTransfer As Boolean)
      File.Copy(imagePath, Filename, True)
   End Sub
End Class

Public Class WiaClass
   Private ReadOnly imagePath As String = Environment.GetEnvironmentVariable("FP_SCANNER_IMAGE")

   ''' <summary>The one stand-in scanner, when FP_SCANNER_IMAGE names an image file.</summary>
   Public ReadOnly Property Devices As CollectionClass
      Get
         If String.IsNullOrEmpty(imagePath) Then Return New CollectionClass()
         Return New CollectionClass(New DeviceInfoClass())
      End Get
   End Property

   ''' <summary>
   ''' Connects to a device; with none given, WIA lets the user choose one. There is only the
   ''' stand-in scanner, so it is taken, and Nothing comes back when there is none.
   ''' </summary>
   Public Function Create(ByRef Device As Object) As ItemClass
      If String.IsNullOrEmpty(imagePath) Then Return Nothing
      Return New ItemClass(imagePath)
   End Function
End Class
