' Opens an HTML campaign and returns a string, reports whether it is ready to show, and can
' preload a URL.
Namespace App.Core.Advertising
  Public Interface IHtmlAdvertisingDisplayService

    Function OpenAdvertising(campaign As CampaignData) As String

    ReadOnly Property IsReadyToShow As Boolean

    Sub PreloadUrl(newUrl As Uri)

  End Interface
End Namespace
