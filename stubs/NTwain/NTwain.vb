' Stand-in for the NTwain library (TWAIN data source manager, data sources and image transfer),
' which needs the Windows TWAIN DSM and a scanner driver. Only the members FPHelper32's
' NTwainScan.vb and SelectSource.vb call. It stands for one scanner device without a driver UI:
' it "scans" by copying the image file named by the environment variable FP_SCANNER_IMAGE to a new
' file (the caller deletes it). With the variable unset the manager finds no data source.
Imports System.IO
Imports NTwain.Data

Namespace Data

   <Flags>
   Public Enum DataGroups
      None = 0
      Control = 1
      Image = 2
   End Enum

   Public Enum ReturnCode
      Success = 0
      Failure = 1
      Cancel = 3
   End Enum

   Public Enum XferMech
      Native = 0
      File = 1
   End Enum

   Public Enum FileFormat
      Tiff = 0
      Bmp = 2
      Jfif = 4
      Png = 7
   End Enum

   Public Enum BoolType
      [False] = 0
      [True] = 1
   End Enum

   Public Class TWIdentity
      Public Property DataGroup As DataGroups
      Public Property Version As Version
      Public Property Manufacturer As String
      Public Property ProductFamily As String
      Public Property ProductName As String
      Public Property Info As String

      Public Shared Function Create(dataGroup As DataGroups, version As Version, manufacturer As String, productFamily As String, productName As String, info As String) As TWIdentity
         Return New TWIdentity With {.DataGroup = dataGroup, .Version = version, .Manufacturer = manufacturer,
                                     .ProductFamily = productFamily, .ProductName = productName, .Info = info}
      End Function
   End Class

   Public Class TWSetupFileXfer
      Public Property FileName As String
      Public Property Format As FileFormat
   End Class

End Namespace

Public Enum SourceEnableMode
   ShowUI = 1
End Enum

Public Class PlatformInfo
   Public Shared ReadOnly Property Current As New PlatformInfo()
   ''' <summary>Chooses the newer DSM; there is only the stand-in here, so it is only kept.</summary>
   Public Property PreferNewDSM As Boolean
End Class

Public Class TransferReadyEventArgs
   Inherits EventArgs
End Class

Public Class DataTransferredEventArgs
   Inherits EventArgs
   Private ReadOnly imagePath As String

   Friend Sub New(transferType As XferMech, fileDataPath As String, imagePath As String)
      Me.TransferType = transferType
      Me.FileDataPath = fileDataPath
      Me.imagePath = imagePath
   End Sub

   Public ReadOnly Property TransferType As XferMech
   ''' <summary>The written file in File transfer, else Nothing.</summary>
   Public ReadOnly Property FileDataPath As String

   ''' <summary>The image data in Native transfer, else Nothing.</summary>
   Public Function GetNativeImageStream() As Stream
      If TransferType <> XferMech.Native Then Return Nothing
      Return New MemoryStream(File.ReadAllBytes(imagePath))
   End Function
End Class

''' <summary>
''' States as in TWAIN: 2 manager loaded, 3 manager open, 4 source open, 5 source enabled,
''' 6 transfer ready, 7 transferring.
''' </summary>
Public Class TwainSession
   Public Event TransferReady As EventHandler(Of TransferReadyEventArgs)
   Public Event DataTransferred As EventHandler(Of DataTransferredEventArgs)

   Public Sub New(appId As TWIdentity)
      State = 2
   End Sub

   Public Property State As Integer
   Public Property CurrentSource As DataSource

   Public Function Open() As ReturnCode
      If State <> 2 Then Return ReturnCode.Failure
      State = 3
      Return ReturnCode.Success
   End Function

   Public Function Close() As ReturnCode
      If State <> 3 Then Return ReturnCode.Failure
      State = 2
      Return ReturnCode.Success
   End Function

   ''' <summary>The one stand-in scanner, when FP_SCANNER_IMAGE names an image file.</summary>
   Public Function GetSources() As IEnumerable(Of DataSource)
      Dim imagePath = Environment.GetEnvironmentVariable("FP_SCANNER_IMAGE")
      If State < 3 OrElse String.IsNullOrEmpty(imagePath) Then Return New DataSource() {}
      Return {New DataSource(Me, imagePath)}
   End Function

   Public Sub ForceStepDown(targetState As Integer)
      If State > 3 AndAlso targetState <= 3 Then CurrentSource.Close()
      If State > targetState Then State = Math.Max(targetState, 2)
   End Sub

   Friend Sub OnTransferReady()
      RaiseEvent TransferReady(Me, New TransferReadyEventArgs())
   End Sub

   Friend Sub OnDataTransferred(e As DataTransferredEventArgs)
      RaiseEvent DataTransferred(Me, e)
   End Sub
End Class

