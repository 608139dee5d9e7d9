''' <summary>
''' What a sign-in to Mixcloud returns: the access token and the account's name.
''' </summary>
Public Class LoginResult
  Public Property Token As String
  Public Property Name As String
End Class
