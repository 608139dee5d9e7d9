Imports GaldeLio.Common6.Settings
Imports GaldeLio.Common6

Namespace Connections

    ''' <summary>
    ''' The type of client application making the connection
    ''' </summary>
    Public Enum ClientApplicationTypeEnum
        ''' <summary>
        ''' PlayoutRemote is 0, so an unset value of this type reads as PlayoutRemote. Numbers are
        ''' explicit and spaced, so changing one changes stored meanings.
        ''' </summary>
        PlayoutRemote = 0
        PlayoutRemoteViaRes = 102
        PlayoutQAESmartTransfer = 101
        ResClient = 151
        Anywhere = 201
        AnywhereViaRes = 302
        BroadcastDotRadio = 401
        CommandLineUtility = 451
        ReplicationUi = 461
        AutomatedReplication = 471
        SplitSlave = 501

        ' Members the callers use, numbered on from the ones above.
        AnywhereServer = 502
        AppRemoteReplication = 503
        GaldeLio_MyriadSchedule = 504
        MyriadPlayout = 505
        Playout = 506
        SecondaryPlayout = 507

    End Enum


    ''' <summary>
    ''' The type of client app that makes a database connection
    ''' </summary>
    Public Enum ClientSoftwareTypeEnum
        ''' <summary>
        ''' Other is 0, so an unset value reads as Other.
        ''' </summary>
        Other = 0
        MyriadAnywhere = 10
        MyriadAnywhereCloud = 20
        MyriadPlayoutRemote = 30
    End Enum

End Namespace
