Imports GaldeLio.Common6

''' <summary>
''' Tests that the SQL Server named in a connection's settings answers, for the setup wizard's
''' checks of a server or LocalDB instance it found or installed.
''' </summary>
Friend Class SQLServerConnectionManager

    ''' <summary>
    ''' True when the server answers. A server that may still be starting (LocalDB starts on its
    ''' first connection) is given the longer wait.
    ''' </summary>
    Public Function TestSQLServerConnection(settings As SqlConnectionSettings, waitForServer As Boolean, silentMode As Boolean) As Boolean
        If settings Is Nothing Then Return False
        Return settings.TestServerConnection(If(waitForServer, 30, 10), silentMode)
    End Function

End Class
