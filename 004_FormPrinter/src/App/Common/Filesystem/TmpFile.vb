Imports FormPrinter.App.Common.Filesystem.TmpFileManager

Namespace App.Common.Filesystem

    ''' <summary>
    ''' Liefert Zugriff auf die TmpDatei.
    ''' Achtung: Diese Klasse sollte nur genau einmal instanziert werden!
    ''' Zugriff sollte synchronisiert werden!
    ''' </summary>
    ''' <remarks>Es ist sicherzustellen, dass nur eine einzige Instanz läuft (Singleinstance Programming!).</remarks>
    Public Class TmpFile : Implements IDisposable

#Region "Fields"

        ''' <summary>
        ''' Dateipfad zur TmpDatei
        ''' </summary>
        Private ReadOnly TmpFilePath As String

        Private disposedValue As Boolean
        Private Shared HasInstanced As Boolean = False

#End Region

#Region "Constructor"

        ''' <exception cref="System.Exception">Diese Expception wird ausgelöst, wenn die Klasse mehrfach instanziert wurde.</exception>
        Public Sub New()
            ' The state file sits next to the executable, so every running copy of the program
            ' shares this one file.
            TmpFilePath = Global.FormPrinter.My.Application.Info.DirectoryPath & "/FormPrinter.tmp"

            If HasInstanced Then Throw New Exception("Die TmpFile-Klasse darf nur einmal instanziert werden")

            DeleteFileIfSingleInstance()
            HasInstanced = True
        End Sub

#End Region

        ''' <summary>
        ''' Liefert Zugriff auf die TMP-Datei.
        ''' </summary>
        ''' <value>Der xml-Inhalt der TMP-Datei oder ein Standard-Inhalt, falls die Datei nicht existieren sollte.</value>
        ''' <returns>Der xml-Inhalt der TMP-Datei</returns>
        Public Property TmpFileContent() As XElement
            Get
                ' A missing or unreadable file reads as this default, with a count of 0.
                Dim defaultContent = <FormPrinter_TMP>
                                         <NewFormularFileCount>0</NewFormularFileCount>
                                     </FormPrinter_TMP>

                Try
                    If IO.File.Exists(TmpFilePath) Then
                        Return XElement.Parse(Global.FormPrinter.My.Computer.FileSystem.ReadAllText(TmpFilePath))
                    End If
                Catch ex As Exception
                    ' A read or parse error is treated like a missing file, so a corrupt file
                    ' reads as fresh state.
                    Return defaultContent
                End Try

                Return defaultContent
            End Get
            Set(ByVal value As XElement)
                Try
                    ' This overwrites the whole file. Write errors are swallowed, and the old
                    ' content stays.
                    Global.FormPrinter.My.Computer.FileSystem.WriteAllText(TmpFilePath, value.ToString(), False)
                Catch ex As Exception
                End Try
            End Set
        End Property

#Region "Thread Safe"

        ''' <summary>
        ''' sichere Rückgabe an den Aufrufer (Methode ist threadsicher).
        ''' (Handelt es sich um das erste aktive FORMPRINTER-Programm, wird true zurückgegeben)
        ''' (ACHTUNG: Diese Funktioniert nicht für Aufrufe aus einer Nicht-Hauptanwendung heraus!)
        ''' </summary>
        ''' <returns>true => siehe Summary; false => kein Selfdevice!</returns>
        Private Shared ReadOnly Property IsSingleProgrammInstance() As Boolean
            Get
                Dim CountOfMyAppInstance = 0

                ' A process matches on its process name compared with the application title. The
                ' current process counts too.
                Dim allProcesses = Process.GetProcesses
                Try
                For Each p As Process In allProcesses
                    ' A process that ends while the list is read has no name any more and is not counted (as in Context).
                    Dim name As String
                    Try
                        name = p.ProcessName
                    Catch ex As InvalidOperationException
                        Continue For
                    End Try

                    If name = Global.FormPrinter.My.Application.Info.Title Then
                        If CountOfMyAppInstance < 1 Then
                            CountOfMyAppInstance += 1
                        Else
                            ' A second match means another copy is running. For example, two
                            ' copies give False, and the file is kept for both.
                            Return False
                        End If
                    End If

                Next
                Finally
                    For Each p As Process In allProcesses
                        p.Dispose()
                    Next
                End Try

                Return True
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Wenn es nur eine Programminstanz gibt, wird die Tmp-Datei gelöscht!
        ''' </summary>
        ''' <remarks>Der Löschversuch muss gut überlegt sein! Wurde die Prüfung "IsSingleProgrammInstance" richtig durchgeführt. 
        ''' Dies sollte nur der Fall, wenn diese Methode aus der aktiven Hauptanwendung heraus aufgerufen wird.</remarks>
        Private Sub DeleteFileIfSingleInstance()
            If IsSingleProgrammInstance Then
                ' File.Delete does not throw when the file is absent. It does throw if the file is
                ' locked.
                IO.File.Delete(TmpFilePath)
            End If
        End Sub

#Region "IDisposable Support"
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then

                If disposing Then
                    ' Clearing the shared flag allows a later instance.
                    HasInstanced = False

                    ' On dispose, the file is deleted only if no other copy still needs it.
                    DeleteFileIfSingleInstance()
                End If
            End If
            ' This is set on every call, so repeated Dispose calls do nothing.
            Me.disposedValue = True
        End Sub

        ' Visual Basic fügt diesen Code hinzu, um das Dispose-Muster richtig zu implementieren.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
