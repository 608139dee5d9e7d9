Imports System.ComponentModel

Namespace Connections

    ''' <summary>
    ''' The type of server being connected to
    ''' </summary>
    Public Enum ConnectionTypeEnum
        ''' <summary>
        ''' Unknown is 0, so an unset connection type reads as Unknown.
        ''' </summary>
        Unknown = 0
        <Description("VALVINOR Encoder v1")> BREncoder1 = 1
        MyriadSplits = 2
        MyriadOCP4 = 3 'old Commander
        <Description("Myriad OCP")> MyriadOCP6 = 4 'replaced Commander
        RemoteDatabase = 101

        ' Members the callers use, numbered on from the ones above.
        BasicConnection = 102
        DbConnection = RemoteDatabase
        Encoder = 104
        None = 105
        Ocp = 106
        RemoteBroadcastManager = RemoteDatabase
        RemoteSchedule = RemoteDatabase
        Split = 109
        Undefined = 110
        VirtualDatabase = 111
        eEncoder = 112
        eOcpDisplayUnit = 113
        eRemoteDatabase = RemoteDatabase
        AzureServiceBusOutgoing = 115

    End Enum

End Namespace
