' Runs a scan through the external 32-bit helper reached via Bridge32Service and turns its reply
' into either the path of a scanned image file or a ScanException. ScanWithScanHelper32 maps the
' requested ScanStrategy to a command string, sends it and reads the reply type. An OK reply
' carries the file path. An ERROR reply carries a numeric code and a text, and the code is matched
' against the Scan_ constants. Failures of the bridge itself arrive as Bridge32Exception and are
' also converted. The COM error code case is instead rethrown as a COMException, so a caller such
' as WIA1 can hand it to WiaErrorHandler.
Imports System.IO
Imports System.Runtime.InteropServices
Imports FormPrinter.App.Common.Bridge32



Namespace App.Common.Scan
Friend Class ScanUtils

    ''' <summary>
    ''' Codes the helper puts at the start of an ERROR reply; only the codes matched in the Select
    ''' Case below get their own handling, and 101, 104 and 105 fall to its Case Else like any
    ''' unknown value.
    ''' </summary>
    Private Const Scan_Useage As Integer = 101
    Private Const Scan_NoScannerFound As Integer = 102
    Private Const Scan_Abort As Integer = 103
    Private Const Scan_InternalOperationError As Integer = 104
    Private Const Scan_InternalOperationError_NoGui As Integer = 105
    Private Const Scan_ComError As Integer = 106
    Private Const Scan_ExternalHandledFixableError As Integer = 107
    Private Const Scan_ComponentMissing As Integer = 108
    Private Const Scan_ExternalHandledError As Integer = 109
    Private Const Scan_ExternalError As Integer = 110
    Private Const Scan_ExternalFixableError As Integer = 111
    Private Const Scan_ImageSaveError As Integer = 112

    ''' <summary>
    ''' Returns the path of an existing, non-empty image file on success; every other outcome leaves
    ''' by an exception, so a caller never receives Nothing from it.
    ''' </summary>
    Public Shared Function ScanWithScanHelper32( _
        ByVal scanStrategy As ScanStrategy, _
        ByVal interfaceCode As String) As String

        Dim strategy As String
        ' Only WIA_XP and TWAIN have a helper command; any other strategy fails with
        ' ArgumentException before the helper is contacted.
        Select Case scanStrategy
            Case scanStrategy.WIA_XP
                strategy = "Scan.WIA_XP"

            Case scanStrategy.TWAIN
                strategy = "Scan.TWAIN"

            Case Else
                Throw New ArgumentException("Unbekannte Strategie", _
                                            CType(scanStrategy, Integer))
        End Select

        Try
            Dim result As Bridge32Result = _
                Bridge32Service.SendToHelper32(strategy)
            ' Reply types other than OK and ERROR end in NotImplementedException.
            Select Case result.MsgType
                Case Bridge32ResultType.OK
                    ' The helper joins the paths of several scanned pages with "|"; the
                    ' first page is taken.
                    Dim fileName = result.MsgContent.Split("|"c)(0)
                    ' An OK reply whose first path is missing or zero bytes long is treated as an
                    ' internal failure: the two positional Booleans make it fatal and marked as
                    ' handled, with a message that points at interference by other software.
                    Dim fileExists As Boolean = File.Exists(fileName)
                    Dim fileNonEmpty As Boolean = fileExists AndAlso _
                                                  New FileInfo(fileName).Length > 0
                    If fileExists And fileNonEmpty Then
                        Return fileName
                    End If
                    Throw New ScanException(interfaceCode, _
                                            ScanExceptionCategory.Unknown, _
                                            True, _
                                            True, _
                                            "Bei der Verarbeitung des Scanvorgangs ist ein interner Fehler aufgetreten. Möglicherweise hat ein AntiViren-Programm oder ein Optimierungstool die korrekte Ausführung des Scanvorgangs vom FormPrinter aus verhindert.")
                Case Bridge32ResultType.[ERROR]

                    ' The content is split on the first space only, so "109 Papier fehlt im
                    ' Einzug" gives the code "109" and the message "Papier fehlt im Einzug" with
                    ' its spaces intact; branches that read element 1 rely on the helper sending
                    ' text after the code.
                    Dim errorCodeAndMsg = result.MsgContent. _
                        Split(New String() {" "}, 2, StringSplitOptions.None)
                    ' CInt fails on a non-numeric prefix, and that cast exception is not among the
                    ' types caught below.
                    Dim errorCode As Integer = CInt(errorCodeAndMsg(0))

                    Select Case errorCode
                        Case Scan_NoScannerFound
                            Throw New ScanException(interfaceCode, _
                                                    ScanExceptionCategory.NoScanner, _
                                                    wasHandledByOtherComponent:=True)
                        Case Scan_Abort
                            Throw New ScanException(interfaceCode, _
                                                    ScanExceptionCategory.Abort)
                        ' For a COM error the text after the code is itself parsed as the HRESULT
                        ' and becomes the COMException's error code; none of the Catch clauses of
                        ' this method handles COMException, so it reaches the caller unchanged.
                        Case Scan_ComError
                            Dim comException = New COMException( _
                                $"{Bridge32Service.Bridge32FileName} ErrorCode: {errorCode}, Ex Msg: {errorCodeAndMsg(1)}", _
                                    CInt(errorCodeAndMsg(1)))
                            Throw comException

                        ' Both fixable codes give a non-fatal FixableError carrying the helper's
                        ' text; wasHandledByOtherComponent is True for 111 and False for 107.
                        Case Scan_ExternalHandledFixableError, Scan_ExternalFixableError
                            Throw New ScanException( _
                                interfaceCode, _
                                ScanExceptionCategory.FixableError, _
                                isFatal:=False, _
                                wasHandledByOtherComponent:=errorCode = Scan_ExternalFixableError, _
                                messageToUser:=errorCodeAndMsg(1))

                        ' Same pattern as the fixable pair but with category OtherError:
                        ' wasHandledByOtherComponent is True for 110 and False for 109.
                        Case Scan_ExternalHandledError, Scan_ExternalError
                            Throw New ScanException( _
                                interfaceCode, _
                                category:=ScanExceptionCategory.OtherError, _
                                isFatal:=False, _
                                wasHandledByOtherComponent:=errorCode = Scan_ExternalError, _
                                messageToUser:=errorCodeAndMsg(1))

                        ' Image save failures show a fixed message in place of the helper's text.
                        Case Scan_ImageSaveError
                            Throw New ScanException( _
                                interfaceCode, _
                                category:=ScanExceptionCategory.OtherError, _
                                isFatal:=False, _
                                wasHandledByOtherComponent:=False, _
                                messageToUser:="Der Scan konnte nicht erfolgreich ausgeführt werden.")

                        Case Scan_ComponentMissing
                            Throw New ScanException( _
                                interfaceCode, _
                                category:=ScanExceptionCategory.FormPrinterComponentMissing, _
                                isFatal:=False, _
                                wasHandledByOtherComponent:=True, _
                                messageToUser:=errorCodeAndMsg(1))

                        ' Any code without its own case becomes a fatal Unknown error that still
                        ' shows the helper's text after a fixed prefix.
                        Case Else
                            Throw New ScanException( _
                                interfaceCode, _
                                category:=ScanExceptionCategory.Unknown, _
                                isFatal:=True, _
                                wasHandledByOtherComponent:=True, _
                                messageToUser:=
                                    "Interner Fehler des FormPrinters bei der Verarbeitung des Scan-Befehls: " & errorCodeAndMsg(1))
                    End Select
                Case Else
                    Throw New NotImplementedException
            End Select

        Catch ex As Bridge32Exception

            ' Bridge failures are sorted by type: a malformed reply is non-fatal, while a helper
            ' that never started or never answered, and a critical failure during execution, are
            ' fatal.
            Select Case ex.ExceptionType
                Case Bridge32ExceptionType.UnexpectedResponse
                    Throw New ScanException(interfaceCode,
                                            ScanExceptionCategory.OtherError,
                                            False,
                                            True,
                                            "Die Scanschnittstelle scheint nicht ganz richtig zu funktionieren. Der FormPrinter ist nicht in der Lage, über diese Schnittstelle mit dem Scanner zu kommunizieren, auch wenn andere Programme evtl. den Scanner ansprechen können.",
                                            innerException:=ex)

                Case Bridge32ExceptionType.NotStarted, Bridge32ExceptionType.NoResponse
                    Throw New ScanException(interfaceCode,
                                            ScanExceptionCategory.OtherError,
                                            isFatal:=True,
                                            wasHandledByOtherComponent:=True,
                                            messageToUser:="Der Scanvorgang konnte nicht korrekt ausgeführt werden. Möglicherweise hat ein AntiViren-Programm oder ähnliches die korrekte Ausführung des Scanvorgangs vom FormPrinter aus verhindert.",
                                            innerException:=ex)
                Case Bridge32ExceptionType.CriticalExceptionWhileExecute
                    Throw New ScanException(interfaceCode,
                                            ScanExceptionCategory.Bridge32Exception,
                                            isFatal:=True,
                                            wasHandledByOtherComponent:=True,
                                            messageToUser:="Unbekannter Fehler beim Scannen",
                                            innerException:=ex)

                ' For any other bridge failure, the presence of an inner exception decides the
                ' outcome: with one, the error is non-fatal with a generic text; without one, it
                ' is fatal and shows the bridge's own message.
                Case Else
                    If ex.InnerException IsNot Nothing Then
                        Throw New ScanException(interfaceCode,
                                            ScanExceptionCategory.Unknown,
                                            isFatal:=False,
                                            wasHandledByOtherComponent:=True,
                                            messageToUser:="Unbekannter Fehler beim Scannen",
                                            innerException:=ex)
                    End If

                    Throw New ScanException(interfaceCode,
                                            ScanExceptionCategory.Unknown,
                                            isFatal:=True,
                                            wasHandledByOtherComponent:=True,
                                            messageToUser:="Beim Scannen ist der folgende Fehler aufgetreten: " & ex.Message,
                                            innerException:=ex)
            End Select


        Catch ex As DllNotFoundException
            ' A missing native library is reported as a non-fatal missing component, using the
            ' runtime's own message as the user text.
            Throw New ScanException(interfaceCode,
                                    ScanExceptionCategory.FormPrinterComponentMissing,
                                    isFatal:=False,
                                    wasHandledByOtherComponent:=True,
                                    messageToUser:=ex.Message)

        Catch ex As InvalidOperationException
            ' An InvalidOperationException from anywhere in the Try is reported as a fatal
            ' internal error about wrong call parameters.
            Throw New ScanException(interfaceCode, _
                                    ScanExceptionCategory.Unknown, _
                                    True, _
                                    True, _
                                    "FormPrinter interner Fehler beim Scannen (Aufrufparameter waren nicht korrekt)", _
                                    innerException:=ex)

        End Try

    End Function

End Class
End Namespace
