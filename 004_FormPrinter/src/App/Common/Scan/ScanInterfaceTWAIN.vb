' Offers TWAIN scanning as one shared scan interface. ScanImage hands the work to
' ScanUtils.ScanWithScanHelper32 with the TWAIN strategy and interface code 1. Any COMException
' from it becomes a ScanException, whose category ScanFacade uses to choose between retrying and
' falling back.
Namespace App.Common.Scan

    Public Class ScanInterfaceTWAIN
        Implements IScanInterface

        Const ReinstallScanner As String = "Installieren Sie den Scanner neu, falls das Problem dauerhaft bestehen bleibt."

        Private ReadOnly ERROR_DLL_INIT_FAILED As New WIA.ErrorReference(&H80004005, "DLLInitFailed",
                                           "Es konnte keine Verbindung zum Scanner hergestellt werden. " & ReinstallScanner)

        Private ReadOnly commonCOMErrors As New List(Of WIA.ErrorReference) From {
            ERROR_DLL_INIT_FAILED
        }

        Public Shared Function GetInstance() As ScanInterfaceTWAIN
            ' The Static local is created on the first call and then returned on every call, so
            ' ScanFacade's reference comparison finds this same instance in its list.
            Static instance As New ScanInterfaceTWAIN
            Return instance
        End Function

        Private Sub New()
        End Sub

        Public ReadOnly Property InterfaceCode As Integer Implements IScanInterface.InterfaceCode
            Get
                Return 1
            End Get
        End Property

        Public Function ScanImage() As String Implements IScanInterface.ScanImage
            Try
                Return ScanUtils.ScanWithScanHelper32(ScanStrategy.TWAIN, InterfaceCode)

            Catch ex As Runtime.InteropServices.COMException
                HandleComError(ex)
            End Try
            Return Nothing
        End Function

        Private Sub HandleComError(ex As Runtime.InteropServices.COMException)
            ' A code found in commonCOMErrors keeps its prepared message and becomes OtherError.
            ' Any other code becomes Unknown, which ScanFacade answers on the first attempt by
            ' switching to the fallback interface. Both paths throw, so this method never returns
            ' normally.
            Dim coEx As WIA.ErrorReference = commonCOMErrors.FirstOrDefault(Function(elem) elem.ErrorCode = ex.ErrorCode)
            If (coEx.ErrorCode <> 0) Then
                Throw New ScanException(InterfaceCode, ScanExceptionCategory.OtherError, False, False, coEx.Message, coEx.ErrorCode, ex)
            End If
            Throw New ScanException(InterfaceCode, ScanExceptionCategory.Unknown, True, False, "Unbekannter Fehler: " & ex.Message, ex.ErrorCode, ex)
        End Sub

        Public Overrides Function ToString() As String
            Return "TWAIN"
        End Function

    End Class

End Namespace
