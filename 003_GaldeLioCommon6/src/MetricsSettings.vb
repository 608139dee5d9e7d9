Imports System.ComponentModel

''' <summary>
''' Telemetry settings under SOFTWARE\GaldeLio\Metrics. They are read from HKEY_LOCAL_MACHINE when
''' that key exists or is forced, otherwise from HKEY_CURRENT_USER. PropertyChanged is raised only
''' when a value actually changes.
''' </summary>
Public Class MetricsSettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The User Level tells how much telemetry data to send. If IsLocalMachineSetting=TRUE, this level is determined machine-wide;
    ''' otherwise it is determined based upon this user only.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UserLevel As UserLevelEnum
        Get
            Return _UserLevel
        End Get
        Private Set(value As UserLevelEnum)
            If Not _UserLevel.Equals(value) Then
                _UserLevel = value
                NotifyPropertyChanged("UserLevel")
            End If
        End Set
    End Property
    Private _UserLevel As UserLevelEnum

    ''' <summary>
    ''' Stored as the DWORD "UserLevel". A missing value reads as 0, which is Default.
    ''' </summary>
    Public Enum UserLevelEnum
        [Default] = 0
        InternalTester = 64
        ExternalTester = 256
        Developer = 8192
        Normal = [Default]
    End Enum

    Public ReadOnly Property IsLocalMachineSettingForced As Boolean
        Get
            Return _IsLocalMachineSettingForced
        End Get
    End Property
    Private ReadOnly _IsLocalMachineSettingForced As Boolean

    ''' <summary>
    ''' Gets TRUE if the settings have been found machine-wide, or the local machine settings were forced.
    ''' Otherwise, the usage data being collected is specific to this particular user.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsLocalMachineSetting As Boolean
        Get
            Return _IsLocalMachineSetting
        End Get
        Private Set(value As Boolean)
            If Not _IsLocalMachineSetting.Equals(value) Then
                _IsLocalMachineSetting = value
                NotifyPropertyChanged("IsLocalMachineSetting")
            End If
        End Set
    End Property
    Private _IsLocalMachineSetting As Boolean

    ''' <summary>
    ''' Set to prefix all User IDs. Usually set to "{USERNAME}.{USERDOMAINNAME}.{MACHINENAME}.". All braces are
    ''' replaced with the accompanying property: USERNAME, USERDOMAINNAME, MACHINENAME.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserIdPrefix As String
        Get
            Return _UserIdPrefix
        End Get
        Set(value As String)
            ' The Nothing check guards the Equals call. While the field is Nothing, any assignment
            ' is stored and notified.
            If _UserIdPrefix Is Nothing OrElse Not _UserIdPrefix.Equals(value) Then
                _UserIdPrefix = value
                NotifyPropertyChanged("UserIdPrefix")
            End If
        End Set
    End Property
    Private _UserIdPrefix As String

    ''' <summary>
    ''' Gets the session ID. This can be used for user settings, and can (if collecting this data) be used to track user sessions across software and any other
    ''' session-tracking services. It does NOT include information that can identify the user.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SessionId As String = Guid.NewGuid.ToString

    ''' <summary>
    ''' Gets the User ID. This does NOT include information that can identify the user. This usually consists of a GUID.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UserId As String
        Get
            Return _UserId
        End Get
        Private Set(value As String)
            If _UserId Is Nothing OrElse Not _UserId.Equals(value) Then
                _UserId = value
                NotifyPropertyChanged("UserId")
            End If
        End Set
    End Property
    Private _UserId As String

    ''' <summary>
    ''' The value is written as given, to the same hive ReloadSettings reads. ReloadSettings later
    ''' puts the expanded prefix in front of whatever is stored.
    ''' </summary>
    Public Sub SetUserId(userId As String, writeToRegistry As Boolean)
        Me.UserId = userId
        If writeToRegistry Then
            BRRegistry.WriteString(If(Me.IsLocalMachineSetting, BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, BRRegistry.HiveConstants.HKEY_CURRENT_USER), "SOFTWARE\GaldeLio\Metrics", "UserId", userId, "")
        End If
    End Sub

    Public Enum IsEnabledEnum
        ''' <summary>
        ''' No recognized value in the registry. Assume a value by testing.
        ''' </summary>
        ''' <remarks></remarks>
        Assumed = -1
        ''' <summary>
        ''' Disabled due to registry value.
        ''' </summary>
        ''' <remarks></remarks>
        Disabled = 0
        ''' <summary>
        ''' Enabled due to registry value.
        ''' </summary>
        ''' <remarks></remarks>
        Enabled = 1
        Yes = Enabled
        No = Disabled
    End Enum
    ''' <summary>
    ''' Overrides the setting based upon the UserLevel. If set, this setting will be used instead. Set to IsEnabledEnum.Assumed to use UserLevel setting instead.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsEnabled As IsEnabledEnum
        Get
            Return _IsEnabled
        End Get
        Set(value As IsEnabledEnum)
            If Not _IsEnabled.Equals(value) Then
                _IsEnabled = value
                NotifyPropertyChanged("IsEnabled")
            End If
        End Set
    End Property
    Private _IsEnabled As IsEnabledEnum = IsEnabledEnum.Assumed

    ''' <summary>
    ''' Settings load right away, so a new instance already reflects the registry.
    ''' </summary>
    Friend Sub New(forceLocalMachineSettings As Boolean)
        _IsLocalMachineSettingForced = forceLocalMachineSettings
        ReloadSettings()
    End Sub

    ''' <summary>
    ''' This reloads the settings that get loaded at startup.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReloadSettings()
        ' The hive is chosen first because every read below uses it.
        If Me.IsLocalMachineSettingForced Or BRRegistry.KeyExists(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio\Metrics") = BRRegistry.KeyExistsReturnCode.Exists Then
            Me.IsLocalMachineSetting = True
        Else
            Me.IsLocalMachineSetting = False
        End If

        Me.UserIdPrefix = BRRegistry.ReadString(If(Me.IsLocalMachineSetting, BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, BRRegistry.HiveConstants.HKEY_CURRENT_USER), "SOFTWARE\GaldeLio\Metrics", "UserIdPrefix", "")

        ' The DWORD is stored as the enum without validation, so numbers outside UserLevelEnum are
        ' kept as they are.
        Me.UserLevel = BRRegistry.ReadDWord(If(Me.IsLocalMachineSetting, BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, BRRegistry.HiveConstants.HKEY_CURRENT_USER), "SOFTWARE\GaldeLio\Metrics", "UserLevel", 0&)

        ' Get the UniqueID for this 
        Dim userId As String = BRRegistry.ReadString(If(Me.IsLocalMachineSetting, BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, BRRegistry.HiveConstants.HKEY_CURRENT_USER), "SOFTWARE\GaldeLio\Metrics", "UserId", "")
        ' On first run there is no stored ID, so a GUID is generated and written back for later
        ' runs to reuse.
        If String.IsNullOrEmpty(userId) Then
            userId = Guid.NewGuid.ToString
            BRRegistry.WriteString(If(Me.IsLocalMachineSetting, BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, BRRegistry.HiveConstants.HKEY_CURRENT_USER), "SOFTWARE\GaldeLio\Metrics", "UserId", userId, "")
        End If

        ' Set Prefix
        Dim userIdPrefix As String = Me.UserIdPrefix
        ' Placeholder expansion. For example, prefix "{USERNAME}.{MACHINENAME}" for user "user1"
        ' on machine "PC1" gives "user1.PC1", and the ID becomes "user1.PC1.<guid>".
        userIdPrefix = userIdPrefix.Replace("{USERNAME}", Environment.UserName)
        userIdPrefix = userIdPrefix.Replace("{USERDOMAINNAME}", Environment.UserDomainName)
        userIdPrefix = userIdPrefix.Replace("{MACHINENAME}", Environment.MachineName)
        ' An empty or Nothing prefix compares equal to "", so the ID stays the bare GUID.
        If userIdPrefix > "" Then
            userId = userIdPrefix & "." & userId
        End If
        Me.UserId = userId

        ' See if it's enabled
        Me.IsEnabled = BRRegistry.ReadDWord(If(Me.IsLocalMachineSetting, BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, BRRegistry.HiveConstants.HKEY_CURRENT_USER), "SOFTWARE\GaldeLio\Metrics", "IsEnabled", IsEnabledEnum.Assumed)
    End Sub

End Class