Public Class DataSource
   Private ReadOnly session As TwainSession
   Private ReadOnly imagePath As String
   Private setupFileXfer As TWSetupFileXfer

   Friend Sub New(session As TwainSession, imagePath As String)
      Me.session = session
      Me.imagePath = imagePath
      Dim formats = New List(Of FileFormat)
      Select Case Path.GetExtension(imagePath).ToLowerInvariant()
         Case ".png" : formats.Add(FileFormat.Png)
         Case ".tif", ".tiff" : formats.Add(FileFormat.Tiff)
         Case ".bmp" : formats.Add(FileFormat.Bmp)
         Case ".jpg", ".jpeg" : formats.Add(FileFormat.Jfif)
      End Select
      Capabilities = New Capabilities(formats)
      DGControl = New DGControl(Sub(xfer) setupFileXfer = xfer)
   End Sub

   Public ReadOnly Property Name As String = "FormPrinter Scanner (Stand-in)"
   Public ReadOnly Property DataGroup As DataGroups = DataGroups.Image Or DataGroups.Control
   Public ReadOnly Property ProtocolVersion As New Version(2, 3)
   Public ReadOnly Property Capabilities As Capabilities
   Public ReadOnly Property DGControl As DGControl

   Public Function Open() As ReturnCode
      If session.State <> 3 Then Return ReturnCode.Failure
      session.State = 4
      session.CurrentSource = Me
      Return ReturnCode.Success
   End Function

   Public Function Close() As ReturnCode
      If session.State < 4 Then Return ReturnCode.Failure
      session.State = 3
      session.CurrentSource = Nothing
      Return ReturnCode.Success
   End Function

   ''' <summary>
   ''' The device has no UI: it scans one page at once, before returning, and then steps back to
   ''' state 4 as a driver does when its UI is closed.
   ''' </summary>
   Public Function Enable(mode As SourceEnableMode, modal As Boolean, windowHandle As IntPtr) As ReturnCode
      If session.State <> 4 Then Return ReturnCode.Failure
      If Not File.Exists(imagePath) Then Return ReturnCode.Failure
      session.State = 5
      setupFileXfer = Nothing
      session.State = 6
      session.OnTransferReady()
      session.State = 7
      Dim e As DataTransferredEventArgs
      If Capabilities.ICapXferMech.GetCurrent() = XferMech.File Then
         Dim target = If(setupFileXfer?.FileName, Path.GetTempFileName())
         File.Copy(imagePath, target, True)
         e = New DataTransferredEventArgs(XferMech.File, target, imagePath)
      Else
         e = New DataTransferredEventArgs(XferMech.Native, Nothing, imagePath)
      End If
      session.OnDataTransferred(e)
      session.State = 4
      Return ReturnCode.Success
   End Function
End Class

Public Class DGControl
   Friend Sub New(setFileXfer As Action(Of TWSetupFileXfer))
      SetupFileXfer = New SetupFileXfer(setFileXfer)
   End Sub
   Public ReadOnly Property SetupFileXfer As SetupFileXfer
End Class

Public Class SetupFileXfer
   Private ReadOnly setFileXfer As Action(Of TWSetupFileXfer)

   Friend Sub New(setFileXfer As Action(Of TWSetupFileXfer))
      Me.setFileXfer = setFileXfer
   End Sub

   Public Function [Set](setup As TWSetupFileXfer) As ReturnCode
      setFileXfer(setup)
      Return ReturnCode.Success
   End Function
End Class

Public Class Capabilities
   Friend Sub New(fileFormats As IEnumerable(Of FileFormat))
      ICapXferMech = New Capability(Of XferMech)(If(fileFormats.Any(), {XferMech.Native, XferMech.File}, {XferMech.Native}), XferMech.Native)
      ICapImageFileFormat = New Capability(Of FileFormat)(fileFormats, fileFormats.FirstOrDefault())
      ICapAutomaticBorderDetection = New Capability(Of BoolType)({BoolType.False, BoolType.True}, BoolType.False)
   End Sub

   Public ReadOnly Property ICapXferMech As Capability(Of XferMech)
   Public ReadOnly Property ICapImageFileFormat As Capability(Of FileFormat)
   Public ReadOnly Property ICapAutomaticBorderDetection As Capability(Of BoolType)
End Class

''' <summary>A capability with the values the device supports and the current one.</summary>
Public Class Capability(Of T)
   Private ReadOnly supported As T()
   Private current As T

   Friend Sub New(supported As IEnumerable(Of T), current As T)
      Me.supported = supported.ToArray()
      Me.current = current
   End Sub

   Public Function GetValues() As IEnumerable(Of T)
      Return supported
   End Function

   Public Function GetCurrent() As T
      Return current
   End Function

   Public Function SetValue(value As T) As ReturnCode
      If Not supported.Contains(value) Then Return ReturnCode.Failure
      current = value
      Return ReturnCode.Success
   End Function
End Class
