' Public WIA entry point that picks a WIA implementation by Windows version and hands out one
' shared instance through GetInstance; the private constructor keeps callers from creating others.
Namespace App.Common.Scan.WIA
Public Class ScanInterfaceWIA
    Implements IScanInterface

    Public Shared Function GetInstance() As ScanInterfaceWIA
        Static instance As New ScanInterfaceWIA()
        Return instance
    End Function

    Private Sub New()
    End Sub

    Public ReadOnly Property InterfaceCode As Integer _
    Implements IScanInterface.InterfaceCode
        Get
            Return Settings.ScanInterface.WIA
        End Get
    End Property


    Public Function ScanImage() As String _
    Implements IScanInterface.ScanImage
        ' Major version 6 and higher (Windows Vista onward) scan in-process with WIA2; older
        ' systems use WIA1, which goes through the 32-bit helper.
        If Environment.OSVersion.Version.Major >= 6 Then
            Return ScanImageAboveXP()
        End If
        Return ScanImageXP()
    End Function

    Private Function ScanImageXP() As String
        Return WIA1.GetInstance.ScanImage
    End Function

    Private Function ScanImageAboveXP() As String
        Return WIA2.GetInstance.ScanImage
    End Function

    Public Overrides Function ToString() As String
        Return "WIA"
    End Function
End Class
End Namespace
