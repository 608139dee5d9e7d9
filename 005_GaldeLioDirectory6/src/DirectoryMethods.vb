Imports System.Security.Cryptography
Imports Microsoft.IdentityModel.JsonWebTokens
Imports Microsoft.IdentityModel.Tokens

''' <summary>
''' Shared helpers of the Directory: security tokens and the category tree.
''' </summary>
Public Class DirectoryMethods

    Private Const TOKEN_CHARACTERS As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"

    ''' <summary>
    ''' The key that signs bearer tokens issued by this process.
    ''' </summary>
    Private Shared ReadOnly _SigningKey As New Lazy(Of SymmetricSecurityKey)(
        Function()
            Dim keyBytes(31) As Byte
            Using rng = RandomNumberGenerator.Create()
                rng.GetBytes(keyBytes)
            End Using
            Return New SymmetricSecurityKey(keyBytes)
        End Function)

    ''' <summary>
    ''' A random token of letters and digits.
    ''' </summary>
    Public Shared Function GenerateToken(length As Integer) As String
        If length <= 0 Then Return ""
        Dim chars(length - 1) As Char
        Dim buffer(3) As Byte
        Using rng = RandomNumberGenerator.Create()
            For i = 0 To length - 1
                rng.GetBytes(buffer)
                chars(i) = TOKEN_CHARACTERS(CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(TOKEN_CHARACTERS.Length)))
            Next
        End Using
        Return New String(chars)
    End Function

    ''' <summary>
    ''' A signed JSON web token holding the descriptor's claims, expiring at expiresUtc.
    ''' </summary>
    Public Shared Function GenerateBearerToken(descriptor As SecurityTokenDescriptor, expiresUtc As Date) As String
        If descriptor Is Nothing Then Throw New ArgumentNullException(NameOf(descriptor))
        Dim nowUtc = Date.UtcNow
        descriptor.IssuedAt = nowUtc
        descriptor.NotBefore = nowUtc
        descriptor.Expires = expiresUtc
        descriptor.SigningCredentials = New SigningCredentials(_SigningKey.Value, SecurityAlgorithms.HmacSha256)
        Return New JsonWebTokenHandler().CreateToken(descriptor)
    End Function

    ''' <summary>
    ''' Adds to parent the categories of the table whose ParentReference is parentReference, each with its own children.
    ''' </summary>
    Public Shared Sub FillDirectoryCategoriesFromDataTable(table As DataTable, parent As Category, parentReference As Integer)
        For Each row As DataRow In table.Rows
            Dim reference = CInt(row("Reference"))
            If reference = parentReference OrElse CInt(row("ParentReference")) <> parentReference Then Continue For
            Dim category As New Category With {
                .Reference = reference,
                .ParentReference = parentReference,
                .SortKey = If(IsDBNull(row("SortKey")), 0, CInt(row("SortKey"))),
                .Description = row("Description") & ""
            }
            parent.Categories.Add(category)
            FillDirectoryCategoriesFromDataTable(table, category, reference)
        Next
    End Sub

End Class
