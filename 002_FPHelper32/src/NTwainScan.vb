' Runs one TWAIN image acquisition through NTwain. It opens the data source manager and picks an
' image-capable source, asking the user only when there are several. It prefers file transfer over
' native transfer, enables the source with its own UI, then pumps Windows messages until the
' session leaves the enabled states or a transfer error is stored. The TransferReady and
' DataTransferred handlers fill shared fields (image paths, triedTransfer, transferError), which
' GetImagePaths checks before returning the paths. Dispose steps the session back down and deletes
' temp files unless the images passed validation.
Imports NTwain
Imports NTwain.Data

Public Class NTwainScan
    Implements IDisposable
    Private twain As TwainSession
    ''' <summary>
    ''' Typed as Object, so the ProductMajorPart and ProductMinorPart accesses below are late-bound;
    ''' the entry assembly's file version supplies the major.minor of the application identity.
    ''' </summary>
    Private appVer As Object = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetEntryAssembly.Location)
    Private appId As TWIdentity = TWIdentity.Create(DataGroups.Image, New Version(appVer.ProductMajorPart, appVer.ProductMinorPart), "FormPrinter", "FormPrinter", "FormPrinter", "Ermoeglicht das Bedrucken von Formularen aller Art.")

    ''' <summary>
    ''' Reset before enabling the source and set by every DataTransferred event; if it is still
    ''' False when waiting ends, GetImagePaths reports the scan as aborted.
    ''' </summary>
    Private triedTransfer As Boolean = False
    ''' <summary>
    ''' Receives paths from both file and native transfers; it is what ExecuteScan returns, and
    ''' cleanup deletes these files when scannedImagesValid is False.
    ''' </summary>
    Private scannedImagePathColl As New List(Of String)
    ''' <summary>
    ''' Set only by the native-transfer handler; it ends the wait loop early and is rethrown by
    ''' GetImagePaths.
    ''' </summary>
    Private transferError As OperationException = Nothing
    ''' <summary>
    ''' True only after GetImagePaths has checked every path; it decides whether cleanup keeps or
    ''' deletes the files.
    ''' </summary>
    Private scannedImagesValid As Boolean = False
    ''' <summary>
    ''' Target files created for file-transfer setup; cleanup deletes each one unless the images are
    ''' valid and the file is also among the returned paths.
    ''' </summary>
    Private setupTmpFileColl As New List(Of String)

    Public Sub New(ByVal useDms As Boolean)
        twain = New TwainSession(appId)
        ' PlatformInfo.Current is process-wide, so this choice of data source manager affects
        ' every session; it takes effect before ExecuteScan opens the manager.
        PlatformInfo.Current.PreferNewDSM = useDms
        AddHandler twain.TransferReady, Sub(sender, e) HandleTransferReady(e)
        AddHandler twain.DataTransferred, Sub(s, e) HandleDataTransferred(e)
    End Sub

    ''' <summary>
    ''' Each step throws OperationException on failure, and later steps rely on the state earlier
    ''' ones reach. The caller must still Dispose, even after an exception, to close the session and
    ''' remove temp files.
    ''' </summary>
    Public Function ExecuteScan() As IEnumerable(Of String)
        LogAction("Open Manager")
        OpenManager()
        LogAction("Select Scanner")
        Dim scanner As DataSource = SelectScanner()
        LogAction($"Open Scanner using Protocol-Version {scanner.ProtocolVersion}")
        OpenScanner(scanner)
        LogAction("SetTransferMode")
        SetTransferMode(scanner)
        LogAction("Start Aquire Image")
        StartAcquireImage(scanner)
        LogAction("Wait for Aquire Image Finished")
        WaitUntilAcquireImageFinished()
        LogAction("Aquired Image")
        Return GetImagePaths()
    End Function

    Private Sub OpenManager()
        'Open Twain Manager unless it was already open (this can happen during the Aquire Image Transfer)
        If twain.State < 3 Then
            Dim manStatus As ReturnCode = twain.Open()
            If manStatus <> ReturnCode.Success Or twain.State < 3 Then
                Throw New OperationException(Program.ErrorId.Scan_InternalOperationError_NoGui, $"Der Manager konnte nicht geöffnet werden; ReturnCode {manStatus.ToString()}")
            End If
        End If
    End Sub

    Private Function SelectScanner() As DataSource
        Dim allScanners As IEnumerable(Of DataSource) = twain.GetSources()
        ' Keeps a source when the Image bit is set in its DataGroup flags; for example,
        ' Control|Image (3) And Image (2) gives 2, so that source stays.
        Dim devices As IList(Of DataSource) = allScanners.Where(Function(elem) (elem.DataGroup And DataGroups.Image) <> 0).ToList

        ' Zero sources throws NoScannerFound, exactly one is taken without a dialog, and several
        ' show SelectSource, where any result other than OK becomes Scan_Abort.
        If devices.Count = 0 Then
            Throw New OperationException(Program.ErrorId.Scan_NoScannerFound)
        ElseIf devices.Count = 1 Then
            'einzigen scanner als ausgewählt setzen
            Return devices.First
        Else
            'spezifizierter scanner wird vom benutzer abgefragt welcher es sein soll
            Using selectForm As New SelectSource(devices)
                If selectForm.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    Throw New OperationException(Program.ErrorId.Scan_Abort)
                Else
                    Return selectForm.selectedSource
                End If
            End Using
        End If
    End Function

    Private Sub OpenScanner(scanner As DataSource)
        'falls ein Gerät offen ist, dieses erstmal schliessen
        If twain.CurrentSource IsNot Nothing Then twain.CurrentSource.Close()
        Dim dataStatus = scanner.Open()
        If dataStatus <> ReturnCode.Success Then
            Throw New OperationException(Program.ErrorId.Scan_ExternalHandledFixableError, $"Der TWAIN-Scanner konnte nicht aktiviert werden; ReturnCode {dataStatus.ToString()}")
        End If
    End Sub

    Private Shared Sub SetTransferMode(ByVal scanner As DataSource)
        ' unwantedCaps ends up holding the mechanism actually requested: File when the source
        ' offers it, otherwise Native.
        Dim availableCaps As IEnumerable(Of XferMech) = scanner.Capabilities.ICapXferMech.GetValues()
        Dim unwantedCaps As XferMech = XferMech.Native
        If availableCaps.Contains(XferMech.File) Then unwantedCaps = XferMech.File
        Dim resultCode As ReturnCode = scanner.Capabilities.ICapXferMech.SetValue(unwantedCaps)
        Dim xferCurrentMode As XferMech = scanner.Capabilities.ICapXferMech.GetCurrent
        ' A failure here is only logged; acquisition goes on in whatever mode is current, and
        ' HandleDataTransferred handles both File and Native.
        If resultCode <> ReturnCode.Success Or xferCurrentMode <> unwantedCaps Then
            LogAction($"Failed to set Transfermode to {unwantedCaps}. ResultCode: {resultCode}, CurrentTransferMode: {xferCurrentMode}")
        Else
            LogAction($"Transfermode {xferCurrentMode} will be used.")
        End If
    End Sub

    Private Sub StartAcquireImage(ByVal scanner As DataSource)
        'check if manager is available...
        If twain.State <> 4 Then
            Throw New OperationException(Program.ErrorId.Scan_InternalOperationError, "Für AquireImage muss Twain im Zustand 4 sein")
        End If
        ' Keeps a transfer from an earlier run from counting as a result of this one.
        triedTransfer = False 'invalidated wert für DataTransferred event setzen
        scanner.Capabilities.ICapAutomaticBorderDetection.SetValue(BoolType.False)
        ' The source shows its own UI; Cancel maps to Scan_Abort and any other non-success result
        ' to a fixable external error. Images then arrive through the event handlers while the
        ' wait loop pumps messages.
        Dim scanStatus As ReturnCode = scanner.Enable(SourceEnableMode.ShowUI, False, Nothing)
        If scanStatus = ReturnCode.Cancel Then
            Throw New OperationException(Program.ErrorId.Scan_Abort)
        ElseIf scanStatus <> ReturnCode.Success Then
            Throw New OperationException(Program.ErrorId.Scan_ExternalHandledFixableError, $"Der TWAIN-Scan konnte nicht ausgeführt werden; ReturnCode {scanStatus.ToString()}")
        End If
    End Sub

    ''' <summary>
    ''' In file mode, picks the first format the source offers in the order PNG, TIFF, BMP, JFIF (a
    ''' source offering Tiff and Jfif gets Tiff) and points the transfer at a fresh temp file. When
    ''' none matches, no file setup is sent.
    ''' </summary>
    Private Sub HandleTransferReady(e As TransferReadyEventArgs)
        'dieser code wird auch auserhalb des MainThreads ausgeführt, desshalb keine Forms Funktion benutzen
        LogAction("Begin HandleTransferReady")
        ' Any new transfer makes earlier validation void, so cleanup will delete unless
        ' GetImagePaths validates again.
        scannedImagesValid = False
        Dim formatsToUse As FileFormat()
        Dim bestFormat As FileFormat
        Dim src = twain.CurrentSource
        Dim xferMode = src.Capabilities.ICapXferMech.GetCurrent()
        If xferMode = XferMech.File Then
            formatsToUse = src.Capabilities.ICapImageFileFormat.GetValues().ToArray()
            Dim settingFileFormatSuccessful As Boolean = True
            If formatsToUse.Contains(FileFormat.Png) Then
                bestFormat = FileFormat.Png
            ElseIf formatsToUse.Contains(FileFormat.Tiff) Then
                bestFormat = FileFormat.Tiff
            ElseIf formatsToUse.Contains(FileFormat.Bmp) Then
                bestFormat = FileFormat.Bmp
            ElseIf formatsToUse.Contains(FileFormat.Jfif) Then
                bestFormat = FileFormat.Jfif
            Else
                LogAction($"DateiTranfer bietet keine vom FormPrinter unterstützte Format an. Angebotene Formate: {String.Join(", ", formatsToUse)}")
                settingFileFormatSuccessful = False
            End If
            If settingFileFormatSuccessful = True Then
                ' GetTempFileName creates an empty file. If the source never writes into it, the
                ' zero-length check in GetImagePaths rejects it.
                Dim setupTmpFile As String = System.IO.Path.GetTempFileName()
                setupTmpFileColl.Add(setupTmpFile)
                Dim setupXfer As New TWSetupFileXfer() With {
                    .Format = bestFormat,
                    .FileName = setupTmpFile
                }
                Dim setFileError As ReturnCode = src.DGControl.SetupFileXfer.Set(setupXfer)
                ' A failed setup is only logged; the transfer still proceeds.
                If setFileError <> ReturnCode.Success Then LogAction($"DateiTranfer WantFormat konnte nicht gesetzt werden - ReturnCode: {setFileError}")
            End If
        End If
        LogAction("End HandleTransferReady")
    End Sub

    Private Sub HandleDataTransferred(e As DataTransferredEventArgs)
        ' Marks the scan as attempted even when saving the image fails afterwards.
        triedTransfer = True
        LogAction("Save Path did not exists")
        Select Case e.TransferType
            Case XferMech.File
                LogAction("Fetch Image from File")
                ' The path comes from the event; a setup file survives cleanup only if this
                ' reported path matches it, ignoring case.
                scannedImagePathColl.Add(e.FileDataPath)
            Case XferMech.Native
                LogAction("Fetch Image Native")
                Try
                    ' The native image is decoded with System.Drawing and saved again as PNG to a
                    ' new temp file, so the caller always gets file paths.
                    Using imageStr As System.IO.Stream = e.GetNativeImageStream()
                        If imageStr IsNot Nothing Then
                            Using nativeImage As Image = Image.FromStream(imageStr)
                                LogAction("Image loaded")
                                Dim savePath As String = System.IO.Path.GetTempFileName()
                                nativeImage.Save(savePath, System.Drawing.Imaging.ImageFormat.Png)
                                LogAction("Image saved")
                                scannedImagePathColl.Add(savePath)
                            End Using
                        Else
                            ' No path is added; if no other transfer succeeds, triedTransfer is
                            ' True with an empty list, and GetImagePaths returns that empty list
                            ' as valid.
                            LogAction($"Error: GetNativeImageStream returns Empty Stream")
                        End If
                    End Using
                Catch ex As Exception
                    ' The exception is stored rather than thrown out of the event handler; the
                    ' wait loop stops on it and GetImagePaths rethrows it.
                    transferError = New OperationException(Program.ErrorId.Scan_InternalOperationError, $"{ex.Message} ({ex.GetType().ToString})", ex)
                End Try
            Case Else
                ' Any other mechanism, such as memory transfer, is only logged and yields no path.
                Dim transferModi As IEnumerable(Of XferMech) = twain.CurrentSource.Capabilities.ICapXferMech.GetValues()
                LogAction($"Could not fetch Image! TransferType: {e.TransferType}, SupportedTransferTypes: {String.Join(", ", transferModi)}")
        End Select
    End Sub

    ''' <summary>
    ''' States above 4 mean the source is enabled or transferring. There is no timeout. Each pass
    ''' sleeps 200 ms and calls DoEvents so TWAIN messages, and with them the transfer events, get
    ''' processed. The counter starts at 4000 and drops by 200 per pass, so a progress line is
    ''' logged every 20 passes.
    ''' </summary>
    Private Sub WaitUntilAcquireImageFinished()
        Dim secondsTillInfo As Integer = 4000
        While twain.State > 4 AndAlso transferError Is Nothing
            Threading.Thread.Sleep(200)
            secondsTillInfo -= 200
            If secondsTillInfo <= 0 Then
                LogAction($"Wait for Image aquired (State: {twain.State})...")
                secondsTillInfo = 4000
            End If
            Windows.Forms.Application.DoEvents()
        End While

        If transferError IsNot Nothing Then
            LogAction($"Abort waiting image aquired due transferError: ""{transferError.Message}""")
        End If
    End Sub

    ''' <summary>
    ''' A stored transfer error wins first, then a missing transfer means abort. Otherwise every
    ''' path must be non-empty, exist and have non-zero length. Other exceptions during the checks,
    ''' such as IO errors, are wrapped as an internal error, while OperationExceptions pass through
    ''' unchanged.
    ''' </summary>
    Private Function GetImagePaths() As IEnumerable(Of String)
        LogAction($"{scannedImagePathColl.Count} Image(s) retrived. Validating Files...")
        If transferError IsNot Nothing Then
            Throw transferError
        ElseIf triedTransfer Then
            Try
                For Each imagPath In scannedImagePathColl
                    If String.IsNullOrEmpty(imagPath) Then Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Das gescannte Bild konnte nicht gespeichert werden")
                    If Not System.IO.File.Exists(imagPath) Then Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Der Pfad der gescannten Datei existiert nicht")
                    If New System.IO.FileInfo(imagPath).Length = 0 Then Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Das Bild wurde nicht im der dafür reservierten Datei abgespeichert")
                Next
                ' From here on cleanup keeps the returned files, and only setup files not among
                ' them are deleted.
                scannedImagesValid = True
                Return scannedImagePathColl
            Catch ex As Exception
                If TypeOf ex Is OperationException Then Throw
                Throw New OperationException(Program.ErrorId.Scan_InternalOperationError, "auf das gescannte Bild konnte nicht zugegriffen werden")
            End Try
        Else
            Throw New OperationException(Program.ErrorId.Scan_Abort)
        End If
    End Function

    ''' <summary>
    ''' Steps down in order: state 4 closes the source, which leads to 3; state 3 closes the
    ''' manager, which leads to 2. ForceStepDown covers any state still above 2, such as a source
    ''' left enabled. Temp files are handled afterwards.
    ''' </summary>
    Private Sub CleanupTwain()
        If twain.State = 4 Then twain.CurrentSource.Close()
        If twain.State = 3 Then twain.Close()
        If twain.State > 2 Then twain.ForceStepDown(2)
        RemoveInvalidTmpFiles()
    End Sub

    ''' <summary>
    ''' Any failure while deleting is ignored.
    ''' </summary>
    Private Sub RemoveInvalidTmpFiles()
        Try
            For Each tmpFile As String In scannedImagePathColl
                If tmpFile IsNot Nothing AndAlso Not scannedImagesValid Then
                    System.IO.File.Delete(tmpFile)
                End If
            Next
            For Each setupFile As String In setupTmpFileColl
                If Not scannedImagesValid OrElse Not scannedImagePathColl.Contains(setupFile, StringComparer.OrdinalIgnoreCase) Then
                    System.IO.File.Delete(setupFile)
                End If
            Next
        Catch ex As Exception
            'dateien konnten nicht gelöscht werden, ist nicht weiter tragisch
        End Try
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.

    ''' <summary>
    ''' CleanupTwain runs on the first call whatever disposing is, and disposedValue makes later
    ''' calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            CleanupTwain()
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(disposing As Boolean) weiter oben ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region
End Class
