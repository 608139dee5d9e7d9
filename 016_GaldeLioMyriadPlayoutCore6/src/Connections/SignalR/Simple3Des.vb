Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Triple DES over text with a shared key string (the Remote Edit Server uses the connection's
''' id): key and IV are taken from the SHA-1 hash of the key, the text is UTF-16, the cipher text
''' Base64.
''' </summary>
Friend NotInheritable Class Simple3Des

    Private ReadOnly _TripleDes As New TripleDESCryptoServiceProvider

    Public Sub New(key As String)
        _TripleDes.Key = TruncateHash(key, _TripleDes.KeySize \ 8)
        _TripleDes.IV = TruncateHash("", _TripleDes.BlockSize \ 8)
    End Sub

    Private Shared Function TruncateHash(key As String, length As Integer) As Byte()
        Using sha1 As New SHA1CryptoServiceProvider
            Dim hash() As Byte = sha1.ComputeHash(Encoding.Unicode.GetBytes(If(key, "")))
            ReDim Preserve hash(length - 1)
            Return hash
        End Using
    End Function

    Public Function EncryptData(plainText As String) As String
        Dim plainBytes() As Byte = Encoding.Unicode.GetBytes(If(plainText, ""))
        Using ms As New IO.MemoryStream
            Using encStream As New CryptoStream(ms, _TripleDes.CreateEncryptor(), CryptoStreamMode.Write)
                encStream.Write(plainBytes, 0, plainBytes.Length)
                encStream.FlushFinalBlock()
                Return Convert.ToBase64String(ms.ToArray)
            End Using
        End Using
    End Function

    Public Function DecryptData(encryptedText As String) As String
        Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedText)
        Using ms As New IO.MemoryStream
            Using decStream As New CryptoStream(ms, _TripleDes.CreateDecryptor(), CryptoStreamMode.Write)
                decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
                decStream.FlushFinalBlock()
                Return Encoding.Unicode.GetString(ms.ToArray)
            End Using
        End Using
    End Function

End Class
