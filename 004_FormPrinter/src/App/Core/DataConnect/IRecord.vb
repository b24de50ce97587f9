' Record content that also carries a settable title.
Namespace App.Core.DataConnect
  Public Interface IRecord
    Inherits IRecordContent

    Property Title As String

  End Interface
End Namespace
