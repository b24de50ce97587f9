' Page orientation choices; Portait is 0, the default value.
Namespace App.Core.DataModel
  Public Enum PageAlign
    Portait
    Landscape
  End Enum
End Namespace
