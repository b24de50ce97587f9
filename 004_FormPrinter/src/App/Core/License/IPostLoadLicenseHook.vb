' Gets a post-load handled license from the current license and the license manager.
Imports FormPrinter.App.Common.License

Namespace App.Core.License
  Public Interface IPostLoadLicenseHook

    Function GetPostLoadHandledLicense(currentLicense As ILicense, licenseManager As ILicenseManager) As ILicense

  End Interface
End Namespace
