Imports GaldeLio.MyriadDatabaseCore6

Namespace Capture

    ''' <summary>
    ''' What the capture engine works with, as the program has opened it: the profile, where it
    ''' logs, the news database and the shared settings.
    ''' </summary>
    Public Class NewsCaptureContext
        Public Property ProfileName As String
        Public Property LoggingBasePath As String
        Public Property NewsDatabase As MyriadNewsDatabaseCore6.Database.NewsDatabase
        Public Property SharedSettings As SharedSettings
        Public Property AzureSettings As AzureMethods.AzureStorage.AzureSettings
    End Class

End Namespace
