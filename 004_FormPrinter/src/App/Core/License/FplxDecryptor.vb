Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Linq
Imports FormPrinter.App.Common.License

Namespace App.Core.License
    ''' <summary>
    ''' Reads the content of a license.fplx file: the "data" element is signed (RSA/SHA1, signature
    ''' base64 in "verification", checked with the public key of the licence server) and its values
    ''' are Vigenère-encrypted. Returns the data element with decrypted values.
    ''' </summary>
    Public NotInheritable Class FplxDecryptor
        Private Const vigenereChiffre As String = "Ein Leben ohne Hund ist möglich, aber sinnlos."

        Private Sub New()
        End Sub

        ''' <exception cref="InvalidLicenseFileException">Unknown format or the signature does not verify.</exception>
        Public Shared Function GetDecryptedContent(encryptedXmlData As XDocument) As XElement
            Dim verified As Boolean
            Dim dataElement As XElement
            Try
                Dim root = encryptedXmlData.Root
                dataElement = root.Element("data")
                Dim verification = root.Element("verification")
                If dataElement Is Nothing OrElse verification Is Nothing Then
                    Throw New InvalidLicenseFileException("Unbekanntes Format der Lizenzdatei")
                End If

                Using rsaAlg As New RSACryptoServiceProvider()
                    rsaAlg.FromXmlString(My.Resources.public_key_fp_license) ' Public Key importieren

                    ' Signiert ist der Inhalt aller data-Elemente
                    Dim signedText = String.Concat(root.Elements("data").Select(Function(x) x.Value))
                    Using sha1 As New SHA1CryptoServiceProvider()
                        verified = rsaAlg.VerifyData(Encoding.UTF8.GetBytes(signedText), sha1, Convert.FromBase64String(verification.Value))
                    End Using
                End Using
            Catch ex As InvalidLicenseFileException
                Throw
            Catch ex As Exception
                Throw New InvalidLicenseFileException("Ungültige Lizenzdatei", ex)
            End Try

            If Not verified Then Throw New InvalidLicenseFileException("Verifikation fehlgeschlagen")

            Dim decrypted = New XElement(dataElement)
            For Each leaf In decrypted.DescendantsAndSelf().Where(Function(x) Not x.HasElements).ToArray()
                leaf.Value = DecryptVigenere(leaf.Value, vigenereChiffre)
            Next
            Return decrypted
        End Function

        Private Shared Function DecryptVigenere(encrypted As String, key As String) As String
            Dim result As New StringBuilder(encrypted.Length)
            For i = 0 To encrypted.Length - 1
                Dim shift = AscW(key(i Mod key.Length))
                result.Append(ChrW((AscW(encrypted(i)) - shift + &H10000) Mod &H10000))
            Next
            Return result.ToString()
        End Function
    End Class
End Namespace
