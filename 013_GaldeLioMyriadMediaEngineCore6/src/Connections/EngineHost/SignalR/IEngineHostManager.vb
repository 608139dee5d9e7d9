' Declares both sides of an engine-host link: the calls a client makes to set, read, stop or clear
' a fallback media list and to fetch play logs, and the callbacks the host raises back to that
' client.
Imports GaldeLio.Common6

Namespace Connections.EngineHost.SignalR
Public Interface IEngineHostManager

    Function SetFallbackMediaList(ByVal mediaList As MediaList) As Common6.BooleanResult
    Function ClearFallbackMediaList() As Common6.VoidResult
    Function GetFallbackMediaList() As Common6.ObjectResult(Of MediaList)
    Function GetFallbackListRunningState() As Common6.BooleanResult
    Function StopAndClearFallbackList() As Common6.VoidResult
    Function GetPlayLogs(ByVal clearPlayLogCache As Boolean) As Common6.ObjectResult(Of List(Of PlayHistory.PlayLogItem))
End Interface

''' <summary>
''' Inherits the per-player callbacks, so a host client also receives every player event.
''' </summary>
Public Interface IEngineHostManagerCallback
    Inherits Connections.SignalR.IRemoteMediaPlayerCallback
    Sub ServerTerminating()
    Sub SettingsChanged(ByVal settings As MediaEngineSettings)
    ''' <summary>
    ''' Only a count is pushed here, while the log items themselves come back from GetPlayLogs.
    ''' </summary>
    Sub PlayLogsAvailable(ByVal logCount As Integer)
    Sub FallbackMediaListRunningChanged(ByVal isListRunning As Boolean)
End Interface

End Namespace
