' Activates a license from a key. The fetch service returns a result, the loader turns its data
' into a license, the license manager receives that license, and the data is saved to the loader's
' LicensePath. Every outcome is reported through IUserInteractions. The caller receives the
' license only on success and Nothing otherwise.
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Interactions

Namespace App.Core.License
Public Class FplxLicenseActivationService
    Private ReadOnly _licenseFetchService As FplxLicenseFetchService
    Private ReadOnly _licenseLoader As LicenseLoaderFplx
    Private ReadOnly _licenseManager As ILicenseManager
    Private ReadOnly _interactions As IUserInteractions

    Private Shared ReadOnly Logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "FplxLicenseActivationService")


    Public Sub New(licenseFetchService As FplxLicenseFetchService, licenseLoader As LicenseLoaderFplx, licenseManager As ILicenseManager, interactions As IUserInteractions)
        _licenseFetchService = licenseFetchService
        _licenseLoader = licenseLoader
        _licenseManager = licenseManager
        _interactions = interactions
    End Sub

    ''' <summary>
    ''' Maps each failed fetch status to a user message and does nothing for Ok. An unknown status
    ''' throws InvalidOperationException, which the Catch in ActivateLicenseAsync turns into the
    ''' generic error message.
    ''' </summary>
    Private Sub HandleNegativeFetchResult(fetchResult As LicenseRequestResult)
        Select Case fetchResult.FetchFetchStatus
            Case LicenseFetchStatus.LicenceDenied
                ' The denial text shown is taken from the fetch result itself.
                _interactions.InformUser(fetchResult.ErrorMsg, NotificationLevel.Warnung)
            Case LicenseFetchStatus.ProgressError
                _interactions.InformUser("Bei der Überprüfung des Lizenzkeys gab es einen unerwarteten Verarbeitungsfehler." & vbNewLine & vbNewLine &
                                         "Bitte wenden Sie sich an den Support.", NotificationLevel.Fehler)
            Case LicenseFetchStatus.NetworkError
                _interactions.InformUser("Der Aktivierungsserver konnte nicht erreicht werden. Bitte überprüfen Sie Ihre Internetverbindung und versuchen Sie es dann ggf. erneut." & vbNewLine &
                                         "Falls ein Proxy benötigt wird, können Sie diesen unter Extras --> Optionen einstellen (Freischaltung dazu abbrechen). " & vbNewLine & vbNewLine &
                                         "Wenden Sie sich an den Support, falls Sie eine alternative Aktivierungsmethode benötigen.", NotificationLevel.Warnung)
            Case LicenseFetchStatus.Ok

            Case Else
                Throw New InvalidOperationException("unbekannter FetchResultStatus")
        End Select
    End Sub

    Public Async Function ActivateLicenseAsync(licenseKey As String) As Task(Of ILicense)
        Dim result As ILicense = Nothing

        Try
            Dim fetchResult = Await _licenseFetchService.FetchLicenseAsync(licenseKey, -1)

            If fetchResult.FetchFetchStatus = LicenseFetchStatus.Ok Then
                Dim license As ILicense = _licenseLoader.TryGetLicense(fetchResult.LicenseData)
                ' The license is handed to the manager before the data is saved. If Save throws,
                ' the manager already holds the new license, but result stays Nothing and the user
                ' sees the error message.
                _licenseManager.SetLicense(license)
                fetchResult.LicenseData.Save(_licenseLoader.LicensePath)
                result = license
                _interactions.InformUser("Die Lizenz wurde erfolgreich aktiviert.", NotificationLevel.Information)
            Else
                HandleNegativeFetchResult(fetchResult)
            End If
        Catch ex As Exception
            ' Any exception, including one from the fetch itself, is logged with its details and
            ' reported as a generic error instead of reaching the caller.
            Logger.Error("Unerwarteter Fehler beim Aktivieren einer Lizenz.", ex)
            _interactions.InformUser("Unerwarteter Fehler bei der Aktivierung der Lizenz." & vbNewLine & vbNewLine &
                                     "Bitte wenden Sie sich an den Support.", NotificationLevel.Fehler)
        End Try

        Return result
    End Function
End Class
End Namespace
