' Declares calls to list connected sessions, disconnect one by its string ID, and browse a user's
' session logs by username and log name; only GetSessions returns without a Task.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

Public Interface ISessionSr
    Function GetSessions() As ObjectResult(Of List(Of SessionInformation))
    Function DisconnectSession(ByVal sessionId As String) As Task(Of BooleanResult)

    Function ReadAvailableUserSessionLogs(ByVal username As String) As Task(Of ObjectResult(Of List(Of String)))
    Function ReadUserSessionLogItems(
                                  ByVal username As String,
                                  ByVal logName As String
                                 ) As Task(Of ObjectResult(Of List(Of AppLogItemStruct)))

End Interface
