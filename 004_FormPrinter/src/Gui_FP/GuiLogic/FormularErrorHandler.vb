' Turns formular load failures and load warnings into user messages sent through the injected
' IUserInteractions. HandleLoadExceptionOnlyInformUser maps the exception's Reason to one German
' message. HandleLoadWarningsAsError joins the descriptions that GetWarningDescription gives for
' all warnings into a single error notification. Reasons or warning kinds without their own case
' are logged to the Formular logger before a generic text is shown.
Imports log4net
Imports FormPrinter.App.Common
Imports FormPrinter.App.Core.DataModel


Namespace Gui_FP.GuiLogic
''' <summary>
''' IoC based access to ErrorMessaging for Formular
''' </summary>
Public Class FormularErrorHandler
    Private ReadOnly _interactions As Interactions.IUserInteractions

    Private Shared ReadOnly formularLogger As ILog = log4net.LogManager.GetLogger(GetType(Context).Assembly, "Formular")

    ''' <summary>
    ''' The interactions object is used for every message except missing license features, which go
    ''' to Context.ErrorHandling.
    ''' </summary>
    Public Sub New(interactions As Interactions.IUserInteractions)
        Me._interactions = interactions
    End Sub

    Public Sub HandleLoadExceptionOnlyInformUser(exception As FormularLoadException, path As String)
        ' The user only sees a message. The exception is not rethrown, and only the Case Else
        ' branch logs it.
        Select Case exception.Reason

            Case LoadExceptionReason.UnknownError
                _interactions.InformUser("Unbekannter Fehler beim Öffnen der Datei", App.Common.Interactions.NotificationLevel.ErrorMessage)

            Case LoadExceptionReason.IOError
                _interactions.InformUser("Auf die Datei konnte nicht zugegriffen werden.", App.Common.Interactions.NotificationLevel.ErrorMessage)

            Case LoadExceptionReason.InvalidFileFormat
                _interactions.InformUser("Die Datei ist keine gültige FormPrinter-FMPX oder FMP-Datei. Falls Sie vermuten, dass die Datei beschädigt ist, wenden Sie sich an den Support.", App.Common.Interactions.NotificationLevel.ErrorMessage)

            Case LoadExceptionReason.UnauthorizedAccess
                _interactions.InformUser("Der Zugriff auf die Datei wurde verweigert. Möglicherweise besitzen Sie nicht genügend Rechte, um die Datei zu öffnen.", App.Common.Interactions.NotificationLevel.ErrorMessage)

            Case LoadExceptionReason.FileNotFound
                _interactions.InformUser("Die Datei konnte nicht gefunden werden.", App.Common.Interactions.NotificationLevel.ErrorMessage)

            Case LoadExceptionReason.InvalidData
                _interactions.InformUser("Die Datei ist beschädigt - wenden Sie sich an den Support.", App.Common.Interactions.NotificationLevel.ErrorMessage)

            Case LoadExceptionReason.InvalidPath
                _interactions.InformUser(String.Format("Der Pfad ""{0}"" ist ungültig.", path), App.Common.Interactions.NotificationLevel.ErrorMessage)
                Exit Select

            Case LoadExceptionReason.IncompatibleProgramVersion
                ' Expects the minimum required version as the first entry of Informations. This is
                ' the only branch that uses the Exclamation level instead of ErrorMessage.
                _interactions.InformUser(String.Format("Dieses Formular ist nicht kompatibel mit dieser Version des FormPrinters. Es wird mindestens die Version {0} benötigt.", exception.Informations(0)), App.Common.Interactions.NotificationLevel.Exclamation)

            Case LoadExceptionReason.MissingLicenseFeature
                ' The missing features travel in the exception's Data under the key
                ' MissingFeatures and must be a Feature array, because DirectCast throws for any
                ' other type.
                Dim missingFeatures = DirectCast(exception.Data("MissingFeatures"), License.Feature())
                Context.ErrorHandling.InformUserForMissingFeatures(missingFeatures)

            Case Else
                formularLogger.Error("Formular konnte nicht geöffnet werden (unbekannter Grund)", exception)
                _interactions.InformUser("Unbekannter Fehler beim Öffnen der Datei", App.Common.Interactions.NotificationLevel.ErrorMessage)
                Exit Select
        End Select
    End Sub


    Public Sub HandleLoadWarningsAsError(warnings As IEnumerable(Of Warning))
        ' Each warning becomes one bullet line, in the order the sequence yields them.
        Dim warningList = warnings.Select(Function(x) "* " & GetWarningDescription(x))
        ' The header's own line break plus {0} and {1} give two blank lines before the list, and
        ' {3}, {4} plus the next break give two after it. With warnings A and B the text is:
        ' header, blank, blank, "* A", "* B", blank, blank, closing hint. An empty sequence still
        ' shows the message, just with no bullets.
        _interactions.InformUser(String.Format("Beim Laden des Formulars sind folgende Probleme aufgetreten:" & vbNewLine & "{0}{1}{2}{3}{4}" & vbNewLine & "Öffnen Sie das Formular im FormPrinter, um Details zu erhalten und das Problem zu beheben.", vbNewLine, vbNewLine, String.Join(vbNewLine, warningList), vbNewLine, vbNewLine), App.Common.Interactions.NotificationLevel.ErrorMessage)
    End Sub


    ''' <summary>
    ''' No return type is declared, so it returns Object, although every branch returns a String. An
    ''' unknown reason is logged and shown as a placeholder, so it does not stop the rest of the
    ''' list.
    ''' </summary>
    Private Shared Function GetWarningDescription(warning As Warning)
        Select Case warning.Reason
            Case WarningReason.CouldNotLoadDataConnect
                Return "Die DataConnect-Verbindung konnte nicht geladen werden"
            Case WarningReason.LicenseSkipElements
                Return "Das Formular konnte nicht vollständig geladen werden, da die Lizenz nicht alle Features unterstützt"
            Case WarningReason.ReplaceNotLoadableFonts
                Return "Mindestens eine Schriftart des Formulars ist auf dem Computer nicht verfügbar"
            Case WarningReason.UnknownDatabaseConnectionName
                Return "Die Datenbank-Verbindung konnte nicht aufgebaut werden"
            Case WarningReason.UnknownElements
                Return "Das Formular konnte nicht vollständig geladen werden. Möglicherweise hilft eine Aktualierung des FormPrinters."
            Case Else
                formularLogger.Error("Unbekannte Formular Load Warning: " + warning.Reason.ToString())
                Return "(unbekanntes Problem)"
        End Select
    End Function


End Class

End Namespace
