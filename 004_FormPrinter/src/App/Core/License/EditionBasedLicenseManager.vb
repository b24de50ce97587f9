' Decides feature rights from the edition whose key matches the current licence, looking it up
' anew on each query so a licence change takes effect at once. Licences enter only through
' SetLicense, which checks the edition key and the licence's own validation before storing it and
' raising LicenseChanged. HasPermissionAfterPromotion ties these together: when the edition
' promotes a missing feature, it runs PromotionAction, which may install a demo licence, and then
' asks again.
Imports FormPrinter.App.Common.License

Namespace App.Core.License
    ''' <summary>
    ''' Grants the features of the edition that the current licence is for. A licence is only
    ''' installed after it validated; a missing feature that the edition promotes is offered for
    ''' trying through PromotionAction.
    ''' </summary>
    Public Class EditionBasedLicenseManager
        Implements ILicenseManager

        Private ReadOnly _editions As Edition()
        Private _license As ILicense

        ''' <summary>
        ''' Shows the offer to try a feature (set by the composition root); it may install a demo
        ''' licence through SetLicense.
        ''' </summary>
        Public Property PromotionAction As Action(Of Feature, ILicenseManager)

        Public Sub New(editions As IEnumerable(Of Edition), defaultLicense As ILicense)
            ' Copied into an array once, so later changes to the passed sequence don't alter the
            ' known editions; the default licence is stored without the checks that SetLicense
            ' makes.
            _editions = editions.ToArray()
            _license = defaultLicense
        End Sub

        Public Event LicenseChanged As EventHandler Implements ILicenseManager.LicenseChanged

        Public ReadOnly Property License As ILicense Implements ILicenseManager.License
            Get
                Return _license
            End Get
        End Property

        Private ReadOnly Property CurrentEdition As Edition
            Get
                ' First throws InvalidOperationException when no edition has the licence's key, so
                ' every member that reads CurrentEdition fails in that case.
                Return _editions.First(Function(e) e.Key = _license.EditionKey)
            End Get
        End Property

        Public ReadOnly Property EditionName As String Implements ILicenseManager.EditionName
            Get
                Return CurrentEdition.Name
            End Get
        End Property

        Public Function HasPermission(feature As Feature) As Boolean Implements ILicenseManager.HasPermission
            Return CurrentEdition.HasFeature(feature)
        End Function

        Public Function OfferDemo(feature As Feature) As Boolean Implements ILicenseManager.OfferDemo
            Return Not HasPermission(feature) AndAlso CurrentEdition.PromotionFeatures.Contains(feature)
        End Function

        Public Function HasPermissionAfterPromotion(feature As Feature) As Boolean Implements ILicenseManager.HasPermissionAfterPromotion
            If HasPermission(feature) Then Return True

            If OfferDemo(feature) AndAlso PromotionAction IsNot Nothing Then
                PromotionAction.Invoke(feature, Me)
                ' Asked again because the promotion may have called SetLicense with a licence
                ' whose edition has the feature; if the user declined, this stays False.
                Return HasPermission(feature)
            End If

            Return False
        End Function

        Public Function NeededEditions(ParamArray feature As Feature()) As IEnumerable(Of Edition) Implements ILicenseManager.NeededEditions
            ' An edition qualifies only if it has every requested feature; with no features
            ' passed, All is True and every edition is returned.
            Return _editions.Where(Function(e) feature.All(Function(f) e.HasFeature(f))).ToArray()
        End Function

        Public Sub SetLicense(newLicense As ILicense) Implements ILicenseManager.SetLicense
            If newLicense Is Nothing Then Throw New ArgumentNullException(NameOf(newLicense))
            ' Both checks run before the field is touched, so on any exception the previous
            ' licence stays in force and no event is raised.
            If Not _editions.Any(Function(e) e.Key = newLicense.EditionKey) Then
                Throw New LicenseValidationException($"Die Lizenz gilt für eine unbekannte Edition ({newLicense.EditionKey}).")
            End If

            Dim result = newLicense.Validate()
            If Not result.IsValid Then
                Throw New LicenseValidationException(result.Message)
            End If

            _license = newLicense
            RaiseEvent LicenseChanged(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
