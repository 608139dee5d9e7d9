''' <summary>
''' Groups a user's application permissions into seven sections: general, favourites, media items,
''' log, reports, station connections and news. Each section is a change-notifying object created
''' with the instance and serialized as a data member. The sync methods copy every section from or
''' into one shared permissions list, and GetAllPermissionIDs describes every id of every section
''' for that list. The CanUser checks first read General.CanEditDatabaseSettings and the log
''' section's station restriction; when the override is set or the restriction is off, everything is
''' allowed. Otherwise, access narrows from database name to station id to weekday and hour.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class MyriadPermissions
    Implements ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised by each section setter with the property's name. This class does not relay events
    ''' raised inside a section.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _General As New GeneralPermissions()
    <System.Runtime.Serialization.DataMember()>
    Public Property General() As GeneralPermissions
        Get
            Return _General
        End Get
        Set(value As GeneralPermissions)
            ' As in every section setter here, a Nothing current value always counts as a change,
            ' and otherwise Equals decides whether to store and notify.
            If _General Is Nothing OrElse Not _General.Equals(value) Then
                _General = value
                NotifyPropertyChanged("General")
            End If
        End Set
    End Property

    Private _Favourites As New FavouritesPermissions()
    <System.Runtime.Serialization.DataMember()>
    Public Property Favourites() As FavouritesPermissions
        Get
            Return _Favourites
        End Get
        Set(value As FavouritesPermissions)
            If _Favourites Is Nothing OrElse Not _Favourites.Equals(value) Then
                _Favourites = value
                NotifyPropertyChanged("Favourites")
            End If
        End Set
    End Property

    Private _MediaItems As New MediaItemPermissions()
    <System.Runtime.Serialization.DataMember()>
    Public Property MediaItems() As MediaItemPermissions
        Get
            Return _MediaItems
        End Get
        Set(value As MediaItemPermissions)
            If _MediaItems Is Nothing OrElse Not _MediaItems.Equals(value) Then
                _MediaItems = value
                NotifyPropertyChanged("MediaItems")
            End If
        End Set
    End Property

    Private _Log As New LogPermissions()
    <System.Runtime.Serialization.DataMember()>
    Public Property Log() As LogPermissions
        Get
            Return _Log
        End Get
        Set(value As LogPermissions)
            If _Log Is Nothing OrElse Not _Log.Equals(value) Then
                _Log = value
                NotifyPropertyChanged("Log")
            End If
        End Set
    End Property

    Private _Reports As New ReportsPermissions()
    <System.Runtime.Serialization.DataMember()>
    Public Property Reports() As ReportsPermissions
        Get
            Return _Reports
        End Get
        Set(value As ReportsPermissions)
            If _Reports Is Nothing OrElse Not _Reports.Equals(value) Then
                _Reports = value
                NotifyPropertyChanged("Reports")
            End If
        End Set
    End Property

    Private _StationConnections As New StationConnectionsPermissions()
    <System.Runtime.Serialization.DataMember()>
    Public Property StationConnections() As StationConnectionsPermissions
        Get
            Return _StationConnections
        End Get
        Set(value As StationConnectionsPermissions)
            If _StationConnections Is Nothing OrElse Not _StationConnections.Equals(value) Then
                _StationConnections = value
                NotifyPropertyChanged("StationConnections")
            End If
        End Set
    End Property

    Private _News As New NewsPermissions
    <System.Runtime.Serialization.DataMember()>
    Public Property News() As NewsPermissions
        Get
            Return _News
        End Get
        Set(value As NewsPermissions)
            If _News Is Nothing OrElse Not _News.Equals(value) Then
                _News = value
                NotifyPropertyChanged("News")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds the full catalogue in a fixed group order: General, MediaItems, Favourites, Log,
    ''' Reports, StationConnections, News. Within a group, ids follow Enum.GetValues order, which
    ''' sorts by underlying value rather than declaration order. Each entry pairs the group and the
    ''' id with the results of EnumDescription and EnumValueType for that id.
    ''' </summary>
    Public Shared Function GetAllPermissionIDs() As List(Of Directory6.ApplicationPermissionInfo)
        Dim ret = New List(Of Directory6.ApplicationPermissionInfo)
        For Each id As GeneralPermissions.PermissionIdsEnum In [Enum].GetValues(GetType(GeneralPermissions.PermissionIdsEnum))
            ret.Add(New Directory6.ApplicationPermissionInfo(Directory6.PermissionGroupEnum.MyriadGeneral, id, EnumDescription(id), EnumValueType(id)))
        Next
        For Each id As MediaItemPermissions.PermissionIdsEnum In [Enum].GetValues(GetType(MediaItemPermissions.PermissionIdsEnum))
            ret.Add(New Directory6.ApplicationPermissionInfo(Directory6.PermissionGroupEnum.MyriadMediaItems, id, EnumDescription(id), EnumValueType(id)))
        Next
        For Each id As FavouritesPermissions.PermissionIdsEnum In [Enum].GetValues(GetType(FavouritesPermissions.PermissionIdsEnum))
            ret.Add(New Directory6.ApplicationPermissionInfo(Directory6.PermissionGroupEnum.MyriadFavourites, id, EnumDescription(id), EnumValueType(id)))
        Next
        For Each id As LogPermissions.PermissionIdsEnum In [Enum].GetValues(GetType(LogPermissions.PermissionIdsEnum))
            ret.Add(New Directory6.ApplicationPermissionInfo(Directory6.PermissionGroupEnum.MyriadLog, id, EnumDescription(id), EnumValueType(id)))
        Next
        For Each id As ReportsPermissions.PermissionIdsEnum In [Enum].GetValues(GetType(ReportsPermissions.PermissionIdsEnum))
            ret.Add(New Directory6.ApplicationPermissionInfo(Directory6.PermissionGroupEnum.MyriadReports, id, EnumDescription(id), EnumValueType(id)))
        Next
        For Each id As StationConnectionsPermissions.PermissionIdsEnum In [Enum].GetValues(GetType(StationConnectionsPermissions.PermissionIdsEnum))
            ret.Add(New Directory6.ApplicationPermissionInfo(Directory6.PermissionGroupEnum.MyriadStationConnections, id, EnumDescription(id), EnumValueType(id)))
        Next
        For Each id As NewsPermissions.PermissionIdsEnum In [Enum].GetValues(GetType(NewsPermissions.PermissionIdsEnum))
            ret.Add(New Directory6.ApplicationPermissionInfo(Directory6.PermissionGroupEnum.MyriadNews, id, EnumDescription(id), EnumValueType(id)))
        Next
        Return ret
    End Function

    ''' <summary>
    ''' A Nothing list is ignored. Sections are reached through the backing fields, so this class
    ''' raises no PropertyChanged here. Every section must be non-Nothing; otherwise the call fails
    ''' at that section, with the earlier sections already synced.
    ''' </summary>
    Public Sub SyncMyriadPermissionsFromPermissions(permissions As Directory6.PermissionsList)
        If permissions Is Nothing Then Return
        Me._General.SyncFromPermissions(permissions)
        Me._Favourites.SyncFromPermissions(permissions)
        Me._Log.SyncFromPermissions(permissions)
        Me._MediaItems.SyncFromPermissions(permissions)
        Me._Reports.SyncFromPermissions(permissions)
        Me._StationConnections.SyncFromPermissions(permissions)
        Me._News.SyncFromPermissions(permissions)
    End Sub

    ''' <summary>
    ''' Mirrors the method above, writing each section's values into the list in the same section
    ''' order.
    ''' </summary>
    Public Sub SyncMyriadPermissionsToPermissions(permissions As Directory6.PermissionsList)
        If permissions Is Nothing Then Return
        Me._General.SyncToPermissions(permissions)
        Me._Favourites.SyncToPermissions(permissions)
        Me._Log.SyncToPermissions(permissions)
        Me._MediaItems.SyncToPermissions(permissions)
        Me._Reports.SyncToPermissions(permissions)
        Me._StationConnections.SyncToPermissions(permissions)
        Me._News.SyncToPermissions(permissions)
    End Sub

    ''' <summary>
    ''' Checks only that the upper-cased name is a key of AllowedStationHours; the station and hour
    ''' entries beneath it are not inspected.
    ''' </summary>
    Public Function CanUserAccessDatabase(databaseName As String) As Boolean
        ' A missing General section, or the database-settings right, returns True before any log
        ' check. A missing Log section or a disabled restriction also grants access.
        If Me.General Is Nothing OrElse Me.General.CanEditDatabaseSettings Then
            Return True    'override permission has permission to do everything, more restrictive security via Permissions List

        ElseIf Me.Log Is Nothing Then
            Return True
        ElseIf Not Me.Log.RestrictStationAccess Then
            Return True
        Else
            ' The lookup uses the upper-cased name, for example MAIN for Main. A Nothing name
            ' throws here, but only on this restricted path.
            Dim FindDB = databaseName.ToUpper
            Return Me.Log.AllowedStationHours.ContainsKey(FindDB)
        End If
    End Function

    ''' <summary>
    ''' Both levels must match: the upper-cased database name must map to an entry, and that entry
    ''' must hold stationId as a key. A missing database gives False rather than an exception.
    ''' </summary>
    Public Function CanUserAccessStation(databaseName As String, stationId As Integer) As Boolean
        If Me.General Is Nothing OrElse Me.General.CanEditDatabaseSettings Then
            Return True    'override permission has permission to do everything, more restrictive security via Permissions List

        ElseIf Me.Log Is Nothing Then
            Return True
        ElseIf Not Me.Log.RestrictStationAccess Then
            Return True
        Else
            Dim FindDB = databaseName.ToUpper
            Dim Stn = Me.Log.AllowedStationHours
            Dim StnHrDB As Dictionary(Of Integer, Dictionary(Of Integer, List(Of Directory6.MyriadPlayoutSecurity.AllowedStationHoursInfo))) = Nothing

            If Not Stn.TryGetValue(FindDB, StnHrDB) Then Return False
            Return StnHrDB.ContainsKey(stationId)
        End If
    End Function

    ''' <summary>
    ''' Walks four levels (database name, station id, weekday, then that day's list of hour ranges)
    ''' and returns False as soon as any level is missing.
    ''' </summary>
    Public Function CanUserEditStationHour(databaseName As String, stationId As Integer, scheduledHourLocal As Date) As Boolean
        If Me.General Is Nothing OrElse Me.General.CanEditDatabaseSettings Then
            Return True    'override permission has permission to do everything, more restrictive security via Permissions List

        ElseIf Me.Log Is Nothing Then
            Return True
        ElseIf Not Me.Log.RestrictStationAccess Then
            Return True
        Else
            ' ToLocalTime converts a Utc value, treats an Unspecified value as UTC and converts
            ' it, and leaves a Local value as is. The result is Local, so the second call below
            ' changes nothing.
            scheduledHourLocal = scheduledHourLocal.ToLocalTime
            Dim FindDB = databaseName.ToUpper
            Dim Stn = Me.Log.AllowedStationHours
            Dim StnHrDB As Dictionary(Of Integer, Dictionary(Of Integer, List(Of Directory6.MyriadPlayoutSecurity.AllowedStationHoursInfo))) = Nothing

            If Not Stn.TryGetValue(FindDB, StnHrDB) Then Return False
            Dim StnHrStn As Dictionary(Of Integer, List(Of Directory6.MyriadPlayoutSecurity.AllowedStationHoursInfo)) = Nothing

            If Not StnHrDB.TryGetValue(stationId, StnHrStn) Then Return False
            ' Weekday with Monday first numbers Monday 1 through Sunday 7, so the day keys must
            ' follow that scheme. For example, a Wednesday at 14:30 gives dow 3 and reqHr 14.
            Dim dow = Weekday(scheduledHourLocal.ToLocalTime, FirstDayOfWeek.Monday)
            Dim StnHrDay As List(Of Directory6.MyriadPlayoutSecurity.AllowedStationHoursInfo) = Nothing

            If Not StnHrStn.TryGetValue(dow, StnHrDay) Then Return False

            Dim hourAllowed = StnHrDay
            Dim reqHr = scheduledHourLocal.Hour
            ' A day that is present but has no ranges denies every hour.
            If hourAllowed.Count = 0 Then Return False

            For Each h In hourAllowed
                ' The first range that IsInRange accepts grants access. For example, with reqHr
                ' 14, a range with StartHour 9 and EndHour 17 is tested as IsInRange(14, 9, 17).
                If IsInRange(reqHr, h.StartHour, h.EndHour) Then Return True
            Next
            Return False
        End If
    End Function
End Class
