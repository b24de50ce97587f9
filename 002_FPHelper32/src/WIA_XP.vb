' Runs a scan through the WIALib COM automation. It first checks that at least one attached device
' reports a scanner type. It then lets the user choose a device and an image in the WIA dialogs,
' and transfers the chosen image into a temporary file whose path is returned. A wait dialog runs
' on a separate thread during the transfer, and a focus form is open while the device is chosen;
' the Finally block cleans up both. COM, argument and file-load failures are rethrown as
' OperationException with distinct error ids.
Imports WIALib
Imports CommonWin32
Imports System.IO

Public Class WIA_XP
	''' <summary>
	''' Versucht einen Scanvorgang per WIA zu starten
	''' </summary>
	''' <returns>Pfad zur temporären Ausgabedatei oder Nothing, wenn der Vorgang nicht abgeschlossen wurde</returns>
	Public Shared Function scanImageWIA_XP() As String
           Dim selectSource As Object
           Dim dialog As Wait = New Wait
           ' The thread is only created here and is started after items come back, so the wait
           ' dialog covers the transfer and never appears if the user cancels earlier.
           Dim t As New Threading.Thread(AddressOf dialog.ShowDialog)
           Dim wiaManager As WIALib.WiaClass = Nothing
           Dim wiaDevs As WIALib.CollectionClass = Nothing
           Dim wiaImageList As WIALib.CollectionClass = Nothing
           Dim wiaImage As WIALib.ItemClass = Nothing
           Dim singleWiaImage As WIALib.ItemClass = Nothing
           Dim tmpFile As String = Nothing
           Dim ff As FocusForm = Nothing
           Try
               wiaManager = New WiaClass
               wiaDevs = wiaManager.Devices
               If Not HasScanners(wiaDevs) Then
                   Throw New OperationException(Program.ErrorId.Scan_NoScannerFound)
               End If
               ff = New FocusForm()
               ff.Show()
               ' Passing Reflection.Missing.Value leaves the device unspecified; a Nothing result
               ' ends the scan with Nothing, and the still-open focus form is disposed in Finally.
               wiaImage = wiaManager.Create(Reflection.Missing.Value)
               If wiaImage Is Nothing Then Return Nothing
               ff.Close()
               ' A Nothing or empty item list, as after a cancel in the dialog, ends the scan with
               ' Nothing instead of an error.
               wiaImageList = wiaImage.GetItemsFromUI(WiaFlag.SingleImage, WiaIntent.ImageTypeColor)
               If wiaImageList Is Nothing OrElse wiaImageList.Count = 0 Then Return Nothing
               ' A ThreadStartException is swallowed, so a wait dialog that fails to start does
               ' not stop the scan.
               Try
                   t.Start()
               Catch ex As Threading.ThreadStartException
               End Try
               For Each selectSource In wiaImageList
                   singleWiaImage = CType(selectSource, WIALib.ItemClass)
                   ' Only the first returned item is transferred into a single temporary file.
                   ' Any further items are skipped.
                   If tmpFile Is Nothing Then
                       tmpFile = Utils.GetTmpFilePath()
                       singleWiaImage.Transfer(tmpFile, False)
                   End If
               Next
               ' These three checks give separate messages for no path, a missing file and an
               ' empty file, all under Scan_ImageSaveError.
               If String.IsNullOrEmpty(tmpFile) Then
                   Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Das gescannte Bild konnte nicht gespeichert werden")
               End If
               If Not File.Exists(tmpFile) Then Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Der Pfad der gescannten Datei existiert nicht")
               If (New FileInfo(tmpFile)).Length = 0 Then Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Das Bild wurde nicht im der dafür reservierten Datei abgespeichert")
           Catch ex As Runtime.InteropServices.COMException
               ' Only the numeric error code is kept as the message; the COM exception text is
               ' dropped.
               Throw New OperationException(Program.ErrorId.Scan_ComError, CStr(ex.ErrorCode))
           Catch ex As ArgumentException
               Throw New OperationException(Program.ErrorId.Scan_ExternalHandledError, ex.Message)
           Catch ex As FileLoadException
               Throw New OperationException(Program.ErrorId.Scan_ExternalFixableError, "Beim Scannen ist der folgende Fehler aufgetreten: " & ex.Message)
           Finally
               ' This runs on every exit path, including the early Return Nothing, so a running
               ' wait dialog is aborted; Join lets it end (and Mono print the abort) before the
               ' status line is written.
               If t.IsAlive Then t.Abort() : t.Join()
               If ff IsNot Nothing Then ff.Dispose()
           End Try
           ' Reached only when all checks passed, so a returned path names an existing non-empty
           ' file.
           Return tmpFile
       End Function

       ''' <summary>
       ''' Counts devices whose Type contains "scanner" case-insensitively; a null collection, or
       ''' one holding only a device typed "Digital Still Camera", gives False.
       ''' </summary>
       Private Shared Function HasScanners(ByVal wiaDevs As WIALib.Collection) As Boolean
           If wiaDevs Is Nothing Then Return False
           Dim hasScannerIndex As Integer = 0
           For Each wiaDev As Object In wiaDevs
               Dim wiaDevInfo As DeviceInfo = wiaDev
               If CType(wiaDevInfo, WIALib.IWiaDeviceInfo).Type.ToLower.Contains("scanner") Then hasScannerIndex += 1
           Next
           Return (hasScannerIndex > 0)
       End Function
   End Class
