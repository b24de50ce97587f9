' Runs one TWAIN scan from start to finish and returns the path of the image file it produced.
' ExecuteScan calls the steps in a fixed order: open the source manager, choose a source, open it,
' enable it with the driver's dialog, poll until the session leaves the transfer states, then
' check the result. The transfer handlers pass their results through fields: HandleTransferReady
' reserves a temp file, and HandleDataTransferred fills that file or records a driver-written
' file, sets triedTransfer and stores any error in transferError. GetImagePath turns that state
' into a path or an OperationException. Dispose steps the session back down to state 2 and deletes
' a temp file that was never marked valid.
Imports NTwain
Imports NTwain.Data, NTwain.Values
Imports WIALib
Imports CommonWin32

Public Class NTwain_0_8
    Implements IDisposable

    Private appVer As Object
    Private twain As NTwain.TwainSession
    Private appId As TWIdentity
    ''' <summary>
    ''' Reset before each enable and set once DataTransferred fires; if it is still False when
    ''' GetImagePath runs, the user closed the dialog without scanning and the result is Scan_Abort.
    ''' </summary>
    Private triedTransfer As Boolean
    ''' <summary>
    ''' Holds the temp file from TransferReady, or the driver's own file for native transfers; it is
    ''' set to Nothing when saving an in-memory image fails.
    ''' </summary>
    Private scannedImagePath As String
    Private msgLoopForm As FocusForm
    Private hwnd As System.Runtime.InteropServices.HandleRef
    ''' <summary>
    ''' Error caught inside a transfer handler; GetImagePath rethrows it so the caller of
    ''' ExecuteScan receives it.
    ''' </summary>
    Private transferError As OperationException
    ''' <summary>
    ''' Set only once GetImagePath has checked the file; while it is False, RemoveInvalidTmpFile
    ''' deletes scannedImagePath.
    ''' </summary>
    Private scannedImageValid As Boolean

    ''' <summary>
    ''' Führt den Scan-Vorgang aus, zeigt dem Nutzer einen Scan-Dialog und zeigt den Fortschritt an
    ''' </summary>
    ''' <returns>Der Pfad der erzeugten Datei oder Nothing falls der Scan abgebrochen wurde</returns>
    Public Function ExecuteScan() As String
        ' Each step throws OperationException on failure, so a later step runs only after the
        ' earlier ones have succeeded.
        Call Program.LogAction("Open Manager")
        OpenManager()
        Call Program.LogAction("Select Scanner")
        Dim scanner = SelectScanner()
        Call Program.LogAction("Open Scanner")
        OpenScanner(scanner)
        Call Program.LogAction("Start Aquire Image")
        StartAquireImage()
        Call Program.LogAction("Wait for Aquire Image Finished")
        WaitUntilAquireImageFinished()
        Call Program.LogAction("Hide MsgLoopForm")
        msgLoopForm.Hide()
        Call Program.LogAction("Aquired Image")
        Return GetImagePath()
    End Function

    ''' <summary>
    ''' Öffnet den Manager
    ''' </summary>
    Private Sub OpenManager()
        ' State 3 or higher means the manager is already open, so a second ExecuteScan reuses it.
        If twain.State >= 3 Then Exit Sub
        Dim ret = twain.OpenManager(hwnd)
        ' Fails if the call returns a nonzero code or if the session does not actually reach state
        ' 3.
        If ret <> 0 Or twain.State < 3 Then
            Throw New OperationException(Program.ErrorId.Scan_InternalOperationError_NoGui, "Der Manager konnte nicht geöffnet werden; ReturnCode " & ret.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Zeigt dem Nutzer eine Auswahl aller Scanner
    ''' </summary>
    ''' <returns> Null wenn der Vorgang abgebrochen wurde, ein Scanner wenn ausgewählt</returns>
    Private Function SelectScanner() As TWIdentity
        ' Keeps sources whose DataGroup has the Image bit; the bitwise And is nonzero, and so
        ' True, only when that bit is set.
        Dim scanners = twain.GetSources.Where(Function(elem) elem.DataGroup And DataGroups.Image).ToList
        ' Sources whose product name starts with "wia", ignoring case; the length check keeps
        ' Substring from throwing on names shorter than 3 characters.
        Dim wiaScanners = scanners.Where(Function(elem) elem.ProductName.Length >= 3 AndAlso elem.ProductName.Substring(0, 3).ToLower = "wia").ToList
        ' WIA sources are dropped only when at least one other source remains: 3 sources with 1
        ' WIA leave 2, while 2 sources that are both WIA are both kept.
        If wiaScanners.Count < scanners.Count Then scanners = scanners.Except(wiaScanners).ToList
        ' No source throws; exactly one is used without a dialog; otherwise the user picks one,
        ' and anything but OK throws Scan_Abort.
        If scanners.Count = 0 Then
            Throw New OperationException(Program.ErrorId.Scan_NoScannerFound)
        ElseIf scanners.Count = 1 Then
            Return scanners.First
        Else
            Using selectForm As New SelectSource(scanners)
                If selectForm.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Throw New OperationException(Program.ErrorId.Scan_Abort)
                Else
                    Return selectForm.selectedSource
                End If
            End Using
        End If
    End Function

    ''' <summary>
    ''' Aktiviert einen Scanner
    ''' </summary>
    Private Sub OpenScanner(ByVal scanner As TWIdentity)
        ' Closes a source left open by an earlier scan so the session is back in state 3 before
        ' OpenSource.
        If twain.SourceId IsNot Nothing Then twain.CloseSource()
        Dim f = twain.OpenSource(scanner)
        If f <> 0 Then
            Throw New OperationException(Program.ErrorId.Scan_ExternalHandledFixableError, "Der TWAIN-Scanner konnte nicht aktiviert werden; ReturnCode " & f.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Scannt ein Bild
    ''' </summary>
    Private Sub StartAquireImage()

        ' This will show the UI
        ' any attempts at transfer in this state will be fatal to the source
        If twain.State <> 4 Then Throw New OperationException(Program.ErrorId.Scan_InternalOperationError, "Für AquireImage muss Twain im Zustand 4 sein")
        ' Cleared so a flag left over from a previous scan cannot hide an abort.
        triedTransfer = False
        twain.CapSetBorderDetection(False)
        ' Setting TopMost on and then off brings the form to the front without leaving it always
        ' on top.
        msgLoopForm.TopMost = True
        msgLoopForm.TopMost = False
        Dim hwnd As System.Runtime.InteropServices.HandleRef = Me.hwnd
        Dim result As ReturnCode = twain.EnableSource(SourceEnableMode.ShowUI, False, hwnd)
        ' Cancel is reported as a user abort; any other code that is not Success becomes a fixable
        ' error that includes the code.
        If result = ReturnCode.Cancel Then
            Throw New OperationException(Program.ErrorId.Scan_Abort)
        ElseIf result <> ReturnCode.Success Then
            Throw New OperationException(Program.ErrorId.Scan_ExternalHandledFixableError, "Der TWAIN-Scan konnte nicht ausgeführt werden; ReturnCode " & result.ToString)
        End If

        ' the transfer will occur within this method and event order of sequence is as follows:
        ' 1. TransferReady
        ' 2. DataTransferred
        ' 3. TransferDone

    End Sub

    ''' <summary>
    ''' Bereitet die Datei vor auf die das Bild geschrieben werden soll
    ''' </summary>
    Private Sub HandleTransferReady(ByVal e As NTwain.TransferReadyEventArgs)
        ' GetTempFileName creates an empty file, so the file exists for the existence check during
        ' the transfer, and a length of 0 later shows that nothing was written to it.
        scannedImageValid = False
        scannedImagePath = IO.Path.GetTempFileName()
        e.OutputFile = scannedImagePath

    End Sub

    ''' <summary>
    ''' Kopiert die in der Datei abgespeicherten Bilddaten in ein Bild
    ''' </summary>
    Private Sub HandleDataTransferred(ByVal e As NTwain.DataTransferredEventArgs)
        ' Set before checking the data, so an empty transfer shows up as a save error rather than
        ' an abort.
        triedTransfer = True
        If e.Data <> IntPtr.Zero Then
            ' We got back an in-memory transfer
            Try
                Program.LogAction("Fetch Image from Memory")
                Using img As System.Drawing.Image = e.Data.GetDrawingBitmap
                    ' The temp file reserved in TransferReady must still exist; if it does not,
                    ' the error is recorded instead of writing a new file.
                    If Not IO.File.Exists(scannedImagePath) Then
                        transferError = New OperationException(Program.ErrorId.Scan_ImageSaveError, "Der erstellte temporäre Pfad existierte nicht.")
                    Else
                        ' Writes PNG data over the empty temp file.
                        img.Save(scannedImagePath, System.Drawing.Imaging.ImageFormat.Png)
                    End If
                End Using

            Catch ex As Exception
                ' On any failure the partial file is deleted, with errors from the delete ignored,
                ' and the path is cleared so cleanup does not try again; the error message and
                ' exception type are kept in transferError.
                Try
                    IO.File.Delete(scannedImagePath)
                Catch ex2 As Exception
                Finally
                    scannedImagePath = Nothing
                End Try
                transferError = New OperationException(Program.ErrorId.Scan_InternalOperationError, String.Format("{0} ({1})", ex.Message, ex.GetType.ToString, ex))
            End Try
        ElseIf Not String.IsNullOrEmpty(e.FilePath) Then
            ' We got back a native file transfer
            ' Nothing else is needed here since the file already exists on disk
            Program.LogAction("Fetch Image from File")
            ' Replaces the reserved temp path with the file the driver wrote.
            scannedImagePath = e.FilePath
        Else
            ' Here the path is still the empty temp file, so GetImagePath fails on the zero-length
            ' check.
            Program.LogAction("Could not fetch Image!")
        End If

        ' only a single page is transferred
    End Sub

    ''' <summary>
    ''' Polls every 200 ms while the state is above 4, meaning the source is enabled or
    ''' transferring. DoEvents pumps messages so the driver dialog and the transfer events can run
    ''' on this thread. The limit only throttles logging to once every 20 polls (4000 ms), so there
    ''' is no overall timeout.
    ''' </summary>
    Private Sub WaitUntilAquireImageFinished()
        Dim limit As Integer = 4000
        Do While twain.State > 4
            System.Threading.Thread.Sleep(200)
            limit -= 200
            If limit <= 0 Then
                Program.LogAction("Wait for Image aquired...")
                limit = 4000
            End If
            Application.DoEvents()
        Loop

    End Sub

    Private Function GetImagePath() As String
        ' An error from a handler takes precedence over the checks on the file.
        If transferError IsNot Nothing Then Throw transferError
        If triedTransfer Then
            Try
                ' Three checks in order: no path (after a failed save), missing file, then a
                ' zero-length file (the reserved temp file was never written).
                If String.IsNullOrEmpty(scannedImagePath) Then Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Das gescannte Bild konnte nicht gespeichert werden")
                If Not IO.File.Exists(scannedImagePath) Then Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Der Pfad der gescannten Datei existiert nicht")
                If (New IO.FileInfo(scannedImagePath)).Length = 0 Then Throw New OperationException(Program.ErrorId.Scan_ImageSaveError, "Das Bild wurde nicht im der dafür reservierten Datei abgespeichert")
                ' Keeps RemoveInvalidTmpFile from deleting the file that is returned.
                scannedImageValid = True
                Return scannedImagePath
            Catch ex As Exception
                ' OperationExceptions pass through unchanged; other errors, such as IO errors from
                ' FileInfo, are wrapped in a generic access error.
                If TypeOf ex Is OperationException Then Throw
                Throw New OperationException(Program.ErrorId.Scan_InternalOperationError, "auf das gescannte Bild konnte nicht zugegriffen werden")
            End Try
        Else
            Throw New OperationException(Program.ErrorId.Scan_Abort)
        End If
    End Function

    Private Sub CleanupTwain()
        Application.RemoveMessageFilter(twain)
        ' Steps down in order: close the source from state 4, close the manager from state 3;
        ' anything still higher, such as a source left enabled in state 5, is forced down to 2.
        If twain.State = 4 Then twain.CloseSource()
        If twain.State = 3 Then twain.CloseManager()
        If twain.State > 2 Then twain.ForceStepDown(2)
        RemoveInvalidTmpFile()
    End Sub

    Private Sub RemoveInvalidTmpFile()
        Try
            ' Deletes only a file that was never validated, and ignores failures so that cleanup
            ' always completes.
            If scannedImagePath IsNot Nothing AndAlso Not scannedImageValid Then IO.File.Delete(scannedImagePath)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' CleanupTwain runs for both values of disposing; the form is disposed only when disposing is
    ''' True.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.CleanupTwain()
            If disposing Then
                Me.hwnd = Nothing
                Me.msgLoopForm.Dispose()
            End If
        End If
        ' Set after cleanup, so a later call does nothing.
        Me.disposedValue = True
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' So ermitteln Sie überflüssige Aufrufe

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
