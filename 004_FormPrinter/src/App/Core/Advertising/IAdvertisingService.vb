' Handles advertising for a given trigger moment and refreshes the advertising data;
' implementations are disposable.
Namespace App.Core.Advertising
  Public Interface IAdvertisingService
    Inherits IDisposable

    Sub HandleAdvertising(advertisingTriggerMoment As AdvertisingTriggerMoment)

    Sub RefreshAdvertisingData()

  End Interface
End Namespace
