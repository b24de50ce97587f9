' Wraps another ILicenseManager and forwards every member to it, except that HasPermission can
' answer differently for features listed in a per-company table. The table is looked up with the
' lowercased company key from Settings. When that company's entry names the asked feature as
' NewFeature, the answer depends only on whether the inner manager grants all of that entry's
' required features; otherwise the inner manager decides. LicenseChanged from the inner manager is
' re-raised with the decorator as sender.
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.Configuration

Namespace App.Core.License
    ''' <summary>
    ''' License Decorator der prüft, ob die Aktuelle Company Kenternung
    ''' eine bestimmte andere Feature-Sebstimmung benötigt.
    ''' </summary>
    Public Class CompanySpecificFeaturesLicenseManagerDecorator
        Implements ILicenseManager

        Private ReadOnly _inner As ILicenseManager
        Private ReadOnly _config As Settings

        ''' <summary>
        ''' Keys must be written in lowercase, since the lookup lowercases the configured value and
        ''' this dictionary compares keys case-sensitively.
        ''' </summary>
        Private ReadOnly _companySpecificFeatures As Dictionary(Of String, ConditionalFeature()) = New Dictionary(Of String, ConditionalFeature()) From {
                {"valdalix", New ConditionalFeature() {New ConditionalFeature() With {
                    .NewFeature = Features.ConsecutiveRecordPrint,
                    .RequiresGrantedFeatures = {Features.DataConnect}}
                    }},
                {"pelrebex", New ConditionalFeature() {New ConditionalFeature() With {
                    .NewFeature = Features.DatabaseConnection,
                    .RequiresGrantedFeatures = {Features.DataConnect}}
                    }}
            }

        ''' <summary>
        ''' Pairs a feature with the features the inner manager must grant for it to be allowed.
        ''' </summary>
        Private Class ConditionalFeature
            Public Property NewFeature As Feature
            Public Property RequiresGrantedFeatures As IEnumerable(Of Feature)
        End Class

        Public Sub New(inner As ILicenseManager, config As Settings)
            _inner = inner
            _config = config
            ' Subscribers see the decorator as sender, not the inner manager; the event arguments
            ' pass through unchanged.
            AddHandler inner.LicenseChanged, Sub(sender, e) RaiseEvent LicenseChanged(Me, e)
        End Sub

        Public ReadOnly Property EditionName As String Implements ILicenseManager.EditionName
            Get
                Return _inner.EditionName
            End Get
        End Property

        Public Function HasPermission(feature As Feature) As Boolean Implements ILicenseManager.HasPermission
            ' The configured key must not be Nothing, or ToLower throws. Matching ignores case, so
            ' "Valdalix" also matches.
            Dim companyKey = _config.EnableFeaturesForCompanyKey.ToLower()
            If _companySpecificFeatures.ContainsKey(companyKey) Then
                ' If several entries named the same feature, only the first would count.
                Dim conditionalFeature = _companySpecificFeatures(companyKey).FirstOrDefault(Function(x) x.NewFeature = feature)
                If conditionalFeature IsNot Nothing Then
                    ' All over the required features decides. For "pelrebex", DatabaseConnection is
                    ' granted exactly when the inner manager grants DataConnect. An empty
                    ' requirement list would grant the feature unconditionally.
                    Return conditionalFeature.RequiresGrantedFeatures.All(Function(x) _inner.HasPermission(x))
                End If
            End If

            ' Reached for unlisted companies and for features without an entry. A listed entry can
            ' also deny: for "valdalix" with DataConnect not granted, ConsecutiveRecordPrint
            ' returns False even if the inner manager would grant it.
            Return _inner.HasPermission(feature)
        End Function
        Public Function HasPermissionAfterPromotion(feature As Feature) As Boolean Implements ILicenseManager.HasPermissionAfterPromotion
            ' The company table is not consulted here, so this can disagree with HasPermission.
            Return _inner.HasPermissionAfterPromotion(feature)
        End Function

        ReadOnly Property License As ILicense Implements ILicenseManager.License
            Get
                Return _inner.License
            End Get
        End Property

        Public Event LicenseChanged As EventHandler Implements ILicenseManager.LicenseChanged

        Public Function NeededEditions(ParamArray feature As Feature()) As IEnumerable(Of Edition) Implements ILicenseManager.NeededEditions
            Return _inner.NeededEditions(feature)
        End Function

        Public Function OfferDemo(feature As Feature) As Boolean Implements ILicenseManager.OfferDemo
            Return _inner.OfferDemo(feature)
        End Function
        Public Sub SetLicense(newLicense As ILicense) Implements ILicenseManager.SetLicense
            _inner.SetLicense(newLicense)
        End Sub
    End Class
End Namespace
