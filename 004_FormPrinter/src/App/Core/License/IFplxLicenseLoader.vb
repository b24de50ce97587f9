' Decides from decrypted license XML whether it can load a license, and loads an ILicense from
' that XML.
Imports System.Xml.Linq
Imports FormPrinter.App.Common.License

Namespace App.Core.License
  Public Interface IFplxLicenseLoader

    Function CanLoadLicense(decryptedXmlData As XElement) As Boolean
    Function LoadLicense(decryptedXmlData As XElement) As ILicense

  End Interface
End Namespace
