' Holds the paths of the three license files, each placed in the application's base directory.
Namespace App.Core.License
    Public Class LicenseModulConfiguration
        Private Shared ReadOnly basePath As String = AppDomain.CurrentDomain.BaseDirectory + "\"
        Public ReadOnly FplxLicensePath As String = basePath + "license.fplx"
        Public ReadOnly FplLicensePath As String = basePath + "license.fpl"
        Public ReadOnly DemoLicensePath As String = basePath + "demo.xml"
    End Class
End Namespace
