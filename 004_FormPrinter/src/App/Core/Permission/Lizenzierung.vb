' Reads the older license.fpl format: a BinaryFormatter-serialized instance of this class whose
' string fields each hold Base64 text of a 16-byte IV followed by AES ciphertext. LoadLicense
' deserializes through VersionBinder and rejects the result unless the decrypted signature field
' equals a fixed marker. Every property decrypts its field on each read with the same derived key.
' This format carries no end date and always reports a Normal license type.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography

Namespace App.Core.Permission

    <Serializable()>
    Class Lizenzierung
        Implements Licensefile

        Public Shared Function CanLoadLicense() As Boolean
            Return File.Exists(My.Application.Info.DirectoryPath & "\license.fpl")
        End Function

        Public Shared Function LoadLicense() As Licensefile
            Dim FilePath As String = My.Application.Info.DirectoryPath & "\license.fpl"

            Dim Licence As Lizenzierung = Nothing
            ' Opening the file sits outside the Try, so a missing or locked file escapes as the
            ' raw IO exception.
            Using stream As New FileStream(FilePath, FileMode.Open, FileAccess.Read)
                Try
                    Dim formatter As New BinaryFormatter()
                    formatter.Binder = New VersionBinder()

                    Licence = DirectCast(formatter.Deserialize(stream), Lizenzierung)
                Catch ex As Exception
                    Throw New Licensefile.InvalidLicenseFileException("Ungültige Lizenzdatei", ex)
                End Try
            End Using
            ' The decrypted signature must match the fixed marker exactly; a field that cannot be
            ' decrypted throws its own exception here, unwrapped.
            If Licence.Signatur <> "~Sternfahrer|Bello~" Then Throw New Licensefile.InvalidLicenseFileException("Verifikation fehlgeschlagen")

            Return Licence
        End Function

        Private Class VersionBinder
            Inherits SerializationBinder

            ''' <summary>
            ''' Maps a type to this class only when the assembly name starts with the running
            ''' assembly's name and the type name is either FormPrinter.Lizenzierung or this class's
            ''' current full name.
            ''' </summary>
            Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
                Dim typeToDeserialize As Type = GetType(Lizenzierung)

                Dim exe As String = System.Reflection.Assembly.GetExecutingAssembly().GetName.Name
                Dim Tname As String = "FormPrinter.Lizenzierung"

                'Always use this version of your type
                'To get the right type in a serialized stream to be deserialized.
                If assemblyName IsNot Nothing AndAlso assemblyName.StartsWith(exe) AndAlso _
                   (typeName = Tname OrElse typeName = typeToDeserialize.FullName) Then
                    Return typeToDeserialize
                End If

                ' Any other type name stops deserialization, and LoadLicense wraps the exception
                ' as InvalidLicenseFileException.
                Throw New SerializationException("Unerwarteter Typ in Lizenzdatei: " & typeName)
            End Function
        End Class


        ''' <summary>
        ''' BinaryFormatter matches stored fields by these names, so renaming any of them stops
        ''' existing files from deserializing into this class.
        ''' </summary>
        Private _AnzahlLizenzen As String
        Private _Bemerkung As String
        Private _Edition As String
        Private _Erstellungsdatum As String
        Private _Fingerabdruck As String
        Private _RegistriertFür As String
        Private _Signatur As String

        ''' <summary>
        ''' The private constructor means instances come only from deserialization.
        ''' </summary>
        Private Sub New()
        End Sub

        Public ReadOnly Property LicenseCount() As Integer Implements Licensefile.LicenseCount
            Get
                Return CInt(Decrypt(_AnzahlLizenzen))
            End Get
        End Property

        Public ReadOnly Property Comment() As String Implements Licensefile.Comment
            Get
                Dim s, start, ende As String
                start = "<Public>"
                ende = "</Public>"
                s = Decrypt(_Bemerkung)
                Dim startIndex As Integer = s.IndexOf(start)
                Dim endIndex As Integer = s.IndexOf(ende)
                Dim returnValue As String = ""
                ' Text is returned only when an opening tag precedes a closing tag; the +8 skips
                ' the eight characters of "<Public>", so "x<Public>hi</Public>" gives start 9, end
                ' 11 and returns "hi".
                If startIndex > -1 AndAlso endIndex > startIndex Then
                    startIndex += 8
                    returnValue = s.Substring(startIndex, endIndex - startIndex)
                End If
                Return returnValue
            End Get
        End Property

        Public ReadOnly Property Edition() As Licensefile.Editionen Implements Licensefile.Edition
            Get
                Return CType(CInt(Decrypt(_Edition)), Licensefile.Editionen)
            End Get
        End Property

        Public ReadOnly Property EndDate() As Date? Implements Licensefile.EndDate
            Get
                ' With no end date, LicenseManager skips its expiry checks for this format.
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property IsDemo() As Boolean Implements Licensefile.IsDemo
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property LicenseType() As Licensefile.LicenseTypes Implements Licensefile.LicenseType
            Get
                Return Licensefile.LicenseTypes.Normal
            End Get
        End Property

        Public ReadOnly Property StartDate() As Date? Implements Licensefile.StartDate
            Get
                ' The creation date text is parsed by CDate using the current culture.
                Return CDate(Decrypt(_Erstellungsdatum))
            End Get
        End Property

        Public ReadOnly Property Key() As String Implements Licensefile.Key
            Get
                Return Decrypt(_Fingerabdruck)
            End Get
        End Property

        Public ReadOnly Property RegistriertFür() As String Implements Licensefile.RegistriertFür
            Get
                Return Decrypt(_RegistriertFür)
            End Get
        End Property

        Public ReadOnly Property Signatur() As String
            Get
                Return Decrypt(_Signatur)
            End Get
        End Property

        ''' <summary>
        ''' The key is the MD5 hash of a fixed UTF-8 string, which gives 16 bytes and so AES-128
        ''' under RijndaelManaged's default CBC mode with PKCS7 padding.
        ''' </summary>
        Private Function Decrypt(ByVal text As String) As String
            Dim aesKey, IV As Byte()
            Dim RM As New RijndaelManaged()
            Dim size As Integer = 16

            Dim MD5_ As New MD5CryptoServiceProvider()
            aesKey = MD5_.ComputeHash(System.Text.Encoding.UTF8.GetBytes("**************************************************"))
            MD5_.Clear()  'gewipe ;)

            Dim buff As Byte() = System.Convert.FromBase64String(text)
            Dim ms As New MemoryStream(buff)

            IV = New Byte(15) {}
            ' The first 16 decoded bytes are the IV and the rest is ciphertext.
            ms.Read(IV, 0, size)
            RM.IV = IV
            RM.Key = aesKey

            Dim cs As New CryptoStream(ms, RM.CreateDecryptor(), CryptoStreamMode.Read)
            ' VB sizes arrays by upper bound, so 48 decoded bytes give 32 ciphertext bytes and a
            ' 33-byte buffer; decryptCount, not the buffer length, decides how much text is
            ' returned.
            buff = New Byte(CInt(ms.Length - size)) {}
            Dim decryptCount As Integer = cs.Read(buff, 0, buff.Length)
            cs.Close()
            RM.Clear()  'gewipe ;)

            Return System.Text.Encoding.UTF8.GetString(buff, 0, decryptCount)
        End Function

    End Class
End Namespace
