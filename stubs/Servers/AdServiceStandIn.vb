' Stand-in for the ad (campaign) service (Weblinks.UrlApi & "/advertising/get_close_campaign"),
' which can't be had here: a plain campaign whose page is a short local HTML text.
Namespace Servers
   Public Class AdServiceStandIn
      Private ReadOnly baseUrl As String

      Public Sub New(baseUrl As String)
         Me.baseUrl = baseUrl
      End Sub

      Public Function GetCampaign() As String
         Return $"{{""campaign_id"":1,""advertising_space_width"":480,""advertising_space_height"":320,""campaign_url"":""{baseUrl}campaigns/1.html""}}"
      End Function

      Public Function GetCampaignPage(id As String) As String
         Return "<!DOCTYPE html><html><head><meta charset=""utf-8""></head><body>" &
                $"<h1>FormPrinter</h1><p>Kampagne {Web.HttpUtility.HtmlEncode(id)} (Platzhalter des Werbedienstes).</p>" &
                $"<a href=""Application:command=1&closeAdvertisingWindow=1&url={baseUrl}forms/Formular.fmpx"">Formular öffnen</a> " &
                "<a href=""Application:command=2&closeAdvertisingWindow=1&goal=gelesen"">Schließen</a></body></html>"
      End Function
   End Class
End Namespace
