' WIA scanning for older Windows, done by asking the 32-bit helper for a WIA_XP scan through
' ScanUtils and exposed as one shared instance via GetInstance.
Imports FormPrinter.App.Common.Bridge32

Namespace App.Common.Scan.WIA
Friend Class WIA1
    Implements IScanInterface

    Public Shared Function GetInstance() As WIA1
        Static instance As New WIA1
        Return instance
    End Function

    Private Sub New()
    End Sub

    Public ReadOnly Property InterfaceCode As Integer _
    Implements IScanInterface.InterfaceCode
        Get
            Return Settings.ScanInterface.WIA_XP
        End Get
    End Property


    Public Function ScanImage() As String _
    Implements IScanInterface.ScanImage


        Try
            Return ScanUtils.ScanWithScanHelper32(ScanStrategy.WIA_XP, InterfaceCode)
        Catch ex As System.Runtime.InteropServices.COMException
            ' A COMException here is the COM error code case that ScanUtils rethrows;
            ' HandleComError converts it and throws on every path, so this function never actually
            ' returns Nothing.
            Dim errorHandler = New WiaErrorHandler(InterfaceCode)
            errorHandler.HandleComError(ex)
        End Try

        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Return "WIA1"
    End Function


End Class
End Namespace
