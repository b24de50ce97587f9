Imports FormPrinter.App.Common.License

Namespace App.Core.License
  ''' <summary>
  ''' Loads a license from a certain source.
  ''' </summary>
  Public Interface ILicenseLoader

    ''' <summary>
    ''' Order ranks loaders against each other, so keep the values distinct to make the ranking
    ''' unambiguous.
    ''' </summary>
    ReadOnly Property Order As Integer

    Function TryLoadLicense() As ILicense
  End Interface
End Namespace
