Namespace App.Common.License
    Public Interface ILicenseManager
        ReadOnly Property EditionName As String
        ReadOnly Property License As ILicense

        ''' <summary>
        ''' Raised after SetLicense installed a new licence.
        ''' </summary>
        Event LicenseChanged As EventHandler

        Function HasPermission(feature As Feature) As Boolean

        ''' <summary>
        ''' Like HasPermission, but offers a missing feature for trying (demo) first, where the
        ''' edition promotes it, and answers again afterwards.
        ''' </summary>
        Function HasPermissionAfterPromotion(feature As Feature) As Boolean

        ''' <summary>
        ''' The editions that grant all the given features.
        ''' </summary>
        Function NeededEditions(ParamArray feature As Feature()) As IEnumerable(Of Edition)

        ''' <summary>
        ''' True when the feature is missing and the current edition offers it as a demo.
        ''' </summary>
        Function OfferDemo(feature As Feature) As Boolean

        ''' <summary>
        ''' Installs the licence. Throws LicenseValidationException when the licence is not valid;
        ''' the licence in use then stays.
        ''' </summary>
        Sub SetLicense(newLicense As ILicense)
    End Interface
End Namespace
