Namespace App.Core.License
  ' LicenseFetchStatus: see FplxLicenseFetchService.vb (one enum, LicenceDenied = 0).

  Public Enum LicenseType
    Normal
    Limited
    LimitedToPayment
  End Enum

End Namespace
