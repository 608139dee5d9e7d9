Imports GaldeLio.Directory6

Namespace News.Database

    ''' <summary>
    ''' The connections a news database holds open beside its own: the Myriad database and the
    ''' directory it logs to, the shared settings, and who and where the current login is.
    ''' </summary>
    Public Interface IDatabaseConnection

        Property SharedSettings As SharedSettings
        Property MyriadDatabaseName As String
        Property DirectoryDatabase As DirectoryDatabase
        Property MyriadDatabase As MyriadDatabase
        ReadOnly Property CurrentLogin As String
        ReadOnly Property ComputerName As String

    End Interface

End Namespace
