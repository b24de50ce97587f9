' Holds the application's base directory and, beneath it, the Formulare folder and its Downloads
' subfolder as shared read-only paths.
Namespace App.Core.Configuration
    Public Class DefaultPath
        Public Shared ReadOnly ApplicationDirectoryPath As String = AppDomain.CurrentDomain.BaseDirectory
        Public Shared ReadOnly DefaultFormularDirectoryPath = ApplicationDirectoryPath & "\Formulare"
        Public Shared ReadOnly DefaultWebFormularDirectoryPath = DefaultFormularDirectoryPath & "\Downloads"
    End Class
End Namespace
