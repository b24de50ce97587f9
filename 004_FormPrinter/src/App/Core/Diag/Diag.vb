Imports System.Text
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.Configuration

Namespace App.Core.Diag
''' <summary>
''' Diagnostic text for the support (Info dialog): program, licence, system and the settings that
''' decide printing, scanning and DataConnect. Paths are masked like in the error report.
''' </summary>
Public NotInheritable Class Diag
    Private Sub New()
    End Sub

    Public Shared Function GetSupportDiagInfo(licenseManager As ILicenseManager, config As Settings) As String
        Dim info As New StringBuilder()
        AppendLine(info, "Version", Context.Programmversion)
        AppendLine(info, "Edition", Function() $"{licenseManager.EditionName} ({licenseManager.License.EditionKey}){If(licenseManager.License.IsDemo, " Demo", "")}")
        AppendLine(info, "Betriebssystem", Function() Environment.OSVersion.VersionString)
        AppendLine(info, "Laufzeit", Function() $"{If(Type.GetType("Mono.Runtime") IsNot Nothing, "Mono", ".NET Framework")} {Environment.Version}, {If(Environment.Is64BitProcess, 64, 32)} Bit")
        AppendLine(info, "Sprache", Function() Globalization.CultureInfo.CurrentCulture.Name)
        AppendLine(info, "Programmpfad", Function() ErrorReport.MaskPath(AppDomain.CurrentDomain.BaseDirectory))
        AppendLine(info, "Drucker", Function() config.PreferedPrinterName)
        AppendLine(info, "Scan-Schnittstelle", Function() config.UsedScanInterface?.ToString())
        AppendLine(info, "Tabellenkalkulation", Function() If(config.UsedDataConnectSpreadsheet?.ToString(), "automatisch"))
        AppendLine(info, "Proxy", Function() If(config.UseDefaultProxy, "Standard", config.CustomProxy?.Address?.ToString()))
        Return info.ToString().TrimEnd()
    End Function

    ''' <summary>
    ''' A value that cannot be read is shown with its error, so the rest of the info still appears.
    ''' </summary>
    Private Shared Sub AppendLine(info As StringBuilder, title As String, getValue As Func(Of String))
        Dim value As String
        Try
            value = getValue()
        Catch ex As Exception
            value = $"(Fehler: {ex.Message})"
        End Try
        info.AppendLine($"{title}: {value}")
    End Sub

    Private Shared Sub AppendLine(info As StringBuilder, title As String, value As String)
        info.AppendLine($"{title}: {value}")
    End Sub
End Class
End Namespace
