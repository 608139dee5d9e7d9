' AES encryption of the passwords and keys that settings store: the text is encrypted with a key
' derived from a pass phrase and a salt, and written as Base64.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public NotInheritable Class CryptoAES

    Private Const KEY_ITERATIONS As Integer = 1000

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Encrypts plainText. Nothing or an empty text gives an empty text.
    ''' </summary>
    Public Shared Function Encrypt(plainText As String, passPhrase As String, saltValue As String, initVector As String) As String
        If String.IsNullOrEmpty(plainText) Then Return ""
        Using aes As Aes = CreateAes(passPhrase, saltValue, initVector),
              encryptor As ICryptoTransform = aes.CreateEncryptor(),
              output As New MemoryStream()
            Using cryptoStream As New CryptoStream(output, encryptor, CryptoStreamMode.Write)
                Dim plainBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
                cryptoStream.Write(plainBytes, 0, plainBytes.Length)
                cryptoStream.FlushFinalBlock()
            End Using
            Return Convert.ToBase64String(output.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' Decrypts a text written by Encrypt with the same pass phrase, salt and vector. Nothing or an
    ''' empty text gives an empty text; text that is not such a cipher text throws.
    ''' </summary>
    Public Shared Function Decrypt(cipherText As String, passPhrase As String, saltValue As String, initVector As String) As String
        If String.IsNullOrEmpty(cipherText) Then Return ""
        Dim cipherBytes As Byte() = Convert.FromBase64String(cipherText)
        Using aes As Aes = CreateAes(passPhrase, saltValue, initVector),
              decryptor As ICryptoTransform = aes.CreateDecryptor(),
              input As New MemoryStream(cipherBytes),
              cryptoStream As New CryptoStream(input, decryptor, CryptoStreamMode.Read),
              reader As New StreamReader(cryptoStream, Encoding.UTF8)
            Return reader.ReadToEnd()
        End Using
    End Function

    Private Shared Function CreateAes(passPhrase As String, saltValue As String, initVector As String) As Aes
        ' The salt is padded to the eight bytes the key derivation needs; the vector text of any
        ' length is reduced to the sixteen bytes of an AES block.
        Dim saltBytes As Byte() = Encoding.UTF8.GetBytes((If(saltValue, "")).PadRight(8, "."c))
        Dim aes As Aes = Aes.Create()
        Using keyBytes As New Rfc2898DeriveBytes(If(passPhrase, ""), saltBytes, KEY_ITERATIONS)
            aes.Key = keyBytes.GetBytes(32)
        End Using
        Using md5 As MD5 = MD5.Create()
            aes.IV = md5.ComputeHash(Encoding.UTF8.GetBytes(If(initVector, "")))
        End Using
        aes.Mode = CipherMode.CBC
        aes.Padding = PaddingMode.PKCS7
        Return aes
    End Function

End Class
