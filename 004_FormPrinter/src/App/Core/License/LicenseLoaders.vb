' Provides two ILicenseLoader implementations, one building a DemoLicense and one a
' SingleUserLicense, each from a file whose path comes from LicenseModulConfiguration. Both return
' Nothing when the file does not exist, the built license when it loads, and rethrow any failure.
' They differ in logging: LicenseLoaderDemo attaches the raw XML to invalid-file exceptions and
' lists locking processes for other errors, while LicenseLoaderFpl logs nothing for an invalid
' file.
Imports FormPrinter.App.Common.License
Imports System.IO
Imports FormPrinter.App.Common
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.IOTools
Imports log4net

Namespace App.Core.License

    Public Class LicenseLoaderDemo
        Implements ILicenseLoader

        ''' <summary>
        ''' Both loaders write to the same "license" logger of the Context assembly.
        ''' </summary>
        Private Shared ReadOnly logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "license")
        Private ReadOnly licensePath As String

        Public Sub New(config As LicenseModulConfiguration)
            licensePath = config.DemoLicensePath
        End Sub

        Public ReadOnly Property Order As Integer Implements ILicenseLoader.Order
            Get
                ' Differs from LicenseLoaderFpl, which reports 100.
                Return 150
            End Get
        End Property

        Public Function TryLoadLicense() As ILicense Implements ILicenseLoader.TryLoadLicense
            Dim l As ILicense = Nothing
            Try
                If File.Exists(licensePath) Then
                    ' Opened for reading and writing with a 400 ms timespan, so a file that cannot
                    ' be opened for writing fails here and goes to the general catch.
                    Using stream = IoUtils.OpenFileStreamWithMultipleAttempts(licensePath, FileMode.Open, FileAccess.ReadWrite, TimeSpan.FromMilliseconds(400))
                        Dim data = DemoLicenseData.Load(stream)
                        l = New DemoLicense(data)
                    End Using
                End If
            Catch ex As InvalidLicenseFileException
                ' The raw XML is added to ex.Data before logging, and Throw rethrows the same
                ' exception with its stack trace.
                TryAddRawXmlContent(licensePath, ex)
                logger.Error("Lizenz konnte nicht geladen werden (Validierung ist noch nicht erfolgt)", ex)
                Throw
            Catch ex As Exception
                ' Other failures, such as the file being held by another process, are logged with
                ' the lock diagnostics for the path.
                Dim lockDiag = FileLockDiag.GetFileLockingDiagInfo(licensePath)
                logger.Error("Demo-Lizenz konnte nicht geladen werden (Validierung ist noch nicht erfolgt), Blockierende Prozesse: " & lockDiag, ex)
                Throw
            End Try
            Return l
        End Function

        Private Shared Sub TryAddRawXmlContent(licensePath As String, ex As InvalidLicenseFileException)
            Try
                Dim licencseXml As String
                ' Reads the file again on its own; any error here is stored in ex.Data instead of
                ' escaping, so the original exception is still the one thrown.
                Using reader = New StreamReader(licensePath)
                    licencseXml = reader.ReadToEnd()
                End Using
                ex.Data("Lizenz-Xml") = licencseXml
            Catch ex2 As Exception
                ex.Data("Lizenz-Xml") = "Konnte nicht ermittelt werden: " & ex2.Message
            End Try
        End Sub
    End Class

    Public Class LicenseLoaderFpl
        Implements ILicenseLoader

        Private Shared ReadOnly logger As ILog = LogManager.GetLogger(GetType(Context).Assembly, "license")
        Private ReadOnly licensePath As String
        Private ReadOnly machineIdentification As IMachineIdentificationService
        Private ReadOnly interactions As IUserInteractions

        Public Sub New(config As LicenseModulConfiguration, machineIdentification As IMachineIdentificationService, interactions As IUserInteractions)
            Me.machineIdentification = machineIdentification
            Me.interactions = interactions
            licensePath = config.FplLicensePath
        End Sub

        Public ReadOnly Property Order As Integer Implements ILicenseLoader.Order
            Get
                Return 100
            End Get
        End Property

        Public Function TryLoadLicense() As ILicense Implements ILicenseLoader.TryLoadLicense
            Dim l As SingleUserLicense = Nothing
            Try
                If File.Exists(licensePath) Then
                    ' Unlike the demo loader, this opens read-only with a 500 ms timespan.
                    Using stream = IoUtils.OpenFileStreamWithMultipleAttempts(licensePath, FileMode.Open, FileAccess.Read, TimeSpan.FromMilliseconds(500))
                        Dim data = FplLicenseData.LoadLicense(stream)
                        l = New SingleUserLicense(data, machineIdentification, interactions)
                    End Using
                End If
            Catch ex As InvalidLicenseFileException
                ' dont log exceptions caused by a manipulated license
                Throw
            Catch ex As Exception
                logger.Error("FMP-Lizenz konnte nicht geladen werden (Validierung ist noch nicht erfolgt)", ex)
                Throw
            End Try
            Return l
        End Function

    End Class
End Namespace
