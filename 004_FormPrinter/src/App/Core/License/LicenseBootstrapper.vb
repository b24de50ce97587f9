' Drives license loading at startup. It asks each ILicenseLoader, in ascending Order, for a
' license, lets an optional post-load hook replace it and hands the result to the ILicenseManager.
' LoadLicense turns failures into a German user message, mostly with a log entry, and returns
' False so the caller can stop startup. When no loader yields a license, nothing is set but the
' call still reports success.
Imports System.IO
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Interactions

Namespace App.Core.License
    Public Class LicenseBootstrapper
        Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "license")

        Private ReadOnly licenseManager As ILicenseManager
        Private ReadOnly interactions As IUserInteractions
        Private ReadOnly licenseLoaders As IEnumerable(Of ILicenseLoader)
        Private ReadOnly postLoadLicenseHook As IPostLoadLicenseHook

        ''' <summary>
        ''' This overload receives no hook, so LoadLicense skips the post-load step.
        ''' </summary>
        Public Sub New(licenseLoaders As IEnumerable(Of ILicenseLoader), licenseManager As ILicenseManager, interactions As IUserInteractions)
            Me.licenseLoaders = licenseLoaders
            Me.licenseManager = licenseManager
            Me.interactions = interactions
            Me.postLoadLicenseHook = postLoadLicenseHook
        End Sub

        Public Sub New(licenseLoaders As IEnumerable(Of ILicenseLoader), licenseManager As ILicenseManager, interactions As IUserInteractions, postLoadLicenseHook As IPostLoadLicenseHook)
            Me.licenseLoaders = licenseLoaders
            Me.licenseManager = licenseManager
            Me.interactions = interactions
            Me.postLoadLicenseHook = postLoadLicenseHook
        End Sub

        ''' <summary>
        ''' Returns True only if loading and SetLicense finished without throwing, because the
        ''' success flag is set after the last step that can throw.
        ''' </summary>
        Public Function LoadLicense() As Boolean
            Dim license As ILicense = Nothing
            Dim successfullyLoadedLicense = False
            Dim licenseValid = False
            Try
                license = TryLoadLicense()
                If license IsNot Nothing Then
                    If (postLoadLicenseHook IsNot Nothing) Then
                        Dim postHookLicense = postLoadLicenseHook.GetPostLoadHandledLicense(license, licenseManager)
                        If postHookLicense IsNot Nothing Then
                            ' Records that the hook supplied a license. A
                            ' LicenseValidationException thrown after this point is not shown to
                            ' the user, although LoadLicense still returns False.
                            licenseValid = True
                            license = postHookLicense
                        End If
                    End If

                    licenseManager.SetLicense(license)
                End If

                successfullyLoadedLicense = True
            Catch ex As LicenseValidationException
                If Not licenseValid Then
                    interactions.InformUser("Die Lizenz ist aus folgendem Grund ungültig: " + vbNewLine + vbNewLine + ex.Message, NotificationLevel.ERROR)
                End If
            Catch ex As InvalidLicenseFileException
                logger.Error("Lizenz ist ungültig", ex)
                interactions.InformUser("Die Lizenz ist ungültig oder beschädigt. Bitte wenden Sie sich an den Support", NotificationLevel.ERROR)
            Catch ex As IOException
                logger.Info("Io-Fehler beim Laden der Lizenz. FormPrinter wird nicht gestartet.", ex)
                interactions.InformUser($"Der FormPrinter konnte nicht gestartet werden, da die Lizenz nicht geladen werden konnte. Versuchen Sie es noch einmal und wenden Sie sich an den Support, falls das Problem bestehen bleibt.{vbCrLf}{vbCrLf}Aufgetretener Fehler: {ex.Message}", NotificationLevel.ERROR)
            Catch ex As Exception
                logger.Error("Fehler beim Laden der Lizenz", ex)
                interactions.InformUser("Der FormPrinter konnte nicht erfolgreich gestartet werden. Möglicherweise gab es Probleme beim Lesen der Lizenzdatei. Bitte wenden Sie sich an den Support", NotificationLevel.ERROR)
            End Try

            Return successfullyLoadedLicense
        End Function

        Private Function TryLoadLicense() As ILicense
            ' Loaders are tried lowest Order first and the first non-Nothing result wins, so later
            ' loaders act as fallbacks.
            For Each loader In licenseLoaders.OrderBy(Function(v) v.Order)
                Dim license = loader.TryLoadLicense()
                If license IsNot Nothing Then
                    Return license
                End If
            Next loader

            Return Nothing
        End Function
    End Class
End Namespace
