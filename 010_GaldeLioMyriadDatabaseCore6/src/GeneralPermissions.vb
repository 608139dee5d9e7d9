' Holds the general-area permission flags as change-notifying properties and copies them to and
' from a PermissionsList under area 2001. Each setter ignores a value equal to the current one,
' stores the new value, pushes dependent flags through their own setters, and only then raises its
' own notification, so dependents notify first. The coupled groups are database settings, station
' attributes and schedule clocks; sync read and write; and remote access with playout remote.
' SyncFromPermissions assigns through these setters in a fixed order, so a later assignment can
' undo an earlier cascade.
Imports GaldeLio.Directory6
Imports GaldeLio.Common6

Public Class GeneralPermissions
  Inherits MyriadPermissionsBase

  ''' <summary>
  ''' Paired with every id in both sync methods; the ids alone repeat across permission classes,
  ''' since LogPermissions also uses id 1 under area 2004.
  ''' </summary>
  Friend Const APP_AREA_ID As Integer = 2001

  ''' <summary>
  ''' Each initial value matches the trailing argument used for that flag in both sync methods: True
  ''' for most flags, False for sync read and write, playout remote and Anywhere Live, and Producer
  ''' for the role.
  ''' </summary>
  Private _CanEditApplicationSettings As Boolean = True
  Private _CanEditDatabaseSettings As Boolean = True
  Private _CanEditLiveReadScripts As Boolean = True
  Private _CanEditStationAttributes As Boolean = True
  Private _CanEditScheduleClocks As Boolean = True
  Private _CanSetMediaItemsAllowedToSchedule As Boolean = True
  Private _CanChangeStation As Boolean = True
  Private _CanUseMyriadSchedule As Boolean = True
  Private _CanSyncRead As Boolean
  Private _CanSyncWrite As Boolean
  Private _CanAccessRemotely As Boolean = True
  Private _CanUsePlayoutRemote As Boolean
  Private _CanUseMyriadAnywhereLive As Boolean
  Private _MyriadAnywhereLiveRole As MyriadAnywhereLiveRoleEnum = MyriadAnywhereLiveRoleEnum.Producer

  Public Property CanEditApplicationSettings As Boolean
    Get
      Return _CanEditApplicationSettings
    End Get
    Set
      ' The equality exit, repeated in every setter, suppresses notifications for unchanged values
      ' and stops a cascade once a coupled flag already holds the requested value.
      If _CanEditApplicationSettings.Equals(value) Then Exit Property

      _CanEditApplicationSettings = value

      NotifyPropertyChanged("CanEditApplicationSettings")
    End Set
  End Property

  Public Property CanEditDatabaseSettings As Boolean
    Get
      Return _CanEditDatabaseSettings
    End Get
    Set
      If _CanEditDatabaseSettings.Equals(value) Then Exit Property

      _CanEditDatabaseSettings = value
      ' Granting database settings grants both lower edit rights; the attributes setter then sets
      ' schedule clocks again, which the equality exit turns into a no-op. Revoking database
      ' settings leaves both as they are.
      If _CanEditDatabaseSettings Then
        Me.CanEditScheduleClocks = True
        Me.CanEditStationAttributes = True
      End If

      NotifyPropertyChanged("CanEditDatabaseSettings")
    End Set
  End Property

  Public Property CanEditLiveReadScripts As Boolean
    Get
      Return _CanEditLiveReadScripts
    End Get
    Set
      If _CanEditLiveReadScripts.Equals(value) Then Exit Property

      _CanEditLiveReadScripts = value

      NotifyPropertyChanged("CanEditLiveReadScripts")
    End Set
  End Property


  Public Property CanEditStationAttributes As Boolean
    Get
      Return _CanEditStationAttributes
    End Get
    Set
      If _CanEditStationAttributes.Equals(value) Then Exit Property

      _CanEditStationAttributes = value
      ' Granting station attributes also grants schedule clocks; revoking it leaves clocks
      ' unchanged.
      If _CanEditStationAttributes Then
        Me.CanEditScheduleClocks = True
      End If

      NotifyPropertyChanged("CanEditStationAttributes")
    End Set
  End Property


  Public Property CanEditScheduleClocks As Boolean
    Get
      Return _CanEditScheduleClocks
    End Get
    Set
      If _CanEditScheduleClocks.Equals(value) Then Exit Property

      _CanEditScheduleClocks = value
      ' Revoking schedule clocks revokes database settings, the reverse of the grant in
      ' CanEditDatabaseSettings; station attributes stay as they are.
      If _CanEditScheduleClocks = False Then
        Me.CanEditDatabaseSettings = False
      End If

      NotifyPropertyChanged("CanEditScheduleClocks")
    End Set
  End Property

  ''' <summary>
  ''' The public name differs from the backing field name, and both the notification and the
  ''' PermissionIdsEnum entry use the public name.
  ''' </summary>
  Public Property CanSetMediaItemScheduling As Boolean
    Get
      Return _CanSetMediaItemsAllowedToSchedule
    End Get
    Set
      If _CanSetMediaItemsAllowedToSchedule.Equals(value) Then Exit Property

      _CanSetMediaItemsAllowedToSchedule = value

      NotifyPropertyChanged("CanSetMediaItemScheduling")
    End Set
  End Property

  Public Property CanChangeStation As Boolean
    Get
      Return _CanChangeStation
    End Get
    Set
      If _CanChangeStation.Equals(value) Then Exit Property

      _CanChangeStation = value

      NotifyPropertyChanged("CanChangeStation")
    End Set
  End Property

  Public Property CanUseMyriadSchedule As Boolean
    Get
      Return _CanUseMyriadSchedule
    End Get
    Set
      If _CanUseMyriadSchedule.Equals(value) Then Exit Property

      _CanUseMyriadSchedule = value

      NotifyPropertyChanged("CanUseMyriadSchedule")
    End Set
  End Property

  Public Property CanSyncRead As Boolean
    Get
      Return _CanSyncRead
    End Get
    Set
      If _CanSyncRead.Equals(value) Then Exit Property

      _CanSyncRead = value
      ' Losing read removes write; together with the grant in CanSyncWrite, no single call to
      ' either setter can leave write True while read is False.
      If _CanSyncRead = False Then
        Me.CanSyncWrite = False
      End If

      NotifyPropertyChanged("CanSyncRead")
    End Set
  End Property

  Public Property CanSyncWrite As Boolean
    Get
      Return _CanSyncWrite
    End Get
    Set
      If _CanSyncWrite.Equals(value) Then Exit Property

      _CanSyncWrite = value
      ' The nested CanSyncRead setter does not cascade back, because it only acts when set to
      ' False.
      If _CanSyncWrite Then
        Me.CanSyncRead = True
      End If

      NotifyPropertyChanged("CanSyncWrite")
    End Set
  End Property

  Public Property CanAccessRemotely As Boolean
    Get
      Return _CanAccessRemotely
    End Get
    Set
      If _CanAccessRemotely.Equals(value) Then Exit Property

      _CanAccessRemotely = value
      ' Removing remote access removes playout remote, but granting playout remote does not turn
      ' remote access back on.
      If _CanAccessRemotely = False Then
        Me.CanUsePlayoutRemote = False
      End If

      NotifyPropertyChanged("CanAccessRemotely")
    End Set
  End Property

  Public Property CanUsePlayoutRemote As Boolean
    Get
      Return _CanUsePlayoutRemote
    End Get
    Set
      If _CanUsePlayoutRemote.Equals(value) Then Exit Property

      _CanUsePlayoutRemote = value

      NotifyPropertyChanged("CanUsePlayoutRemote")
    End Set
  End Property

  Public Property CanUseMyriadAnywhereLive As Boolean
    Get
      Return _CanUseMyriadAnywhereLive
    End Get
    Set
      If _CanUseMyriadAnywhereLive.Equals(value) Then Exit Property

      _CanUseMyriadAnywhereLive = value

      NotifyPropertyChanged("CanUseMyriadAnywhereLive")
    End Set
  End Property

  ''' <summary>
  ''' The field starts at Producer rather than at the zero member, Announcer.
  ''' </summary>
  Public Enum MyriadAnywhereLiveRoleEnum
    Announcer = 0
    Presenter = 256
    Producer = 512
  End Enum

  ''' <summary>
  ''' Not coupled to CanUseMyriadAnywhereLive; the role is kept and synced even while that flag is
  ''' False.
  ''' </summary>
  Public Property MyriadAnywhereLiveRole As MyriadAnywhereLiveRoleEnum
    Get
      Return _MyriadAnywhereLiveRole
    End Get
    Set
      If _MyriadAnywhereLiveRole.Equals(value) Then Exit Property

      _MyriadAnywhereLiveRole = value

      NotifyPropertyChanged("MyriadAnywhereLiveRole")
    End Set
  End Property

  ''' <summary>
  ''' Unassigned members follow the previous value, so database settings is 2, station attributes 3,
  ''' schedule clocks 4, sync write 202, playout remote 502 and Anywhere Live 503. Both sync methods
  ''' use these numbers, so renumbering changes which entry existing data is read from.
  ''' </summary>
  Friend Enum PermissionIdsEnum
    CanEditApplicationSettings = 1
    CanEditDatabaseSettings
    CanEditStationAttributes
    CanEditScheduleClocks
    CanEditLiveReadScripts = 11
    CanSetMediaItemScheduling = 21
    CanUseMyriadSchedule = 51
    CanChangeStation = 101
    CanSyncRead = 201
    CanSyncWrite
    CanAccessRemotely = 501
    CanUsePlayoutRemote
    CanUseMyriadAnywhereLive
    ''' <summary>
    ''' The only entry tagged with a value type, because it holds the role enum rather than a
    ''' Boolean.
    ''' </summary>
    <EnumFunctions.EnumValueType(GetType(MyriadAnywhereLiveRoleEnum))>
    MyriadAnywhereLiveRole = 504
  End Enum

  ''' <summary>
  ''' Cascades run during the load. For example, stored sync read False and sync write True ends
  ''' with both True in any prior state: the read assignment clears write, then the write assignment
  ''' forces read back on.
  ''' </summary>
  Friend Overrides Sub SyncFromPermissions(permissions As PermissionsList)
    CanEditApplicationSettings = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditApplicationSettings, True)
    CanEditDatabaseSettings = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditDatabaseSettings, True)
    CanEditLiveReadScripts = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditLiveReadScripts, True)
    CanEditStationAttributes = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditStationAttributes, True)
    ' Stored clocks False always ends with database settings False, because this assignment runs
    ' after the database one and its cascade turns that flag off.
    CanEditScheduleClocks = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditScheduleClocks, True)
    CanSetMediaItemScheduling = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanSetMediaItemScheduling, True)
    CanUseMyriadSchedule = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanUseMyriadSchedule, True)
    CanChangeStation = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanChangeStation, True)
    CanSyncRead = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanSyncRead, False)
    CanSyncWrite = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanSyncWrite, False)
    CanAccessRemotely = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanAccessRemotely, True)
    CanUsePlayoutRemote = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanUsePlayoutRemote, False)
    CanUseMyriadAnywhereLive = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanUseMyriadAnywhereLive, False)
    MyriadAnywhereLiveRole = permissions.GetPermissionData(Of MyriadAnywhereLiveRoleEnum)(APP_AREA_ID, PermissionIdsEnum.MyriadAnywhereLiveRole, GeneralPermissions.MyriadAnywhereLiveRoleEnum.Producer)
  End Sub

  ''' <summary>
  ''' Only reads properties, so no cascades run here and the order of the calls does not change what
  ''' is stored.
  ''' </summary>
  Friend Overrides Sub SyncToPermissions(permissions As PermissionsList)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditApplicationSettings, CanEditApplicationSettings, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditDatabaseSettings, CanEditDatabaseSettings, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditLiveReadScripts, CanEditLiveReadScripts, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditStationAttributes, CanEditStationAttributes, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditScheduleClocks, CanEditScheduleClocks, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanSetMediaItemScheduling, CanSetMediaItemScheduling, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanUseMyriadSchedule, CanUseMyriadSchedule, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanChangeStation, CanChangeStation, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanSyncRead, CanSyncRead, False)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanSyncWrite, CanSyncWrite, False)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanAccessRemotely, CanAccessRemotely, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanUsePlayoutRemote, CanUsePlayoutRemote, False)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanUseMyriadAnywhereLive, CanUseMyriadAnywhereLive, False)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.MyriadAnywhereLiveRole, MyriadAnywhereLiveRole, MyriadAnywhereLiveRoleEnum.Producer)
  End Sub

End Class
