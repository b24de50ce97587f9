' Provides TWAIN scanning as a single shared IScanInterface instance. ScanImage passes the TWAIN
' strategy and interface code 1 to ScanUtils.ScanWithScanHelper32 and returns its strings. Any
' COMException is turned into a ScanException: codes in the known-error list get their stored
' message, and all others are reported as unknown with the original message.
Imports System.Runtime.InteropServices
Imports FormPrinter.App.Common.Scan.WIA_Adapters

Namespace Scan
    Public Class ScanInterfaceTWAIN
        Implements IScanInterface

        ''' <summary>
        ''' Hinweis, dass ggf. bei akuten Problemen Scanner neuinstalliert werden muss.
        ''' </summary>
        ''' <remarks>
        ''' Ist nur als Text mehrfach in Verwendung.
        ''' </remarks>
        Private Const ReinstallScanner As String = "Installieren Sie den Scanner neu, falls das Problem dauerhaft bestehen bleibt."
        ''' <summary>
        ''' The HRESULT is stored as a signed Integer so it can be compared directly with
        ''' COMException.ErrorCode.
        ''' </summary>
        Private ReadOnly ERROR_DLL_INIT_FAILED As New ErrorReference(CType(&H8007045A, Integer), " ERROR_DLL_INIT_FAILED", $"Eine für das Scannen benötigte DLL kann nicht geladen werden.{ControlChars.CrLf}{ReinstallScanner}")

        ''' <summary>
        ''' Field initializers run in declaration order, so ERROR_DLL_INIT_FAILED must be declared
        ''' above this list or the list would hold an uninitialized entry.
        ''' </summary>
        Private ReadOnly commonCOMErrors As List(Of ErrorReference) = New List(Of ErrorReference) From {ERROR_DLL_INIT_FAILED}

        Private Sub New()
        End Sub

        Public Shared Function GetInstance() As ScanInterfaceTWAIN
            ' Created on the first call; every later call returns this same instance.
            Static instance As New ScanInterfaceTWAIN
            Return instance
        End Function

        Public ReadOnly Property InterfaceCode As Integer Implements IScanInterface.InterfaceCode
            Get
                ' Also used, as a string, as the interface identifier in scan calls and in every
                ' ScanException.
                Return 1
            End Get
        End Property

        Public Function ScanImage() As IEnumerable(Of String) Implements IScanInterface.ScanImage

            Try
                Return ScanUtils.ScanWithScanHelper32(ScanStrategy.TWAIN, CStr(InterfaceCode))
            Catch e As COMException
                HandleComError(e)
            End Try
            Return New String() {}
        End Function

        Private Sub HandleComError(ex As COMException)
            ' https://social.msdn.microsoft.com/Forums/windows/en-US/7af9f18b-8856-4e86-9bc0-b79a40ed8a96/error-no-connection-is-available-to-return-image-data-twain?forum=wiawiavideo
            Dim errorRef As ErrorReference = commonCOMErrors.FirstOrDefault(Function(elem) elem.ErrorCode = ex.ErrorCode)
            ' An ErrorCode of 0 is treated as meaning no listed error matched the HRESULT.
            If errorRef.ErrorCode = CType(0, Integer) Then
                ' Default-Abfangen
                Throw New ScanException(CStr(InterfaceCode), ScanExceptionCategory.Unknown, True, False, "Unbekannter Fehler: " & ex.Message, ex.ErrorCode, ex)
            Else
                Throw New ScanException(CStr(InterfaceCode), ScanExceptionCategory.OtherError, False, False, errorRef.Message, CInt(errorRef.ErrorCode), ex)
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return "TWAIN"
        End Function
    End Class
End Namespace
