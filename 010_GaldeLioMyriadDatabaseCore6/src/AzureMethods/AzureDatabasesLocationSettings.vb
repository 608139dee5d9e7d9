' Plain holder for SQL Server settings: instance, login, password, and the names of the main and
' directory databases.
Namespace AzureMethods
    Public Class AzureDatabasesLocationSettings
        Public Property sqlServerInstance As String
        Public Property sqlLoginName As String
        Public Property sqlPassword As String
        Public Property databaseName As String
        Public Property directoryDatabaseName As String
    End Class
End Namespace
