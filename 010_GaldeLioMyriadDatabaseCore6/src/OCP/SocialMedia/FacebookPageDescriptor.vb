' Plain record of a Facebook page's ID, name and access token, the token's expiry in UTC, and
' whether that token is stored encrypted.
Imports System.Diagnostics

Namespace OCP.SocialMedia
    <DebuggerDisplay("{PageName}")>
    Public Class FacebookPageDescriptor
        Public Property PageId As String
        Public Property PageName As String
        Public Property AccessToken As String
        Public Property ExpiryDateUtc As Date
        Public Property IsTokenEncrypted As Boolean
    End Class
End Namespace
