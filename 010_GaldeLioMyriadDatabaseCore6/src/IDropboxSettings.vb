' Declares the stored Dropbox account identity, OAuth tokens with a UTC expiry, the target folder
' path, and a Cursor string.
Imports GaldeLio.MyriadCore6

Public Interface IDropboxSettings
    Property AccountId As String
    Property AccountName As String
    Property AccountEmail As String
    Property AccessToken As String
    Property RefreshToken As String
    Property TokenExpiryUtc As Date
    Property DropboxPath As String
    Property Cursor As String
End Interface
