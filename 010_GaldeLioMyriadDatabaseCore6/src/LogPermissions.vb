' Holds the log-area permissions under area 2004: Boolean rights over editing the log, a
' station-access restriction and a nested map of allowed station hours. The Boolean setters skip
' equal values, store the new value, push dependent flags, then notify. Revoking CanEditLog clears
' three narrower rights, and granting either mass-edit right grants CanEditLog and item locking.
' The hours map is saved as JSON text and rebuilt by a MyriadPlayoutSecurity helper on load, and
' any exception in that step is swallowed in either direction.
Imports GaldeLio.Directory6
Imports GaldeLio.Common6

Public Class LogPermissions
  Inherits MyriadPermissionsBase

  Friend Const APP_AREA_ID As Integer = 2004

  Private _CanEditLog As Boolean = True
  Private _CanLockUnlockItems As Boolean = True
  Private _CanMassEditLog As Boolean = True
  Private _CanMassEditLogRemotely As Boolean = True
  Private _CanEditOnAirHourAnywhere As Boolean = False
  Private _CanRecordVoiceLinks As Boolean = True
  Private _RestrictStationAccess As Boolean = False
  Private _AllowedStationHours As _
          New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, List(Of MyriadPlayoutSecurity.AllowedStationHoursInfo))))

  Public Property CanEditLog As Boolean
    Get
      Return _CanEditLog
    End Get
    Set
      If _CanEditLog.Equals(value) Then Exit Property

      _CanEditLog = value
      ' Both mass-edit flags are left as they were, so CanEditLog can be False while they stay
      ' True.
      If _CanEditLog = False Then
        Me.CanEditOnAirHourAnywhere = False
        Me.CanRecordVoiceLinks = False
        Me.CanLockUnlockItems = False
      End If

      NotifyPropertyChanged("CanEditLog")
    End Set
  End Property

  Public Property CanLockUnlockItems As Boolean
    Get
      Return _CanLockUnlockItems
    End Get
    Set
      If _CanLockUnlockItems.Equals(value) Then Exit Property

      _CanLockUnlockItems = value

      NotifyPropertyChanged("CanLockUnlockItems")
    End Set
  End Property

  Public Property CanMassEditLog As Boolean
    Get
      Return _CanMassEditLog
    End Get
    Set
      If _CanMassEditLog.Equals(value) Then Exit Property

      _CanMassEditLog = value
      ' Granting mass edit grants plain editing and locking; clearing it leaves both on.
      If _CanMassEditLog Then
        Me.CanEditLog = True
        Me.CanLockUnlockItems = True
      End If

      NotifyPropertyChanged("CanMassEditLog")
    End Set
  End Property

  Public Property CanMassEditLogRemotely As Boolean
    Get
      Return _CanMassEditLogRemotely
    End Get
    Set
      If _CanMassEditLogRemotely.Equals(value) Then Exit Property

      _CanMassEditLogRemotely = value
      ' Grants the same two rights as CanMassEditLog, independently of it, so either flag alone
      ' triggers the grant.
      If _CanMassEditLogRemotely Then
        Me.CanEditLog = True
        Me.CanLockUnlockItems = True
      End If

      NotifyPropertyChanged("CanMassEditLogRemotely")
    End Set
  End Property

  Public Property CanEditOnAirHourAnywhere As Boolean
    Get
      Return _CanEditOnAirHourAnywhere
    End Get
    Set
      If _CanEditOnAirHourAnywhere.Equals(value) Then Exit Property

      _CanEditOnAirHourAnywhere = value

      NotifyPropertyChanged("CanEditOnAirHourAnywhere")
    End Set
  End Property

  Public Property CanRecordVoiceLinks As Boolean
    Get
      Return _CanRecordVoiceLinks
    End Get
    Set
      If _CanRecordVoiceLinks.Equals(value) Then Exit Property

      _CanRecordVoiceLinks = value

      NotifyPropertyChanged("CanRecordVoiceLinks")
    End Set
  End Property

  Public Property RestrictStationAccess As Boolean
    Get
      Return _RestrictStationAccess
    End Get
    Set
      If _RestrictStationAccess.Equals(value) Then Exit Property

      _RestrictStationAccess = value

      NotifyPropertyChanged("RestrictStationAccess")
    End Set
  End Property

  Public Property AllowedStationHours As _
        Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, List(Of MyriadPlayoutSecurity.AllowedStationHoursInfo))))
    Get
      ' Recreating the map whenever it is Nothing means the getter never returns Nothing, so
      ' SyncToPermissions always has a map to serialize, at minimum an empty JSON object.
      If _AllowedStationHours Is Nothing Then
        _AllowedStationHours = _
           New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, List(Of MyriadPlayoutSecurity.AllowedStationHoursInfo))))
      End If

      Return _AllowedStationHours
    End Get
    Set
      ' Dictionary equality is by reference here, so only the same instance is skipped; a
      ' different map with identical contents still replaces the field and notifies, and assigning
      ' Nothing stores Nothing and notifies.
      If _AllowedStationHours IsNot Nothing AndAlso _
         _AllowedStationHours.Equals(value) Then Exit Property

      _AllowedStationHours = value

      NotifyPropertyChanged("AllowedStationHours")
    End Set
  End Property

  Friend Enum PermissionIdsEnum
    CanEditLog = 1
    CanEditOnAirHourAnywhere
    CanMassEditLog
    CanRecordVoiceLinks = 11
    CanLockUnlockItems = 31
    CanMassEditLogRemotely = 101
    RestrictStationAccess = 201
    ''' <summary>
    ''' Tagged as String because this entry holds the JSON text written by SyncToPermissions.
    ''' </summary>
    <EnumFunctions.EnumValueType(GetType(String))>
    AllowedStationHours = 202
  End Enum

  ''' <summary>
  ''' CanEditLog loads before the mass-edit flags, so the result depends on prior state. With stored
  ''' CanEditLog False and CanMassEditLog True, CanEditLog ends True only if mass edit was False
  ''' beforehand. On a fresh object mass edit starts True, so the equality exit skips the grant and
  ''' CanEditLog stays False. The three rights that CanEditLog clears are loaded afterwards and keep
  ''' their stored values.
  ''' </summary>
  Friend Overrides Sub SyncFromPermissions(permissions As PermissionsList)
    CanEditLog = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditLog, True)
    CanMassEditLog = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanMassEditLog, True)
    CanMassEditLogRemotely = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanMassEditLogRemotely, True)
    CanEditOnAirHourAnywhere = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditOnAirHourAnywhere, False)
    CanRecordVoiceLinks = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanRecordVoiceLinks, True)
    CanLockUnlockItems = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanLockUnlockItems, True)

    RestrictStationAccess = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.RestrictStationAccess, False)
    ' If the helper throws, the exception is discarded and AllowedStationHours keeps its previous
    ' map, because the assignment is never reached.
    Try
      AllowedStationHours = MyriadPlayoutSecurity.SecurityMethods.GetAllowedHoursFromPermissions(permissions)
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Only reads properties, so CanEditLog can be written last here even though it is loaded first.
  ''' </summary>
  Friend Overrides Sub SyncToPermissions(permissions As PermissionsList)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanLockUnlockItems, CanLockUnlockItems, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanMassEditLog, CanMassEditLog, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanMassEditLogRemotely, CanMassEditLogRemotely, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditOnAirHourAnywhere, CanEditOnAirHourAnywhere, False)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanRecordVoiceLinks, CanRecordVoiceLinks, True)
    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditLog, CanEditLog, True)

    permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.RestrictStationAccess, RestrictStationAccess, False)
    ' IgnoreAndPopulate leaves default-valued members out of the JSON. If serialization or the
    ' write throws, this entry is not written by the call, while the Boolean entries above have
    ' already been set.
    Try
      Dim jsonText = Newtonsoft.Json.JsonConvert.SerializeObject(AllowedStationHours, _
                            New Newtonsoft.Json.JsonSerializerSettings() With {.DefaultValueHandling = Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate})
      permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.AllowedStationHours, jsonText, "")
    Catch ex As Exception
    End Try

  End Sub

End Class
