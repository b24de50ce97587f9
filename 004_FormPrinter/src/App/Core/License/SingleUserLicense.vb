' Validates a per-user license described by SingleUserLicenseData. It checks the validity window,
' then the machine binding, and warns the user when the end date is near. GetInfo builds a
' multi-line German summary from the same data. Machine checks go through
' IMachineIdentificationService and messages through IUserInteractions, both supplied to the
' constructor.
Imports System.Text
Imports System.Threading
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.App.Common.License

Namespace App.Core.License
    Public Class SingleUserLicense
        Implements ILicense

        ''' <summary>
        ''' Warnings start once 21 or fewer days remain until ValidTo.
        ''' </summary>
        Private Const notifyDaysBeforeLicenseExpired As Integer = 21

        Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "FplxLicense")

        Private ReadOnly licenseData As SingleUserLicenseData
        Private ReadOnly machineIdentification As IMachineIdentificationService
        Private ReadOnly interactions As IUserInteractions


        Public Sub New(licenseData As SingleUserLicenseData, machineIdentification As IMachineIdentificationService, interactions As IUserInteractions)
            Me.licenseData = licenseData
            Me.machineIdentification = machineIdentification
            Me.interactions = interactions
        End Sub


        Public ReadOnly Property EditionKey As Integer Implements ILicense.EditionKey
            Get
                Return licenseData.EditionKey
            End Get
        End Property

        Public Function GetInfo() As String Implements ILicense.GetInfo
            Dim info As New StringBuilder()
            info.Append(licenseData.User)
            info.AppendLine()
            info.AppendFormat("Lizenz-Key: {0}", licenseData.LicenseKey)
            info.AppendLine()
            ' Picks the German singular or plural: a count of 1 gives "Kopie" and any other count
            ' gives "Kopien".
            info.AppendFormat("Gültig für {0} Kopie{1} des FormPrinters", licenseData.LicenseCount, If(licenseData.LicenseCount = 1, "", "en"))
            info.AppendLine()
            If licenseData.ValidTo.HasValue Then
                info.AppendFormat("Gültig bis zum {0}", licenseData.ValidTo.Value.ToString("d", Globalization.CultureInfo.CurrentCulture))
                info.AppendLine()
            End If
            info.Append(licenseData.Comment)
            ' Trim removes the trailing line break when Comment is empty.
            Return info.ToString().Trim()
        End Function

        Public ReadOnly Property IsDemo As Boolean Implements ILicense.IsDemo
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The expiry warning is shown only for a license that passed every check.
        ''' </summary>
        Public Function Validate() As ValidationResult Implements ILicense.Validate
            Dim invalidReason = TryFindInvalidLicenseReason()
            If (invalidReason IsNot Nothing) Then
                Return ValidationResult.Invalid(invalidReason)
            End If

            InformUserIfLicenseNearExpiration()

            Return ValidationResult.Valid()
        End Function


        ''' <summary>
        ''' Checks run in order and only the first failing one sets a hint, and any non-Nothing
        ''' result makes the license invalid. A start date of tomorrow or later fails, and so does
        ''' an end date before today, so a license ending today is still valid.
        ''' </summary>
        Private Function TryFindInvalidLicenseReason() As String
            Dim validationHint As String = Nothing
            If (licenseData.ValidFrom.HasValue() AndAlso licenseData.ValidFrom >= Now.AddDays(1).Date) Then
                validationHint = ""
            ElseIf (licenseData.ValidTo.HasValue() AndAlso licenseData.ValidTo < Now.Date) Then
                validationHint = "Die Lizenz ist abgelaufen."
            ElseIf (licenseData.MachineIdentifcators.Any()) Then
                Dim isValidMachine = False
                Dim mre As New ManualResetEvent(False)
                ' The async verification runs on a pool thread while the caller blocks on the
                ' event until it finishes, so Validate stays synchronous. The result is written
                ' before Set, so it is in place when WaitOne returns.
                ThreadPool.QueueUserWorkItem(Sub()
                                                 isValidMachine = machineIdentification.VerifySameIdentificationAsync(licenseData.MachineIdentifcators).Result
                                                 mre.Set()
                                             End Sub)
                mre.WaitOne()

                If Not isValidMachine Then
                    validationHint = "Die Lizenz wurde für einen anderen Computer ausgestellt."
                End If
            End If

            Return validationHint
        End Function

        Private Sub InformUserIfLicenseNearExpiration()
            If licenseData.ValidTo.HasValue() Then
                ' Days are clamped at 0. An end date 10 days away gives 10, which lies within the
                ' 21-day window and triggers the warning.
                Dim daysBeforeExpiration = Math.Max((licenseData.ValidTo.Value() - Date.Today).Days, 0)
                If daysBeforeExpiration <= notifyDaysBeforeLicenseExpired Then
                    interactions.InformUser($"Ihre Lizenz läuft in {daysBeforeExpiration} Tagen ab. Bestellen Sie unter {"http://www.license-shop.example"} eine neue Lizenz.", NotificationLevel.WARNING)
                End If
            End If
        End Sub
    End Class
End Namespace
