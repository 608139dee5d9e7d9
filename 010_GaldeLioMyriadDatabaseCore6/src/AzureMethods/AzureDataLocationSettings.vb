' Plain holder for a data location, its HTTP form, and a user name and password.
Namespace AzureMethods
    Public Class AzureDataLocationSettings
        Public Property dataLocation As String
        Public Property dataLocationHttp As String
        Public Property dataUsername As String
        Public Property dataPassword As String
    End Class
End Namespace
