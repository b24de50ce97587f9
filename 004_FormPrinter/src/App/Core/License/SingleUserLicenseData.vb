Imports System.Xml.Linq
Imports FormPrinter.App.Common.License

Namespace App.Core.License
''' <summary>
'''   Die enthält die Daten einer Einzelbenutzerlizenz.
'''   Es findet keine Validierung statt.
''' </summary>
Public Class SingleUserLicenseData

    ''' <summary>
    ''' Initialisiert eine neue Instanz.
    ''' </summary>
    Public Sub New()
        ' Defaults to Normal, so a file without a licensetype element or with an unparsable one
        ' still yields Normal.
        Me.LicenseType = LicenseType.Normal
        ' Starts as an empty list so that LoadFromXml can Add to it; it stays empty when the XML
        ' has no single machineIdentificators element.
        Me.MachineIdentifcators = New List(Of KeyValuePair(Of String, String))()
    End Sub

    ''' <summary>
    '''   Gibt die Anzahl der Lizenzen id dieser Datei zurück bzw. legt sie fest.
    ''' </summary>
    Public Overridable Property LicenseCount As Integer

    ''' <summary>
    '''   Gibt den Lizenzschlüssel dieser Datei zurück bzw. legt ihn fest.
    ''' </summary>
    Public Overridable Property LicenseKey As String

    ''' <summary>
    '''   Gibt den Editionskey zurück bzw. legt ihn fest.
    ''' </summary>
    Public Overridable Property EditionKey As Integer

    ''' <summary>
    '''   Gibt das anfangsdatum der maßgeblichen Lizenz zurück bzw. legt es fest.
    ''' </summary>
    Public Overridable Property ValidFrom As DateTime?

    ''' <summary>
    '''   Gibt das Ablaufdatum der Lizenz zurück bzw. legt es fest.
    ''' </summary>
    Public Overridable Property ValidTo As DateTime?

    ''' <summary>
    '''   Gibt den benutzer der Lizenz zurück bzw. legt ihn fest.
    ''' </summary>
    Public Overridable Property User As String

    ''' <summary>
    '''   Gibt den Kommentar der Lizenz zurück bzw. legt ihn fest.
    ''' </summary>
    Public Overridable Property Comment As String

    ''' <summary>
    '''   Gibt den Lizenztyp zurück bzw. legt ihn fest.
    ''' </summary>
    Public Overridable Property LicenseType As LicenseType

    ''' <summary>
    '''   Gibt die Maschinenmerkmale der Lizenz zurück bzw. legt sie fest.
    ''' </summary>
    Public Overridable Property MachineIdentifcators As IList(Of KeyValuePair(Of String, String))

    ''' <summary>
    '''   Erstellt eine neue Instanz von <see cref="SingleUserLicenseData"/> und initialisiert sie mit den Werten der XML-Daten.
    ''' </summary>
    ''' <param name="decryptedXml">Enthält die XML-Daten.</param>
    ''' <returns>Die Daten der Einzelnutzerlizenz.</returns>
    ''' <exception cref="InvalidLicenseFileException">Ungültige Lizenzdaten</exception>
    Public Shared Function LoadFromXml(ByVal decryptedXml As XElement) As SingleUserLicenseData
        Dim licenseData As New SingleUserLicenseData()
        ' Numbers and dates are parsed with the de-DE culture whatever the machine culture is, so
        ' dates must be written day before month.
        Dim culture As IFormatProvider = Globalization.CultureInfo.GetCultureInfo("de-DE")

        Try
            ' CStr of a missing element gives Nothing and Int32.Parse then throws, so licensecount
            ' and edition are required; key, user and comment may be missing and become Nothing.
            licenseData.LicenseCount = Int32.Parse(CStr(decryptedXml.Element("licensecount")), culture)
            licenseData.LicenseKey = CStr(decryptedXml.Element("key"))
            licenseData.EditionKey = Int32.Parse(CStr(decryptedXml.Element("edition")), culture)
            ' A missing or empty startdate or enddate gives Nothing; any other text that does not
            ' parse fails the whole load.
            licenseData.ValidFrom = ParseDateOrNull(CStr(decryptedXml.Element("startdate")), culture)
            licenseData.ValidTo = ParseDateOrNull(CStr(decryptedXml.Element("enddate")), culture)
            ' licensetype is optional, and a value that does not parse falls back to Normal
            ' instead of failing the load.
            If decryptedXml.Elements("licensetype").Any() Then
                Try
                    licenseData.LicenseType = CType(Int32.Parse(decryptedXml.Element("licensetype").Value, culture),
                                                    LicenseType)
                Catch ex As Exception
                    licenseData.LicenseType = LicenseType.Normal
                End Try
            End If
            licenseData.User = CStr(decryptedXml.Element("user"))
            licenseData.Comment = CStr(decryptedXml.Element("comment"))
            ' Read only when there is exactly one machineIdentificators element; with none or
            ' several the list stays empty. Each entry needs both an identificator and a value
            ' child, otherwise .Value on Nothing throws and the load fails.
            If decryptedXml.Elements("machineIdentificators").Count() = 1 Then
                For Each idElem As XElement In decryptedXml.Element("machineIdentificators").Elements(
                            "machineIdentificator")
                    licenseData.MachineIdentifcators.Add(
                        New KeyValuePair(Of String, String)(idElem.Element("identificator").Value,
                                                            idElem.Element("value").Value))
                Next
            End If
        Catch ex As Exception
            ' Every failure, including a missing required element, comes out as
            ' InvalidLicenseFileException with the original exception as the inner one.
            Throw New InvalidLicenseFileException("Ungültige Lizenzdaten", ex)
        End Try
        Return licenseData
    End Function

    ''' <summary>
    ''' Returns Nothing for missing or empty text; whitespace-only text is passed on to Date.Parse
    ''' and throws.
    ''' </summary>
    Private Shared Function ParseDateOrNull(ByVal source As String, ByVal provider As IFormatProvider) _
        As DateTime?

        If String.IsNullOrEmpty(source) Then
            Return Nothing
        Else
            Return Date.Parse(source, provider)
        End If
    End Function
End Class
End Namespace
