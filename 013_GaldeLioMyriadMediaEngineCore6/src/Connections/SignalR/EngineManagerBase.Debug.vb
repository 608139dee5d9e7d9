Namespace Connections.SignalR
    Partial Public MustInherit Class EngineManagerBase(Of T As Class)
        ''' <summary>
        ''' The debug level the hub calls log their entry and exit at.
        ''' </summary>
        Protected Const DEBUG_NORMAL As DebugMode = DebugMode.Normal
    End Class
End Namespace
