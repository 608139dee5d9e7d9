' AES (CBC) encryption of the secrets the Credentials table stores (SecretVersion 1): the secret
' is encrypted with the key set below and written as Base64.
Namespace Crypto
    Public NotInheritable Class CryptoAesCbc

        Private Const CRYPTO_PASSWORD As String = "<CREDENTIALS_CRYPTO_PASSWORD>"
        Private Const CRYPTO_SALT As String = "<CREDENTIALS_CRYPTO_SALT>"
        Private Const CRYPTO_INIT_VECTOR As String = "<CREDENTIALS_CRYPTO_IV>"

        Private Sub New()
        End Sub

        Public Shared Function EncryptString(plainText As String) As String
            Return CryptoAES.Encrypt(plainText, CRYPTO_PASSWORD, CRYPTO_SALT, CRYPTO_INIT_VECTOR)
        End Function

        Public Shared Function DecryptString(cipherText As String) As String
            Return CryptoAES.Decrypt(cipherText, CRYPTO_PASSWORD, CRYPTO_SALT, CRYPTO_INIT_VECTOR)
        End Function

    End Class
End Namespace
