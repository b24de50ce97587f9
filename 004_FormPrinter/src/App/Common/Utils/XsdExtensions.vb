Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Schema

Namespace App.Common.Utils
    Public Module XsdExtensions
        ''' <summary>
        ''' Validates the document against the given XSD text; returns the error messages (none if
        ''' the document is valid).
        ''' </summary>
        <Extension>
        Public Function GetXsdValidationErrors(document As XDocument, xsd As String) As IList(Of String)
            Dim schemas As New XmlSchemaSet()
            Using reader = XmlReader.Create(New StringReader(xsd))
                schemas.Add(Nothing, reader)
            End Using

            Dim errors As New List(Of String)
            document.Validate(schemas, Sub(sender, e) errors.Add(e.Message))
            Return errors
        End Function
    End Module
End Namespace
