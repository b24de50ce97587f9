' Adapts WIA scanning to the IScanInterface contract through one shared instance, passing the
' WIA_XP strategy and interface code 3 to ScanUtils and sending COM failures to WiaErrorHandler.
Imports System.Runtime.InteropServices


Namespace Scan.WIA_Adapters
    Friend Class WIA1
        Implements IScanInterface

        Private Sub New()
        End Sub

        Public Shared Function GetInstance() As WIA1
            ' The Static local is created on the first call and reused afterwards, and the private
            ' constructor blocks other instances.
            Static instance As New WIA1()
            Return instance
        End Function

        Public ReadOnly Property InterfaceCode() As Integer Implements IScanInterface.InterfaceCode
            Get
                Return 3
            End Get
        End Property

        Public Function ScanImage() As String Implements IScanInterface.ScanImage
            Try
                Return ScanUtils.ScanWithScanHelper32(ScanStrategy.WIA_XP, InterfaceCode)
            Catch e As COMException
                Dim errorHandler As New WiaErrorHandler(InterfaceCode)
                errorHandler.HandleComError(e)
            End Try
            ' Reached only after a COMException was handled, so the caller gets Nothing.
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return "WIA1"
        End Function
    End Class
End Namespace
