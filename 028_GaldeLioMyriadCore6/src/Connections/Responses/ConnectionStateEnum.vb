Namespace Connections.Responses

    ''' <summary>
    ''' The current status of a client connection
    ''' </summary>
    Public Enum ConnectionStateEnum

        ''' <summary>
        ''' no connection
        ''' </summary>
        Closed

        ''' <summary>
        ''' trying to connect
        ''' </summary>
        Connecting

        ''' <summary>
        ''' communication fault with server which is expected to resolve itself; client is trying to reconnect
        ''' </summary>
        Retrying

        ''' <summary>
        ''' open
        ''' </summary>
        Connected

        ''' <summary>
        ''' communication fault
        ''' </summary>
        Faulted

        ' Members the callers use, numbered on from the ones above.
        Broken = 5
        Disconnected = 6
        Ready = 7

    End Enum

End Namespace
