' Creates HttpClient instances from Settings. Each client gets a fresh handler with proxy use
' switched on. The settings' custom proxy is used unless the system default proxy is chosen. Every
' client has a twelve-second timeout.
Imports FormPrinter.App.Common.IOTools
Imports System.Net.Http
Imports FormPrinter.App.Common.Utils

Namespace App.Core.Configuration
    Public Class HttpClientFactory
        Implements IHttpClientFactory

        ReadOnly requestTimeout As TimeSpan = TimeSpan.FromSeconds(12)
        Private ReadOnly config As Settings

        Public Sub New(config As Settings)
            Me.config = config
        End Sub

        Public Function CreateHttpClient() As HttpClient Implements IHttpClientFactory.CreateHttpClient
            Dim clientHandler As HttpClientHandler = New HttpClientHandler()
            ' When UseDefaultProxy is set, requests go through the system default
            ' proxy. Otherwise CustomProxy is applied.
            clientHandler.UseProxy = True
            If Not config.UseDefaultProxy Then clientHandler.Proxy = config.CustomProxy

            ' The client takes ownership of the handler, so disposing the client also disposes the
            ' handler.
            Dim client As HttpClient = New HttpClient(clientHandler)
            client.Timeout = requestTimeout

            Return client
        End Function
    End Class
End Namespace
