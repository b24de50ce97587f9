' Fetches an advertising campaign for the current user: it builds a request URI from the license,
' the app version, usage settings and the campaigns already shown, downloads the JSON answer over
' HTTP and deserializes it into CampaignData. The constructor subscribes to the license manager's
' LicenseChanged event, and each such change is re-raised as UnderlyingDataChanged, because
' edition and demo state are inputs to the query. Dispose detaches that handler. The session
' counter is set from outside and sent with every query.
Imports System.Net.Http
Imports FormPrinter.App.Common.IOTools
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Utils
Imports FormPrinter.App.Core.Configuration
Imports FormPrinter.App.Core.Utils
Imports MoreLinq
Imports Newtonsoft.Json

Namespace App.Core.Advertising
    Public Class HtmlAdvertisingProvider
        Implements IHtmlAdvertisingProvider

        ReadOnly _webClientFactory As IHttpClientFactory
        ReadOnly _licenseManager As ILicenseManager

        Public Sub New(webClientFactory As IHttpClientFactory, licenseManager As ILicenseManager)
            Me._webClientFactory = webClientFactory
            Me._licenseManager = licenseManager

            AddHandler _licenseManager.LicenseChanged, AddressOf OnLicenseChanged
        End Sub

        ''' <summary>
        ''' Starts at 0 and is read but not written within this class; callers keep it current so
        ''' the server sees how many campaigns were shown in this session.
        ''' </summary>
        Public Property DisplayedAdvertisingsInSession As Integer = 0 Implements IHtmlAdvertisingProvider.DisplayedAdvertisingsInSession

        Private Function GetCampaignQuery(config As Settings) As Uri
            Dim license = _licenseManager.License

            Dim query = New Uri(Weblinks.UrlApi & "/advertising/get_close_campaign").AddQuery(
                "fp_version", Context.AppVersion.ToString(4)).AddQuery(
                "edition_key", license.EditionKey).AddQuery(
                "is_demo", If(license.IsDemo, "1", "0")).AddQuery(
                "performed_actions", CInt(config.PerformedActions)).AddQuery(
                "current_displayed_campaign_count", DisplayedAdvertisingsInSession).AddQuery(
                "first_launch", config.FirstLaunch.ToFpApiFormat())

            ' Index pairs each entry with its zero-based position, so the second entry yields keys
            ' such as "displayed_advertisings[1].campaign_id" and
            ' "displayed_advertisings[1].goals".
            For Each advertising As KeyValuePair(Of Integer, DisplayedAdvertising) In config.DisplayedAdvertisings.Index 'export dictionary into query 
                Dim idx = String.Format("displayed_advertisings[{0}].", advertising.Key)
                query = query.AddQuery(
                    idx & "campaign_id", advertising.Value.CampaignId).AddQuery(
                    idx & "display_datetime", advertising.Value.DisplayDatetime.ToFpApiFormat()).AddQuery(
                    idx & "goals", advertising.Value.Goals)
            Next

            Return query
        End Function

        Public Event UnderlyingDataChanged As IHtmlAdvertisingProvider.UnderlyingDataChangedEventHandler Implements IHtmlAdvertisingProvider.UnderlyingDataChanged

        Private Sub RaiseUnderlyingDataChanged()
            RaiseEvent UnderlyingDataChanged(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' A new license changes edition_key and is_demo, so any campaign a listener fetched
        ''' earlier may no longer match.
        ''' </summary>
        Private Sub OnLicenseChanged(sender As Object, e As EventArgs)
            RaiseUnderlyingDataChanged()
        End Sub

        ''' <summary>
        ''' The handler is removed only on explicit disposal; while attached, the license manager's
        ''' event keeps this instance reachable.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If disposing Then
                RemoveHandler _licenseManager.LicenseChanged, AddressOf OnLicenseChanged
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Public Async Function GetCampaignAsync(config As Settings) As Task(Of CampaignData) Implements IHtmlAdvertisingProvider.GetCampaignAsync
            ' The URI is built outside the Try so that the Catch block can still reference it.
            Dim Uri = GetCampaignQuery(config)
            Try
                Dim client = _webClientFactory.CreateHttpClient()
                Dim response = Await client.GetStringAsync(Uri)
                Return JsonConvert.DeserializeObject(Of CampaignData)(response)
            Catch ex As Exception
                ' The request URL is attached to any failure, whether from the HTTP call or from
                ' deserialization. The bare Throw then rethrows the same exception with its stack
                ' trace intact.
                ex.Data("Url") = Uri.ToString()
                Throw
            End Try
        End Function

    End Class
End Namespace
