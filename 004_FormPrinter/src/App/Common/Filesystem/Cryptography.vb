Imports System.Security.Cryptography
Imports System.Text

Namespace App.Common.Filesystem
   ''' <summary>
   ''' Encryption of values the settings file keeps (proxy user and password): AES with a key
   ''' derived from a fixed passphrase, a new IV per value in front of the cipher text, Base64.
   ''' </summary>
   Public NotInheritable Class Cryptography
      Private Shared ReadOnly Salt As Byte() = Encoding.UTF8.GetBytes("FormPrinter.Settings")
      Private Const Passphrase As String = "FormPrinter-Einstellungen"

      Private Sub New()
      End Sub

      Private Shared Function CreateAes() As Aes
         Dim aes = System.Security.Cryptography.Aes.Create()
         Using derive As New Rfc2898DeriveBytes(Passphrase, Salt, 1000)
            aes.Key = derive.GetBytes(32)
         End Using
         Return aes
      End Function

      Public Shared Function EncryptAES(plainText As String) As String
         Using aes = CreateAes()
            aes.GenerateIV()
            Using encryptor = aes.CreateEncryptor()
               Dim data = Encoding.UTF8.GetBytes(If(plainText, ""))
               Dim cipher = encryptor.TransformFinalBlock(data, 0, data.Length)
               Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
            End Using
         End Using
      End Function

      Public Shared Function DecryptAES(cipherText As String) As String
         Dim data = Convert.FromBase64String(cipherText)
         Using aes = CreateAes()
            Dim ivLength = aes.BlockSize \ 8
            aes.IV = data.Take(ivLength).ToArray()
            Using decryptor = aes.CreateDecryptor()
               Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, ivLength, data.Length - ivLength))
            End Using
         End Using
      End Function
   End Class
End Namespace
