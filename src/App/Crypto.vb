Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Text

Namespace Passwordstate
Public Class Crypto

    ''' <summary>
    ''' AES-256 in CBC mode with the key from the AESKey setting; the first 16 bytes are the IV.
    ''' Returns the UTF-8 text, or an empty string for an empty input.
    ''' </summary>
    Public Shared Function AES_Decrypt(ByVal encrypted As Byte()) As String
        If encrypted.Length = 0 Then Return ""
        Using aes As Aes = Aes.Create()
            aes.Key = Convert.FromBase64String(ConfigurationManager.AppSettings("AESKey"))
            aes.IV = encrypted.Take(16).ToArray()
            Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                Dim plain As Byte() = decryptor.TransformFinalBlock(encrypted, 16, encrypted.Length - 16)
                Return Encoding.UTF8.GetString(plain)
            End Using
        End Using
    End Function

End Class
End Namespace
