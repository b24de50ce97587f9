' Swaps the application's base directory for a placeholder token and back, so stored paths can
' follow the installation.
Namespace App.Core.Configuration
    Friend Module [Global]
        Private Const AppPathMask As String = "|ApplicationPath|"

        Public Function MakePathRelativeToApplication(path As String) As String
            Dim appPath As String = AppDomain.CurrentDomain.BaseDirectory
            ' Plain case-sensitive text replacement, anywhere in the string: a path outside the
            ' base directory comes back unchanged.
            Return path.Replace(appPath, AppPathMask)
        End Function

        Public Function MakePathAbsoluteToApplication(path As String) As String
            Dim appPath As String = AppDomain.CurrentDomain.BaseDirectory
            Return path.Replace(AppPathMask, appPath)
        End Function
    End Module
End Namespace
