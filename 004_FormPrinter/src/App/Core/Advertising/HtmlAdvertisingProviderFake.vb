Namespace App.Core.Advertising
''' <summary>
''' Always returns an empty campaign, so the service logs "no campaign" and never opens the window
''' with this provider.
''' </summary>
Public Class HtmlAdvertisingProviderFake
    Implements IHtmlAdvertisingProvider

    Public Function GetCampaignAsync(config As Configuration.Settings) As Task(Of CampaignData) Implements IHtmlAdvertisingProvider.GetCampaignAsync
        Dim campaignHtml =
 "<!DOCTYPE html PUBLIC ""-//IETF//DTD HTML 2.0//EN""><HTML><HEAD></HEAD><BODY><H1>Hi</H1><P>This is very minimal ""hello world"" HTML document.</P>" +
 "<a href=Application:command=2&closeAdvertisingWindow=0&goal=hakuna%20Matata>Goal-Link</a>" +
 "<br><a href=http://www.beispielseite.example/>Webseite</a></BODY></HTML>"

        ' The task is already complete, so the readiness check sees a finished, non-faulted load
        ' at once.
        Return Task.FromResult(New CampaignData() With {.CampaignId = 0, .CampaignUrl = Nothing})
    End Function

    Public Property DisplayedAdvertisingsInSession As Integer Implements IHtmlAdvertisingProvider.DisplayedAdvertisingsInSession
    ''' <summary>
    ''' This event is never raised here. Loads happen only at construction and on
    ''' RefreshAdvertisingData.
    ''' </summary>
    Public Event UnderlyingDataChanged As IHtmlAdvertisingProvider.UnderlyingDataChangedEventHandler Implements IHtmlAdvertisingProvider.UnderlyingDataChanged

    

    ' Dispose
#Region "IDisposable Support"
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
    End Sub

    ' Dieser Code wird von Visual Basic hinzugefügt, um das verwaltbare Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
End Namespace
