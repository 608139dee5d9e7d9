Namespace Connections.Responses

    ''' <summary>
    ''' The possible result outcomes on trying to connect to a server containing a Myriad database
    ''' </summary>
    Public Enum ConnectResultEnum
        ''' <summary>
        ''' Ok is 0, so a result left at its default reads as success.
        ''' </summary>
        Ok = 0
        Retrying = 1
        CommunicationError = 108
        RetryableCommunicationError = 109

        InvalidParameter = 111

        InternalError = 114

        AuthenticationFailed = 151

        NetworkAddressNotFound = 201

        ''' <summary>
        ''' The version of Myriad server on the other end is older or newer than current program.
        ''' Eg. newer client connecting to older Myriad Splits server
        ''' </summary>
        ApplicationPermissionDenied = 501

        ''' <summary>
        ''' The user doesn't have, or has their permission removed for, connecting to a server
        ''' </summary>
        UserPermissionDenied = 502

        NoOpenDatabase = 1001


        NoOpenStation = 1101

        StationFeatureNotEnabled = 1105

        StationHasNoController = 1111

        ''' <summary>
        ''' UInt16.MaxValue is 65535, which fits in this Integer-based enum.
        ''' </summary>
        Cancelled = UInt16.MaxValue

        ' Members the callers use, numbered on from the ones above.
        AccessError = 65536
        AlreadyConnected = 65537
        NoResponse = 65539
        OnAirMyriadConnectFail = 65540
        OnAirMyriadDatabaseIncorrect = 65541
        SetAudioMediaEngineFail = 65542
        Success = 65543
        Connected = Success
        TimeoutError = 65544
        UnknownError = 65545

    End Enum

End Namespace
