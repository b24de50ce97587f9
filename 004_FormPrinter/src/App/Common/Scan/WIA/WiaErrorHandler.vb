' Translates a COMException from WIA, including the COM error code case rethrown by ScanUtils,
' into a ScanException with a category and a German message. It holds ErrorReference entries for
' WIA codes and for common COM and RPC codes, grouped in three lists: all WIA codes, a subset
' treated as fixable, and common system errors. HandleComError looks the exception's ErrorCode up
' in these lists and tests the outcomes in a fixed order: no scanner, fixable, other WIA error,
' common COM error, unknown. It throws at the first that applies and never returns normally. A new
' handler is built for each error and carries the interface code into every exception.
Imports System.Runtime.InteropServices

Namespace App.Common.Scan.WIA
Public Class WiaErrorHandler

    ''' <summary>
    ''' Identifies the scan interface in every ScanException this handler throws.
    ''' </summary>
    Private ReadOnly InterfaceCode As String

    Public Sub New(ByVal interfaceCode As String)
        Me.InterfaceCode = interfaceCode
    End Sub

    Public Sub HandleComError(ByVal ex As COMException)
        ' FirstOrDefault yields a default ErrorReference with code 0 when no entry matches, and
        ' the checks below read 0 as not found; where two entries share a code, the one listed
        ' first wins.
        Dim wiaError = wiaErrors _
            .FirstOrDefault(Function(elem) elem.ErrorCode = ex.ErrorCode)

        Dim commonError = Me.commonCOMErrors.
            FirstOrDefault(Function(elem) elem.ErrorCode = ex.ErrorCode)

        Dim isFixable = Me.fixableErrors.
            Any(Function(elem) elem.ErrorCode = ex.ErrorCode)


        ' The no-device code is tested first so it becomes NoScanner rather than FixableError,
        ' although it is also in fixableErrors; its message comes from wiaError, the first entry
        ' in wiaErrors with this code.
        If ex.ErrorCode = Me.WIA_ERROR_NO_DEVICE_AVAILABLE Then
            Throw New ScanException(Me.InterfaceCode,
                                    ScanExceptionCategory.NoScanner,
                                    False,
                                    True,
                                    wiaError.Message,
                                    wiaError.ErrorCode,
                                    innerException:=ex)
        End If

        ' Fixable codes give a non-fatal FixableError with the WIA message and code, marked as
        ' handled elsewhere; for example &H80210007 (WIA_ERROR_OFFLINE) shows "Der Scanner ist
        ' nicht verfügbar." followed by the hint to check power and connection.
        If isFixable Then
            Throw New ScanException(Me.InterfaceCode,
                                    ScanExceptionCategory.FixableError,
                                    False,
                                    True,
                                    wiaError.Message,
                                    wiaError.ErrorCode,
                                    innerException:=ex)
        End If

        ' Any other WIA code becomes a non-fatal OtherError with its message; for example
        ' &H8021000A (WIA_ERROR_PAPER_JAM) is in wiaErrors but not in fixableErrors, so it ends
        ' here with "Papierstau." and the close-all-programs hint.
        If wiaError.ErrorCode <> 0 Then
            Throw New ScanException(Me.InterfaceCode,
                                ScanExceptionCategory.OtherError,
                                False, True, wiaError.Message, wiaError.ErrorCode, innerException:=ex)
        End If

        ' Common COM and RPC codes also become non-fatal OtherError but, unlike WIA codes, are
        ' marked as not handled by another component; for example &H80010100 gives the
        ' RPC_E_SYS_CALL_FAILED text.
        If commonError.ErrorCode <> 0 Then
            Throw New ScanException(Me.InterfaceCode,
                                    ScanExceptionCategory.OtherError,
                                        False, False, commonError.Message, commonError.ErrorCode, innerException:=ex)
        End If

        ' Codes found in no list end here as a fatal Unknown error whose message appends the
        ' exception's own text; the error code passed along is the not-found default of 0.
        Throw New ScanException(Me.InterfaceCode,
                            ScanExceptionCategory.Unknown,
                            True, False, "Unbekannter Fehler: " & ex.Message, wiaError.ErrorCode, innerException:=ex)

    End Sub


    ''' <summary>
    ''' Hint sentences appended to several of the messages below.
    ''' </summary>
    Private Const CloseAllApps =
    "Schließen Sie alle Programme, die den Scanner benutzen bzw. auf Abschluss des Scannvorgangs warten und versuchen Sie es dann erneut."

    Private Const CheckTurnOn =
    "Stellen Sie sicher, dass der Scanner eingeschaltet und mit dem PC verbunden ist."

    Private Const ReinstallScanner =
    "Installieren Sie den Scanner neu, falls das Problem dauerhaft bestehen bleibt."


    ''' <summary>
    ''' Each entry pairs an HRESULT with a name and the text shown to the user; VB reads these
    ''' 8-digit hex literals as negative Integers, the same form in which COMException.ErrorCode
    ''' reports them.
    ''' </summary>
    Private ReadOnly WIA_ERROR_BUSY As New ErrorReference(
        CInt(&H80210001),
        "WIA_ERROR_BUSY",
        "Der Scanner wird aktuell verwendet. " & CloseAllApps)

    Private ReadOnly WIA_ERROR_COVER_OPEN As New ErrorReference(
        CInt(&H80210016),
        "WIA_ERROR_COVER_OPEN",
        "Die Scannerklappe ist geöffnet. " & CheckTurnOn)

    Private ReadOnly WIA_ERROR_DEVICE_COMMUNICATION As New ErrorReference(
        CInt(&H80210006),
        "WIA_ERROR_DEVICE_COMMUNICATION",
        "Kommunikationsfehler bei Datenübertragung mit dem Scanner. " & ReinstallScanner)

    Private ReadOnly WIA_ERROR_DEVICE_LOCKED As New ErrorReference(
        CInt(&H80210009),
        "WIA_ERROR_DEVICE_LOCKED",
        "Der Scanner ist belegt. " & CloseAllApps)

    Private ReadOnly WIA_ERROR_EXCEPTION_IN_DRIVER As New ErrorReference(
        CInt(&H80210015),
        "WIA_ERROR_EXCEPTION_IN_DRIVER",
        "Ein nichtbehebbarer Fehler ist aufgetreten.")

    Private ReadOnly WIA_ERROR_GENERAL_ERROR As New ErrorReference(
        CInt(&H80210001),
        "WIA_ERROR_GENERAL_ERROR",
        "Ein nichtbehebbarer Fehler ist aufgetreten.")

    Private ReadOnly WIA_ERROR_INCORRECT_HARDWARE_SETTING As New ErrorReference(
        CInt(&H80210003),
        "WIA_ERROR_INCORRECT_HARDWARE_SETTING",
        "Hardware-Konfigurationsfehler. " & ReinstallScanner)

    Private ReadOnly WIA_ERROR_INVALID_COMMAND As New ErrorReference(
        CInt(&H80210005),
        "WIA_ERROR_INVALID_COMMAND",
        "Unbekannter Scannfehler.")

    Private ReadOnly WIA_ERROR_INVALID_DRIVER_RESPONSE As New ErrorReference(
        CInt(&H80210002),
        "WIA_ERROR_INVALID_DRIVER_RESPONSE",
        "Unbekannter Scannfehler. " & ReinstallScanner)

    Private ReadOnly WIA_ERROR_ITEM_DELETED As New ErrorReference(
        CInt(&H80210008),
        "WIA_ERROR_ITEM_DELETED",
        "Der Scanvorgang konnte aufgrund eines fehlerhaften Kommandos nicht korrekt ausgeführt werden.")

    Private ReadOnly WIA_ERROR_LAMP_OFF As New ErrorReference(
        CInt(&H8021000E),
        "WIA_ERROR_LAMP_OFF",
        "Scannerleuchte ist defekt oder ausgeschaltet.")

    Private ReadOnly WIA_ERROR_MAXIMUM_PRINTER_ENDORSER_COUNTER As New ErrorReference(
        CInt(&H8021000F),
        "WIA_ERROR_MAXIMUM_PRINTER_ENDORSER_COUNTER",
        "Internal COM interface error #2.")

    Private ReadOnly WIA_ERROR_MULTI_FEED As New ErrorReference(
        CInt(&H80210017),
        "WIA_ERROR_MULTI_FEED",
        "Papiereinzugsproblem. " & CloseAllApps)

    Private ReadOnly WIA_ERROR_OFFLINE As New ErrorReference(
        CInt(&H80210007),
        "WIA_ERROR_OFFLINE",
        "Der Scanner ist nicht verfügbar. " & CheckTurnOn)

    Private ReadOnly WIA_ERROR_PAPER_EMPTY As New ErrorReference(
        CInt(&H80210004),
        "WIA_ERROR_PAPER_EMPTY",
        "Das Papierfach ist leer. Bitte legen Sie Papier ein.")

    Private ReadOnly WIA_ERROR_PAPER_JAM As New ErrorReference(
        CInt(&H8021000A),
        "WIA_ERROR_PAPER_JAM",
        "Papierstau. " & CloseAllApps)

    Private ReadOnly WIA_ERROR_PAPER_PROBLEM As New ErrorReference(
        CInt(&H8021000B),
        "WIA_ERROR_PAPER_PROBLEM",
        "Papierproblem. " & CloseAllApps)

    Private ReadOnly WIA_ERROR_WARMING_UP As New ErrorReference(
        CInt(&H80210013),
        "WIA_ERROR_WARMING_UP",
        "Der Scanner wird initialisiert. " & CloseAllApps)

    Private ReadOnly WIA_ERROR_USER_INTERVENTION As New ErrorReference(
        CInt(&H80210012),
        "WIA_ERROR_USER_INTERVENTION",
        "Gerätefehler. " & ReinstallScanner)

    Private ReadOnly WIA_ERROR_NO_DEVICE_AVAILABLE As New ErrorReference(
        CInt(&H80210015),
        "WIA_ERROR_NO_DEVICE_AVAILABLE",
        "Kein Scanner gefunden. " & CheckTurnOn)

    Private ReadOnly RPC_E_SYS_CALL_FAILED As New ErrorReference(
        CInt(&H80010100),
        "RPC_E_SYS_CALL_FAILED",
        "Zugriff nicht möglich. Der Scannvorgang kann nicht durchgeführt werden.")

    Private ReadOnly RPC_S_CALL_FAILED As New ErrorReference(
        CInt(&H800706BE),
        "RPC_S_CALL_FAILED",
        "Ein Systemfehler ist aufgetreten. Der Scann konnte nicht vollständig ausgeführt werden.")

    Private ReadOnly RPC_Error As New ErrorReference(
        CInt(&H800701AA),
        "RPC_Error",
        "Ein Systemfehler ist aufgetreten. Der Scann konnte nicht vollständig ausgeführt werden.")

    Private ReadOnly E_FAIL As New ErrorReference(
        CInt(&H80004005), "E_FAIL",
        "E_Fail")

    Private ReadOnly E_HANDLE As New ErrorReference(
        CInt(&H80070006),
        "E_HANDLE",
        "E_Handle: ")

    Private ReadOnly E_CREATION_FAILED As New ErrorReference(
        CInt(&H800700AA),
        "E_CREATION_FAILED",
        "Für die Interaktion mit dem Scanner konnte kein Dialog aufgebaut werden.")

    Private ReadOnly E_CREATION_FAILED2 As New ErrorReference(
        CInt(&H80070208), "E_CREATION_FAILED2",
        "Creation Failed")

    Private ReadOnly E_CREATION_FAILED3 As New ErrorReference(
        CInt(&H80010105),
        "E_CREATION_FAILED3",
        "Für die Interaktion mit dem Scanner konnte kein Dialog aufgebaut werden.")

    Private ReadOnly E_CREATION_FAILED4 As New ErrorReference(
        CInt(&H8000FFFF), "E_CREATION_FAILED4",
        "Creation Failed")

    Private ReadOnly E_CREATION_FAILED5 As New ErrorReference(
        CInt(&H80070002), "E_CREATION_FALED5",
        "Creation Failed")

    Private ReadOnly E_UNKNOWN_COMMAND As New ErrorReference(
        CInt(&H80070017),
        "E_UNKNOWN_COMMAND",
        "Der Scann-Befehl wurden von WINDOWS abgewiesen. Ein Neustart des Computers kann helfen.")

    Private ReadOnly E_UNEXPECTED As New ErrorReference(
        CInt(&H8000FFFF),
        "E_UNEXPECTED",
        "E_Unexpected")

    Private ReadOnly E_UNKNOWN As New ErrorReference(
        CInt(&H80004001),
        "E_UNKNOWN",
        "E_ Unknown.")

    Private ReadOnly E_UNKNOWN2 As New ErrorReference(
        CInt(&H80020101),
        "E_UNKNOWN2",
        "E_ Unknown.")

    Private ReadOnly E_UNKNOWN3 As New ErrorReference(
        CInt(&HE0100002),
        "E_UNKNOWN3",
        "E_ Unknown.")

    Private ReadOnly OLE_E_BLANK As New ErrorReference(
        CInt(&H800401E5),
        "OLE_E_BLANK",
        "Ole_E_blank.")

    Private ReadOnly OLE_E_STATIC As New ErrorReference(
        CInt(&H800401E9),
        "OLE_E_STATIC",
        "Ole_E_Static.")

    Private ReadOnly STG_E_INVALIDFUNCTION As New ErrorReference(
        CInt(&H80030001),
        "STG_E_INVALIDFUNCTION", "STG_E_INVALIDFUNCTION.")

    ''' <summary>
    ''' These lists must stay below the entries they contain: instance fields are initialized in
    ''' declaration order, and because ErrorReference is a Structure, each list stores copies of the
    ''' values present at that moment.
    ''' </summary>
    Private ReadOnly wiaErrors As New List(Of ErrorReference) From {
        WIA_ERROR_BUSY, WIA_ERROR_COVER_OPEN, WIA_ERROR_DEVICE_COMMUNICATION, WIA_ERROR_DEVICE_LOCKED, WIA_ERROR_EXCEPTION_IN_DRIVER, WIA_ERROR_GENERAL_ERROR,
        WIA_ERROR_INCORRECT_HARDWARE_SETTING, WIA_ERROR_INVALID_COMMAND, WIA_ERROR_INVALID_DRIVER_RESPONSE, WIA_ERROR_ITEM_DELETED, WIA_ERROR_LAMP_OFF,
        WIA_ERROR_MAXIMUM_PRINTER_ENDORSER_COUNTER, WIA_ERROR_MULTI_FEED, WIA_ERROR_OFFLINE, WIA_ERROR_PAPER_EMPTY, WIA_ERROR_WARMING_UP, WIA_ERROR_USER_INTERVENTION,
        WIA_ERROR_PAPER_JAM, WIA_ERROR_PAPER_PROBLEM, WIA_ERROR_NO_DEVICE_AVAILABLE}

    ''' <summary>
    ''' Every member here is also in wiaErrors; a code found here becomes a FixableError in
    ''' HandleComError unless it equals the no-device code, which is tested first.
    ''' </summary>
    Private ReadOnly fixableErrors As New List(Of ErrorReference) From {
        WIA_ERROR_BUSY, WIA_ERROR_COVER_OPEN,
        WIA_ERROR_DEVICE_COMMUNICATION, WIA_ERROR_DEVICE_LOCKED, WIA_ERROR_EXCEPTION_IN_DRIVER, WIA_ERROR_INCORRECT_HARDWARE_SETTING,
        WIA_ERROR_OFFLINE, WIA_ERROR_WARMING_UP, WIA_ERROR_USER_INTERVENTION, WIA_ERROR_NO_DEVICE_AVAILABLE}

    ''' <summary>
    ''' Non-WIA COM, RPC, OLE and storage codes, consulted only when no WIA entry matches.
    ''' </summary>
    Private ReadOnly commonCOMErrors As New List(Of ErrorReference) From
        {RPC_E_SYS_CALL_FAILED, RPC_S_CALL_FAILED, RPC_Error,
         E_UNKNOWN_COMMAND, E_FAIL, E_HANDLE, E_CREATION_FAILED, E_CREATION_FAILED2, E_CREATION_FAILED3, E_CREATION_FAILED4, E_CREATION_FAILED5,
         E_UNEXPECTED, E_UNKNOWN, E_UNKNOWN2, E_UNKNOWN3,
         OLE_E_BLANK, OLE_E_STATIC, STG_E_INVALIDFUNCTION}

End Class
End Namespace
