' Configures the inherited EncryptedLicenseProvider with fixed license parameters and a per-user
' license file path, both passed to its constructor on every construction.
Imports GaldeLio.Common6.Common
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.Common

Public Class DBCoreLicenseProvider
    Inherits EncryptedLicenseProvider

    ''' <summary>
    ''' One XML string joined at compile time, holding the product name, an RSA public key, two
    ''' signatures, a key strength and a text encoding.
    ''' </summary>
    Private Const LICENSE_PARAMETERS As String =
"<EncryptedLicenseParameters>" &
"  <ProductName>GaldeLio.MyriadDatabaseCore6</ProductName>" &
"  <RSAKeyValue>" &
"    <Modulus>tpB8JW/D3CCg2tpecV/xdjeBrqbsCvM/sIGbsI/0iv2yzdYzPqvgca8PzZ2LMktzLEUrlpSDuUK45yVD8KLhPLlKdrN3DNpZOzPrjUGnqx+LmBDcNfucyR14uNfgCdlIptKs8rHqO7m8mP0JG/Wdu6HvdbDFpbO+hD5/jdPjzBk=</Modulus>" &
"    <Exponent>AQAB</Exponent>" &
"  </RSAKeyValue>" &
"  <DesignSignature>sLychoMtJ53bYUR2SVvUwyWtqQRCcNIGoydrqSgU4/0DI69/GXdjqtFW2mWM22libJRjUzfomafa+5dWWmf/ZsE537t6hyCRK4sQLvRJ25TzG6WkH+UZLVUFzxGP58Wcn+rcAdJjaUK4BcS0wyJguwv9jEMsh0PoWpKCetS4uJo=</DesignSignature>" &
"  <RuntimeSignature>SeWNhAMRT7fqAiQgYCy7ASDMeGTSng2axuX2CM0EeA7NWZl/qwwqKLqMZO3xT/Uzbzkn/w7ISn6ZZbZ17nZweu+6uUI9xyb8u/eS/iUDXTdGGQ5IdyI8Kw2Sgj5fxQX+7g612kT5oXVlwYzazFP5A03WWoshO7hVMBCKKDHhQcc=</RuntimeSignature>" &
"  <KeyStrength>7</KeyStrength>" &
"  <TextEncoding>Base32</TextEncoding>" &
"</EncryptedLicenseParameters>"

    ''' <summary>
    ''' Shared field built once per process from the current user's local application data folder,
    ''' so each user account has its own license file.
    ''' </summary>
    Private Shared _LicenseFile As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\GaldeLio\DeveloperLicenses\GaldeLio.MyriadDatabaseCore6.lic"

    Public Sub New()
        MyBase.New(LICENSE_PARAMETERS, _LicenseFile)
    End Sub

End Class
