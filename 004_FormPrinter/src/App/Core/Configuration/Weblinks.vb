Imports System.Configuration

Namespace App.Core.Configuration
    ''' <summary>
    ''' Addresses of the FormPrinter web pages and web services. Each one comes from the program's
    ''' settings (appSettings of FormPrinter.exe.config, key "Weblinks.&lt;Name&gt;", e.g.
    ''' "Weblinks.UrlApi"); the value given here is used when the setting is missing. The shipped
    ''' App.config points the services at the stand-ins on 127.0.0.1 (stubs/Servers).
    ''' </summary>
    Public NotInheritable Class Weblinks
        Private Sub New()
        End Sub

        ' Web services
        ''' <summary>Base of the web API, without a trailing slash (activation, advertising).</summary>
        Public Shared Property UrlApi As String = FromSettings(NameOf(UrlApi), "http://licensing.example/api")
        ''' <summary>Folder of the update lists (log_free.xml ...) and update files, with a trailing slash.</summary>
        Public Shared Property UrlUpdates As String = FromSettings(NameOf(UrlUpdates), "https://software.example/updates/")
        ''' <summary>Base of the updater download, with a trailing slash.</summary>
        Public Shared Property UrlSoftware As String = FromSettings(NameOf(UrlSoftware), "https://software.example/")
        ''' <summary>Receiver of the error reports (form field ErrorXML).</summary>
        Public Shared Property PHP_ReportError As String = FromSettings(NameOf(PHP_ReportError), "http://software.example/report/error")

        ' Web pages (opened in the browser)
        Public Shared Property UrlHome As String = FromSettings(NameOf(UrlHome), "http://software.example/")
        Public Shared Property UrlEditionen As String = FromSettings(NameOf(UrlEditionen), "http://software.example/editionen")
        Public Shared Property UrlSupport As String = FromSettings(NameOf(UrlSupport), "http://software.example/support")
        Public Shared Property UrlHilfe As String = FromSettings(NameOf(UrlHilfe), "http://software.example/hilfe")
        Public Shared Property UrlDruckproblemeBeheben As String = FromSettings(NameOf(UrlDruckproblemeBeheben), "http://software.example/hilfe/druckprobleme")
        Public Shared Property UrlDatumselementFormatierungen As String = FromSettings(NameOf(UrlDatumselementFormatierungen), "http://software.example/hilfe/datumselement")
        Public Shared Property UrlFmpxFehler As String = FromSettings(NameOf(UrlFmpxFehler), "http://software.example/hilfe/fmpx")
        Public Shared Property UrlNeuerungen351 As String = FromSettings(NameOf(UrlNeuerungen351), "http://software.example/neuerungen/3.5.1")
        Public Shared Property UrlRemoteControl As String = FromSettings(NameOf(UrlRemoteControl), "http://software.example/hilfe/remotecontrol")
        Public Shared Property UrlCorruptedFont As String = FromSettings(NameOf(UrlCorruptedFont), "http://software.example/hilfe/schriftart")
        Public Shared Property UrlCorruptedMsOfficeApi As String = FromSettings(NameOf(UrlCorruptedMsOfficeApi), "http://software.example/hilfe/office")
        Public Shared Property UrlRpcServerNotAvalable As String = FromSettings(NameOf(UrlRpcServerNotAvalable), "http://software.example/hilfe/rpc-server")
        Public Shared Property UrlPdfImportieren As String = FromSettings(NameOf(UrlPdfImportieren), "http://software.example/hilfe/pdf-import")
        Public Shared Property UrlDownloadSetups As String = FromSettings(NameOf(UrlDownloadSetups), "http://software.example/download")

        Private Shared Function FromSettings(name As String, defaultValue As String) As String
            Dim value As String = Nothing
            Try
                value = ConfigurationManager.AppSettings("Weblinks." & name)
            Catch ex As ConfigurationErrorsException
            End Try
            Return If(String.IsNullOrWhiteSpace(value), defaultValue, value)
        End Function
    End Class
End Namespace
