' Names when advertising is handled; its one member, AppClosing, has value 0.
Namespace App.Core.Advertising
  Public Enum AdvertisingTriggerMoment
    AppClosing
  End Enum
End Namespace
