' Reads and keeps up to date the trial license XML. Load parses a writable stream and stamps a
' StartDate attribute on first use. It then validates the document against the DemoLicense XSD
' resource, writes the stamped document back and builds the record from the root element's
' attributes. The start date is therefore fixed the first time the file is read and reused on
' later loads.
Imports System.IO
Imports System.Xml.Linq
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Common.Utils

Namespace App.Core.License
    Public Class DemoLicenseData
        Public Overridable Property StartDate As Date
        Public Overridable Property EditionKey As Integer

        ''' <summary>
        ''' Used only by the loader, which fills both properties from the XML.
        ''' </summary>
        Protected Sub New()
        End Sub

        Public Sub New(editionKey As Integer)
            Me.EditionKey = editionKey
            Me.StartDate = Now
        End Sub

        Private Shared ReadOnly parseCulture = System.Globalization.CultureInfo.InvariantCulture

        Public Shared Function Load(writeableSource As System.IO.Stream) As DemoLicenseData
            Dim document = XDocument.Load(writeableSource)
            ' The attribute is added before validation, so the schema checks the stamped document.
            Dim startDateIsMissing As Boolean = SetStartDateIfNotExists(document.Root)
            Dim errors = document.GetXsdValidationErrors(My.Resources.DemoLicense)
            If errors.Any() Then
                Throw New InvalidLicenseFileException("Ungültige Demo-Lizenz. XSD-Validierungsfehler vorhanden: " + String.Join(", ", errors))
            End If
            ' The stream is rewritten only when the date was just added, and an invalid file
            ' throws before anything is written.
            If startDateIsMissing Then
                WriteDocumentToStream(writeableSource, document)
            End If
            Return LoadLicenseDataByValidatedXElement(document.Root)
        End Function

        Private Shared Function LoadLicenseDataByValidatedXElement(source As XElement) As DemoLicenseData
            Dim licenseData As New DemoLicenseData()
            Try
                licenseData.EditionKey = Integer.Parse(source.Attribute("version").Value, parseCulture)
                licenseData.StartDate = Date.Parse(source.Attribute("StartDate"), parseCulture)
            Catch ex As Exception
                Throw New InvalidLicenseFileException("Ungültige Lizenzdaten", ex)
            End Try
            Return licenseData
        End Function

        Private Shared Sub WriteDocumentToStream(writeableSource As Stream, document As XDocument)
            writeableSource.Seek(0, SeekOrigin.Begin)
            document.Save(writeableSource)
            ' Truncates leftover bytes when the saved document is shorter than the previous
            ' content.
            writeableSource.SetLength(writeableSource.Position)
        End Sub

        Private Shared Function SetStartDateIfNotExists(source As XElement)
            If source.Attribute("StartDate") Is Nothing Then
                source.Add(New XAttribute("StartDate", Now.Date))
                Return True
            End If

            Return False
        End Function
    End Class
End Namespace
