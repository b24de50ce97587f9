Namespace App.Core.License
  ''' <summary>
  ''' Ok is value 0, so an unset status reads as success.
  ''' </summary>
  Public Enum LicenseFetchStatus
    Ok
    ProgressError
    LicenceDenied
    NetworkError
  End Enum

  Public Enum LicenseType
    Normal
    Limited
    LimitedToPayment
  End Enum

End Namespace
