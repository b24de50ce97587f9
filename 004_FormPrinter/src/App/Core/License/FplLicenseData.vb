' Reads legacy binary license files. LoadLicense deserializes an FplLicenseData object through a
' restricted binder, checks a decrypted signature field and converts the decrypted fields into a
' SingleUserLicenseData. Every stored field is a Base64 string of AES ciphertext, and each private
' property decrypts its field on access through Decrypt. The binder maps the old serialized type
' name onto this class and refuses any other type.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Text
Imports FormPrinter.App.Common.License

Namespace App.Core.License
    <Serializable>
    Public Class FplLicenseData
        ''' <summary>
        ''' These are the raw encrypted values as stored in the file; binary deserialization matches
        ''' fields by name, so these names must stay unchanged.
        ''' </summary>
        Private _AnzahlLizenzen As String
        Private _Bemerkung As String
        Private _Edition As String
        Private _Erstellungsdatum As String
        Private _Fingerabdruck As String
        Private _RegistriertFür As String
        Private _Signatur As String

        Private ReadOnly Property LicenseCount() As Integer
            Get
                Return CInt(Decrypt(_AnzahlLizenzen))
            End Get
        End Property

        Private ReadOnly Property Comment() As String
            Get
                Dim comment_Renamed As String = Decrypt(_Bemerkung)
                ' Only the text between the first opening and first closing Public tag is exposed,
                ' so "x<Public>Hi</Public>" yields "Hi". If the tags are missing or out of order,
                ' the public comment stays empty, and the offset 8 skips the opening tag.
                Dim startIndex As Integer = comment_Renamed.IndexOf("<Public>", StringComparison.Ordinal)
                Dim endIndex As Integer = comment_Renamed.IndexOf("</Public>", StringComparison.Ordinal)
                Dim publicComment As String = ""
                If startIndex > -1 AndAlso endIndex > startIndex Then
                    startIndex += 8
                    publicComment = comment_Renamed.Substring(startIndex, endIndex - startIndex)
                End If
                Return publicComment
            End Get
        End Property

        Private ReadOnly Property Edition() As Integer
            Get
                Return CType(Decrypt(_Edition), Integer)
            End Get
        End Property

        Private ReadOnly Property StartDate() As Date?
            Get
                ' CDate parses with the current culture, so the stored date text must match it.
                Dim startDate_Renamed As New Date?(CDate(Decrypt(_Erstellungsdatum)))
                Return startDate_Renamed
            End Get
        End Property

        Private ReadOnly Property Key() As String
            Get
                Return Decrypt(_Fingerabdruck)
            End Get
        End Property

        Private ReadOnly Property RegistriertFür() As String
            Get
                Return Decrypt(_RegistriertFür)
            End Get
        End Property

        Private ReadOnly Property Signatur() As String
            Get
                Return Decrypt(_Signatur)
            End Get
        End Property

        Private Class VersionBinder
            Inherits SerializationBinder

            ''' <summary>
            ''' Redirects a serialized type named FormPrinter.Lizenzierung, from an assembly whose
            ''' name starts with this assembly's name, to this class. Any request that does not
            ''' resolve to FplLicenseData raises a SerializationException.
            ''' </summary>
            Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
                Dim tp As Type = Nothing
                Dim mayAssemblyFullName = Reflection.Assembly.GetExecutingAssembly().FullName
                Dim mayAssemblyName = Reflection.Assembly.GetExecutingAssembly().GetName().Name
                Dim mayTypeName = "FormPrinter.Lizenzierung"

                ' On a match the assembly is swapped for the current full name, so version
                ' differences in the file do not block resolution.
                If assemblyName.StartsWith(mayAssemblyName) And typeName = mayTypeName Then
                    assemblyName = mayAssemblyFullName
                    mayTypeName = GetType(FplLicenseData).FullName
                End If

                tp = Type.GetType(String.Format("{0}, {1}", mayTypeName, assemblyName))
                If tp IsNot GetType(FplLicenseData) Then
                    Throw New SerializationException("Unerwarteter Typ in der Lizenzdatei")
                End If
                Return tp
            End Function
        End Class

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Deserialization errors are wrapped in InvalidLicenseFileException, and a signature
        ''' mismatch raises the same exception type.
        ''' </summary>
        Public Shared Function LoadLicense(stream As Stream) As SingleUserLicenseData
            Dim deserializedData As FplLicenseData = Nothing
            Try
                Dim bf As BinaryFormatter = New BinaryFormatter()
                bf.Binder = New VersionBinder()
                deserializedData = CType(bf.Deserialize(stream), FplLicenseData)
            Catch ex As Exception
                Throw New InvalidLicenseFileException("Ungültige Lizenzdatei", ex)
            End Try
            ' The decrypted signature field must equal a fixed marker text.
            If deserializedData.Signatur <> "~Spacehero|Laika~" Then
                Throw New InvalidLicenseFileException("Verifikation fehlgeschlagen")
            End If
            Return deserializedData.GetLicenseData()
        End Function

        Private Function GetLicenseData() As SingleUserLicenseData
            Dim result As SingleUserLicenseData = New SingleUserLicenseData()
            result.LicenseCount = LicenseCount
            result.LicenseKey = Key
            result.EditionKey = Edition
            result.User = RegistriertFür
            result.Comment = Comment
            result.ValidFrom = StartDate
            ' Legacy files carry no end date, so the resulting license never expires by date.
            result.ValidTo = Nothing
            Return result
        End Function

        ''' <summary>
        ''' The first 16 bytes of the decoded Base64 are the IV and the rest is ciphertext. The key
        ''' is the MD5 hash of a fixed passphrase, which gives a 128-bit AES key. The buffer is
        ''' sized to the ciphertext, and the byte count returned by Read trims the unused tail.
        ''' </summary>
        Private Shared Function Decrypt(text As String) As String
            Dim AES As RijndaelManaged = New RijndaelManaged()
            Dim Hash_AES As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
            Dim encrypted As Byte()
            Dim hash As Byte()
            hash = Hash_AES.ComputeHash(Encoding.UTF8.GetBytes("**************************************************"))
            Hash_AES.Clear()
            encrypted = System.Convert.FromBase64String(text)
            Dim mem As MemoryStream = New MemoryStream(encrypted)
            Dim rgbiv(15) As Byte
            mem.Read(rgbiv, 0, 16)
            AES.IV = rgbiv
            AES.Key = hash
            Dim cs As CryptoStream = New CryptoStream(mem, AES.CreateDecryptor, CryptoStreamMode.Read)
            Dim DecryptedValue As Byte() = New Byte(CInt(mem.Length - 16) + 0) {}
            Dim l As Integer = cs.Read(DecryptedValue, 0, DecryptedValue.Length)
            cs.Close()
            AES.Clear()
            Return Encoding.UTF8.GetString(DecryptedValue, 0, l)
        End Function
    End Class
End Namespace
