Imports System.ComponentModel

''' <summary>
''' Codes start at 100, so an unset field is neither OK nor any other member. OK has no Description
''' and displays as "OK"; the others display their spaced text.
''' </summary>
Public Enum HardwareReturnCodeEnum

    OK = 100          'All done
    <Description("Device Not Available")> DeviceNotAvailable = 101   'The device specified is not Enabled and connected
    <Description("Line Not Available")> LineNotAvailable = 102   'The line being acted on does not exist or has been disabled
    <Description("Too Many Clients")> TooManyClients = 103
    <Description("Already Subscribed")> AlreadySubscribed = 104
    <Description("Not Subscribed")> NotSubscribed = 105
    <Description("Not Registered")> NotRegistered = 106
    <Description("Already Registered")> AlreadyRegistered = 107
    <Description("Communication Error")> CommunicationError = 108
    <Description("Configuration Not Found")> ConfigurationNotFound = 109
    <Description("Invalid Registration Key")> InvalidRegistrationKey = 110
    <Description("Invalid Parameter")> InvalidParameter = 111
    <Description("Not An Input Line")> NotAnInputLine = 112
    <Description("Not An Output Line")> NotAnOutputLine = 113
    <Description("Internal Error")> InternalError = 114
    <Description("Heartbeat Line Not Registered")> HeartbeatLineNotRegistered = 115
    <Description("Timed Out")> TimedOut = 116
    <Description("Permission Denied")> PermissionDenied = 117

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    ConnectionSuccessful = OK

End Enum
