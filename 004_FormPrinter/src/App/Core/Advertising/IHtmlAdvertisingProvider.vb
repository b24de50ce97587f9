' Supplies campaign data asynchronously from the settings and raises an event when its underlying
' data changes. It also keeps a settable count of advertisings displayed in the session.
' Implementations are disposable.
Imports System.Net.Http
Imports FormPrinter.App.Core.Configuration

Namespace App.Core.Advertising
  Public Interface IHtmlAdvertisingProvider
    Inherits IDisposable

    Function GetCampaignAsync(config As Settings) As Threading.Tasks.Task(Of CampaignData)

    Event UnderlyingDataChanged(sender As Object, e As EventArgs)

    Property DisplayedAdvertisingsInSession As Integer

  End Interface
End Namespace
