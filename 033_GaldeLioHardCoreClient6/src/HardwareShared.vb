''' <summary>
''' Gathers constants shared by the v5 and v6 hardware service and its clients: endpoint address
''' pieces, configuration folder, file and root-node names, size limits, port defaults and protocol
''' strings. It also holds a few helpers. ProfilePath builds a per-profile folder under the
''' machine-wide common application data folder, TCPPortRange clamps a port number, and InitDebug
''' passes the process's command-line arguments to ___BRDebug.InitDebug.
''' </summary>
Public NotInheritable Class HardwareShared

    Public Const HWSERVICE_UPDATES_APP_ID As String = ""
    Public Const HWSERVICE_RAYGUN_APIKEY As String = "<raygun-api-key>"
    Public Const HWSERVICE_UPDATE_FEED_LOCATION As String = "https://updates.example/updates/apps/<update-app-id>"
    Public Const HWSERVICE_APPINSIGHTS_CONNSTR As String = "InstrumentationKey=<instrumentation-key>;IngestionEndpoint=https://uksouth-1.in.applicationinsights.azure.com/;LiveEndpoint=https://uksouth.livediagnostics.monitor.azure.com/"

    ''' <summary>
    ''' The scheme prefix and the per-version path suffixes are separate constants, so one prefix
    ''' serves both the v5 and v6 service paths.
    ''' </summary>
    Public Const ServerAddressPrefix = "net.tcp://"
    Public Const ServerAddressSuffixv5 = "/GaldeLio.HardwareService5"
    Public Const ServerAddressSuffixv6 = "/GaldeLio.HardwareService6"

    Public Const HW_CONFIG_DIR_NAME_V5 = "Hardware Service v5"
    Public Const HW_CONFIG_DIR_NAME_V6 = "Hardware Service v6"
    Public Const HW_CONFIG_ROOT_NODE_V5 = "galdeLio.HardwareService5"
    Public Const HW_CONFIG_ROOT_NODE_V6 = "galdeLio.HardwareService6"

    Public Const POSFACTOR As Single = 16383.75F

    Public Const InvalidClientHandle As UInteger = 666666
    Public Const HTTPClientHandleStub As UInteger = 123456

    Public Const MaxDevices As Integer = 1000
    Public Const MaxBmcmDevices As Integer = 10
    Public Const MaxLines As Integer = 100
    Public Const MaxClients As Integer = 256
    Public Const ConfigFilenamev5 = "HardwareService5.xml"
    Public Const ConfigFilenamev6 = "HardwareService6.xml"
    Public Const HardwareServiceName As String = "GaldeLio Hardware Service v6"
    Public Const DefaultPort As Integer = 12542
    Public Const RegistryKey As String = "SOFTWARE\GaldeLio\HardwareService v6"
    Public Const CommandTerminator As String = "|"
    Public Const PacketTerminator As String = vbCr
    Public Const DefaultAeqPort As Integer = 2001
    Public Const AeqCommand As String = "AEQ_RUN:"
    Public Const AeqAck As String = "AEQ_ACK:"
    ''' <summary>
    ''' Holds the same file name as ConfigFilenamev6.
    ''' </summary>
    Public Const ConfigFilename = "HardwareService6.xml"
    Public Const DefaultHttpPort = 9180

    Public Shared ReadOnly SharedHkcuRegistryKey As String = "SOFTWARE\GaldeLio\Profiles\(Shared)\Hardware Service v6"

    ''' <summary>
    ''' ProfileName is joined with &amp;, e.g. "Studio1" gives "...\GaldeLio\Profiles\Studio1".
    ''' Nothing gives a path ending in "Profiles\".
    ''' </summary>
    Public Shared ReadOnly Property ProfilePath(ProfileName As Object) As String
        Get
            ___BRDebug.EnterMethod()
            ' The base is the common application data folder, so every user on the machine gets
            ' the same path for a given profile name, and no trailing separator is added after a
            ' non-empty name.
            Dim path As String = CStr(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GaldeLio\Profiles\" & ProfileName)
            Dim message As String = "Profile path is " & path
            ___BRDebug.ExitMethod(message)
            Return path
        End Get
    End Property

    Public Enum LineChangeSourceEnum
        None
        User
        Service
        ServiceUserCallback
    End Enum

    ''' <summary>
    ''' Clamps to the TCP port range 0 to 65535: -5 gives 0, 70000 gives 65535, and 12542 passes
    ''' through. Value is ByRef but never assigned, so the caller's variable keeps what it held.
    ''' </summary>
    Friend Shared Function TCPPortRange(ByRef Value As Integer) As Integer
        If Value < 0 Then
            Return 0
        End If
        If Value > 65535 Then
            Return 65535
        End If
        Return Value
    End Function

    Public Shared Sub InitDebug(customFilePart As String)

        ' GetCommandLineArgs puts the program's own path first, so the list passed on is the full
        ' command line, not only the user's arguments.
        Dim Args = Environment.GetCommandLineArgs().ToList()
        ___BRDebug.InitDebug(customFilePart, Args)

    End Sub

End Class
