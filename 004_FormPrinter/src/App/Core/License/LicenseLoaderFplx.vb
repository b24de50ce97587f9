' Loads an FPLX license file from the configured path. The file is read as XML, decrypted, and
' handed to the first registered FPLX sub-loader that declares it can read the decrypted content.
' If the file is absent, the result is Nothing. If the file exists but no sub-loader accepts it,
' an InvalidLicenseFileException is thrown. Other failures are logged with file-lock diagnostics
' and then rethrown.
Imports System.IO
Imports System.Xml.Linq
Imports log4net
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Common.License

Namespace App.Core.License
    Public Class LicenseLoaderFplx
        Implements ILicenseLoader

        Private Shared ReadOnly logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "license")
        Private ReadOnly _fplxLicenseLoaders As IEnumerable(Of IFplxLicenseLoader)
        Private ReadOnly _licensePath As String

        Public Sub New(fplxLicenseLoaders As IEnumerable(Of IFplxLicenseLoader),
                       configuration As LicenseModulConfiguration)
            _fplxLicenseLoaders = fplxLicenseLoaders
            _licensePath = configuration.FplxLicensePath
        End Sub

        ''' <summary>
        ''' Leaves the loader list and the path unset. It is only usable by subclasses that override
        ''' the members relying on them.
        ''' </summary>
        Protected Sub New()
        End Sub

        Public ReadOnly Property Order As Integer Implements ILicenseLoader.Order
            Get
                Return 50 'FplxLicenseLoader is able to get any license if fplx-file is present.
            End Get
        End Property
        Public ReadOnly Property LicensePath As String
            Get
                Return _licensePath
            End Get
        End Property

        Public Function TryLoadLicense() As ILicense Implements ILicenseLoader.TryLoadLicense
            Dim license As ILicense = Nothing

            Try
                ' A missing file is not an error here: the method falls through and returns
                ' Nothing.
                If IO.File.Exists(LicensePath) Then
                    Dim encryptedXmlData As XDocument
                    ' The stream is closed before decryption, so the license file is held open
                    ' only while the XML is parsed.
                    Using stream = IoUtils.OpenFileStreamWithMultipleAttempts(LicensePath,
                                                                              FileMode.Open,
                                                                              FileAccess.Read,
                                                                              TimeSpan.FromMilliseconds(2000))
                        encryptedXmlData = XDocument.Load(stream)
                    End Using

                    license = TryGetLicense(encryptedXmlData)

                    If license Is Nothing Then _
                        Throw New InvalidLicenseFileException("Es konnte kein Licenseloader gefunden werden, welcher die Fplx-Datei laden kann")
                End If
            Catch ex As InvalidLicenseFileException
                ' An unusable file is rethrown without the lock diagnostics below, because the
                ' file itself was read successfully.
                Throw
            Catch ex As Exception
                ' The diagnostics have their own Try. An error while checking existence or file
                ' locks is logged on its own, and the original exception is still rethrown by the
                ' outer Throw.
                Try
                    Dim licenseStillExists As Boolean = IO.File.Exists(LicensePath)
                    Dim blockingProcesses As String =
                            FileLockDiag.GetFileLockingDiagInfo(LicensePath)
                    logger.Error("FPLX-Lizenz konnte nicht geladen werden (Validierung ist noch nicht erfolgt). Lizenz noch vorhanden: " &
                                 licenseStillExists & ", Prozesse, die die Lizenz blockieren: " & blockingProcesses, ex)
                Catch exception As Exception
                    logger.Error(
                        "FPLX-Lizenz konnte nicht geladen werden und die Diagnose hat einen weiteren Fehler geworfen", exception)
                End Try
                Throw
            End Try

            Return license
        End Function

        Public Overridable Function TryGetLicense(encryptedXmlData As XDocument) As ILicense
            Dim decryptedData = FplxDecryptor.GetDecryptedContent(encryptedXmlData)
            Dim fplxLicenseLoader As IFplxLicenseLoader =
                    _fplxLicenseLoaders.FirstOrDefault(Function(x) x.CanLoadLicense(decryptedData))

            If fplxLicenseLoader Is Nothing Then Return Nothing

            Return fplxLicenseLoader.LoadLicense(decryptedData)
        End Function
    End Class
End Namespace
