' Holds one campaign read from JSON under the attribute names below; a campaign counts as empty
' when its id is zero or its URL is missing.
Imports Newtonsoft.Json

Namespace App.Core.Advertising
Public Class CampaignData
    ''' <summary>
    ''' Returns a default instance, so IsEmpty is True for it.
    ''' </summary>
    Public Shared Function Empty() As CampaignData
        Return New CampaignData()
    End Function

    <JsonProperty("campaign_id")>
    Public Property CampaignId As Integer

    <JsonProperty("advertising_space_width")>
    Public Property AdvertisingSpaceWidth As Integer

    <JsonProperty("advertising_space_height")>
    Public Property AdvertisingSpaceHeight As Integer

    <JsonProperty("campaign_url")>
    Public Property CampaignUrl As Uri

    Public Function IsEmpty() As Boolean
        Return CampaignId = 0 Or CampaignUrl Is Nothing
    End Function
End Class
End Namespace
