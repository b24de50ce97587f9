' Reads license.fplx from the application directory and checks an RSA signature, made with a
' bundled public key, over the concatenated text of its data elements. It then exposes the decoded
' fields through the Licensefile interface. The private constructor does all loading and
' verification, so LoadLicense is the only way to get an instance, and it throws on failure. The
' edition is decoded once in the constructor, while every other property decodes its element from
' the kept XElement with the shared Vigenere key on each read. SaveNewLicense writes a file and
' then runs the same load path to accept or reject it.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Linq
Imports FormPrinter.App.Common

Namespace App.Core.Permission

    Class FPLX_LicenseFile
        Implements Licensefile

        ''' <summary>
        ''' The path is fixed next to the executable, so CanLoadLicense, LoadLicense and
        ''' SaveNewLicense all read or write this one file.
        ''' </summary>
        Private Shared ReadOnly FilePath As String = String.Concat(My.Application.Info.DirectoryPath, "\license.fplx")
        ''' <summary>
        ''' Every field inside the data element is decoded with this key through
        ''' Filesystem.Cryptography.DecryptVigenere, so files encoded with a different key decode to
        ''' different text.
        ''' </summary>
        Private Const vigenerChiffre As String = "Ein Leben ohne Hund ist möglich, aber sinnlos."
        ''' <summary>
        ''' Root element of the loaded file, kept for the property getters; it is set to Nothing
        ''' when loading or verification fails.
        ''' </summary>
        Private FileData As XElement
        Private _Edition As Licensefile.Editionen

        Private Sub New()
            ' The empty namespace makes GetName match unqualified element names such as "data" and
            ' "verification".
            Dim Data As XNamespace = ""
            Dim verified As Boolean
            ' The load sits outside the Try, so a missing or malformed file surfaces as the raw IO
            ' or XML exception, not as InvalidLicenseFileException.
            FileData = XElement.Load(FilePath)

            Try
                Dim rsaAlg As New RSACryptoServiceProvider()
                rsaAlg.FromXmlString(My.Resources.public_key_fp_license) ' Public Key importieren

                'Signatur auslesen
                Dim sb As New StringBuilder()
                ' The signed text is the Value of every top-level data element, which includes all
                ' descendant text in document order, so reordering or regrouping child elements
                ' changes the bytes being verified.
                For Each xe As XElement In FileData.Elements(Data.GetName("data"))
                    sb.Append(xe.Value)
                Next
                Dim stringtoverify As Byte() = Encoding.UTF8.GetBytes(sb.ToString)

                'prüfen
                verified = rsaAlg.VerifyData(stringtoverify, New SHA1CryptoServiceProvider(), Convert.FromBase64String( _
                                 FileData.Elements(Data.GetName("verification")).Value))
                ' VerifyData hashes with SHA1 and returns False for a wrong signature, while a
                ' malformed Base64 verification value throws; both cases end in the Catch below.
                If verified = False Then Throw New Licensefile.InvalidLicenseFileException("Verifikation fehlgeschlagen")

                ' The decoded edition is a number string converted through Decimal to Editionen,
                ' so "1" gives Professional; because it is decoded here, a bad edition fails the
                ' whole load.
                _Edition = CDec(Filesystem.Cryptography.DecryptVigenere(FileData.Elements(Data.GetName("data")).Elements(Data.GetName("edition")).Value, vigenerChiffre))
            Catch ex As Exception
                ' The Catch also receives the verification failure thrown above, so every failure
                ' leaves as one InvalidLicenseFileException with the original as inner exception.
                FileData = Nothing
                Throw New Licensefile.InvalidLicenseFileException("Ungültige Lizenzdatei", ex)
            End Try
        End Sub

#Region " Load and Save "
        ''' <summary>
        ''' Each call builds a new instance and rereads and re-verifies the file; nothing is cached.
        ''' </summary>
        Public Shared Function LoadLicense() As Licensefile
            Return New FPLX_LicenseFile()
        End Function


        Public Shared Function CanLoadLicense() As Boolean
            Return File.Exists(FilePath)
        End Function

        ''' <summary>
        ''' The new data overwrites the file before it is tested, and the file is deleted if the
        ''' test load fails, so a previous license at this path is gone either way once a new one is
        ''' rejected.
        ''' </summary>
        Public Shared Sub SaveNewLicense(ByVal LicenseData As XElement)
            LicenseData.Save(FilePath)
            Try
                LoadLicense()
            Catch ex As Exception
                File.Delete(FilePath) 'Bei ungültiger Lizenzdatei
                Throw New Licensefile.InvalidLicenseFileException("Ungültige Lizenzdatei")
            End Try
        End Sub
#End Region
        Private Shared Function DecryptVigenere(ByVal verschlüsselt As String) As String
            Return Filesystem.Cryptography.DecryptVigenere(verschlüsselt, vigenerChiffre)
        End Function

        Public ReadOnly Property Comment() As String Implements Licensefile.Comment
            Get
                Dim Data As XNamespace = ""
                Return DecryptVigenere(FileData.Elements(Data.GetName("data")).Elements(Data.GetName("comment")).Value)
            End Get
        End Property

        Public ReadOnly Property Edition() As Licensefile.Editionen Implements Licensefile.Edition
            Get
                Return _Edition
            End Get
        End Property

        Public ReadOnly Property EndDate() As Date? Implements Licensefile.EndDate
            Get
                Dim Data As XNamespace = ""
                Dim s As String = DecryptVigenere(FileData.Elements(Data.GetName("data")).Elements(Data.GetName("enddate")).Value)
                If s = "" Then
                    ' An empty decoded string yields no end date, which LicenseManager.Load treats
                    ' as skipping all expiry checks; any other text is parsed by CDate using the
                    ' current culture.
                    EndDate = Nothing
                Else
                    EndDate = CDate(s)
                End If
            End Get
        End Property

        Public ReadOnly Property IsDemo() As Boolean Implements Licensefile.IsDemo
            Get
                ' Licenses in this format never report as demo.
                Return False
            End Get
        End Property

        Public ReadOnly Property LicenseType() As Licensefile.LicenseTypes Implements Licensefile.LicenseType
            Get
                Dim Data As XNamespace = ""
                ' The decoded text is a number mapped onto LicenseTypes, so "2" gives
                ' LimitedToPayment.
                Return CType(CDec(DecryptVigenere(FileData.Elements(Data.GetName("data")).Elements(Data.GetName("licensetype")).Value)), Licensefile.LicenseTypes)
            End Get
        End Property

        Public ReadOnly Property Key() As String Implements Licensefile.Key
            Get
                Dim Data As XNamespace = ""
                Return DecryptVigenere(FileData.Elements(Data.GetName("data")).Elements(Data.GetName("key")).Value)
            End Get
        End Property

        Public ReadOnly Property LicenseCount() As Integer Implements Licensefile.LicenseCount
            Get
                Dim Data As XNamespace = ""
                ' A non-numeric value throws here, on read, rather than when the file is loaded.
                Return CDec(DecryptVigenere(FileData.Elements(Data.GetName("data")).Elements(Data.GetName("licensecount")).Value))
            End Get
        End Property

        Public ReadOnly Property RegistriertFür() As String Implements Licensefile.RegistriertFür
            Get
                Dim Data As XNamespace = ""
                Return CType(DecryptVigenere(FileData.Elements(Data.GetName("data")).Elements(Data.GetName("user")).Value), String)
            End Get
        End Property


        Public ReadOnly Property StartDate() As Date? Implements Licensefile.StartDate
            Get
                Dim Data As XNamespace = ""
                ' The decoded number is handed to the Date(Long) constructor, which reads it as
                ' 100-nanosecond ticks counted from the start of year 1.
                Dim startDateUnix As Int64 = CLng(DecryptVigenere(FileData.Elements(Data.GetName("data")).Elements(Data.GetName("startdate")).Value))

                Dim startDateNET As New Date(startDateUnix)
                Return startDateNET
            End Get
        End Property

    End Class

End Namespace
