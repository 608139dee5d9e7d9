Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization

''' <summary>
''' Status flags of the Status column of Contacts (32768 marks a deleted contact).
''' </summary>
<Flags>
Public Enum DirectoryItemStatusFlags
    Normal = 0
    Deleted = 32768
End Enum

Public Enum DirectoryElementTypeEnum
    Contact
    Category
    SecurityGroup
End Enum

''' <summary>
''' Outcome of a logged event, as stored in the Status column of Events.
''' </summary>
''' <summary>
''' Application areas of directory events that the programs log outside the data layer's own areas
''' (SecurityLogging.AppAreaIdsEnum, 1 to 5).
''' </summary>
Public Enum DirectoryEventTypeEnum
    DatabaseSettingsChanged = 6
End Enum

Public Enum DirectoryEventStatusEnum
    None = 0
    Success = 1
    Failed = 2
    Warning = 3
    Information = 4
    Modified = 5
    Denied = 6
    Successful = Success
    Ok = Success
    Done = Success
    Completed = Success
    Fail = Failed
    Failure = Failed
    [Error] = Failed
End Enum

''' <summary>
''' The applications whose events are written to the Directory's history under their own area.
''' </summary>
Public Enum DirectoryMasterApplicationEnum
    AudioIngester = 1
    MyriadEdit = 2
End Enum

''' <summary>
''' Application areas of the events and permissions the Directory itself writes.
''' </summary>
Public Enum DirectoryEventLogApplicationAreas
    Security = 201
End Enum

''' <summary>
''' Application areas whose permissions the programs register with the Directory; the numbers are
''' the APP_AREA_ID each permission section stores its values under.
''' </summary>
Public Enum PermissionGroupEnum
    MyriadGeneral = 2001
    MyriadMediaItems = 2002
    MyriadFavourites = 2003
    MyriadLog = 2004
    MyriadReports = 2005
    MyriadStationConnections = 2007
    MyriadNews = 2008
End Enum

Public Enum TokenStatusEnum
    Ok = 0
    Revoked = 1
End Enum

''' <summary>
''' The product that opens the Directory: its licence name and key, its name and product id.
''' </summary>
Public Class ProductInfo
    Public Property LicenseName As String
    Public Property PSQUID As String
    Public Property ProductName As String
    Public Property ProductId As Integer

    Public Sub New()
    End Sub

    Public Sub New(licenseName As String, psquid As String, productName As String, Optional productId As Integer = 0)
        Me.LicenseName = licenseName
        Me.PSQUID = psquid
        Me.ProductName = productName
        Me.ProductId = productId
    End Sub
End Class

Public Class Category
    Public Property Reference As Integer
    Public Property ParentReference As Integer
    Public Property SortKey As Integer
    Public Property Description As String = ""
    Public Property IsExpanded As Boolean
    Public Property IndentLevel As Integer
    Public Property Categories As New ObservableCollection(Of Category)

    ''' <summary>
    ''' This category followed by all those below it.
    ''' </summary>
    Public Function GetSelfAndChildren() As List(Of Category)
        Dim result As New List(Of Category) From {Me}
        For Each child In Categories
            result.AddRange(child.GetSelfAndChildren())
        Next
        Return result
    End Function

    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class

Public Class SecurityGroup
    Public Property Reference As Integer
    Public Property Guid As Guid
    Public Property ParentReference As Integer
    Public Property SortKey As Integer
    Public Property Description As String = ""

    Public ReadOnly Property Name As String
        Get
            Return Description
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class

''' <summary>
''' One permission value: its application area, its id and its data as text.
''' </summary>
Public Class Permission
    Public Property SecurityGroupReference As Integer
    Public Property AppAreaId As Integer
    Public Property PermissionId As Integer
    Public Property Data As String = ""
    Public Property IsInheritedFromSecurityGroup As Boolean

    Public Sub New()
    End Sub

    Public Sub New(securityGroupReference As Integer, appAreaId As Integer, permissionId As Integer, data As String, isInheritedFromSecurityGroup As Boolean)
        Me.SecurityGroupReference = securityGroupReference
        Me.AppAreaId = appAreaId
        Me.PermissionId = permissionId
        Me.Data = data
        Me.IsInheritedFromSecurityGroup = isInheritedFromSecurityGroup
    End Sub

    ''' <summary>
    ''' Permissions are the same when area and id match.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other = TryCast(obj, Permission)
        Return other IsNot Nothing AndAlso other.AppAreaId = AppAreaId AndAlso other.PermissionId = PermissionId
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return AppAreaId * 65536 Xor PermissionId
    End Function
End Class

''' <summary>
''' The permissions of a user or a security group. A value equal to its default is not stored.
''' </summary>
Public Class PermissionsList
    Public Property Items As New List(Of Permission)

    Public Function GetPermission(appAreaId As Integer, permissionId As Integer) As Permission
        Return Items.FirstOrDefault(Function(p) p.AppAreaId = appAreaId AndAlso p.PermissionId = permissionId)
    End Function

    Public Function GetPermissionData(appAreaId As Integer, permissionId As Integer, defaultValue As String) As String
        Dim p = GetPermission(appAreaId, permissionId)
        Return If(p Is Nothing OrElse p.Data Is Nothing, defaultValue, p.Data)
    End Function

    Public Function GetPermissionData(Of T)(appAreaId As Integer, permissionId As Integer, defaultValue As T) As T
        Dim p = GetPermission(appAreaId, permissionId)
        If p Is Nothing OrElse String.IsNullOrWhiteSpace(p.Data) Then Return defaultValue
        Try
            If GetType(T).IsEnum Then
                Return CType([Enum].Parse(GetType(T), p.Data, True), T)
            ElseIf GetType(T) Is GetType(Boolean) Then
                Dim number As Integer
                If Integer.TryParse(p.Data, number) Then Return CType(CObj(number <> 0), T)
                Return CType(CObj(Boolean.Parse(p.Data)), T)
            Else
                Return CType(Convert.ChangeType(p.Data, GetType(T), CultureInfo.InvariantCulture), T)
            End If
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    Public Sub SetPermissionData(Of T)(appAreaId As Integer, permissionId As Integer, value As T, defaultValue As T)
        Dim p = GetPermission(appAreaId, permissionId)
        If Equals(value, defaultValue) Then
            If p IsNot Nothing Then Items.Remove(p)
            Return
        End If
        Dim data As String
        If TypeOf value Is [Enum] Then
            data = Convert.ToInt64(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
        Else
            data = Convert.ToString(value, CultureInfo.InvariantCulture)
        End If
        If p Is Nothing Then
            Items.Add(New Permission(0, appAreaId, permissionId, data, False))
        Else
            p.Data = data
            p.IsInheritedFromSecurityGroup = False
        End If
    End Sub
End Class

''' <summary>
''' The Directory's own rights (application area 201).
''' </summary>
Public Class DirectoryPermissions
    Friend Const APP_AREA_ID As Integer = 201

    Public Enum PermissionIdsEnum
        <Description("Can edit Directory settings")> CanEditDirectorySettings = 1
        <Description("Can edit contacts")> CanEditContacts = 2
        <Description("Can edit users")> CanEditUsers = 3
        <Description("Can edit users anywhere")> CanEditUsersAnywhere = 4
        <Description("Can view user history")> CanViewUserHistory = 5
    End Enum

    Public Property CanEditDirectorySettings As Boolean
    Public Property CanEditContacts As Boolean = True
    Public Property CanEditUsers As Boolean
    Public Property CanEditUsersAnywhere As Boolean
    Public Property CanViewUserHistory As Boolean

    ''' <summary>
    ''' What the contact list's menus ask: anyone who sees the list may open, print and export a
    ''' contact; copying one into a new contact needs the right to edit contacts.
    ''' </summary>
    Public ReadOnly Property CanOpenContact As Boolean = True
    Public ReadOnly Property CanPrintContacts As Boolean = True
    Public ReadOnly Property CanAddContacts As Boolean
        Get
            Return CanEditContacts
        End Get
    End Property

    Public Sub SyncFromPermissions(permissions As PermissionsList)
        If permissions Is Nothing Then Exit Sub
        CanEditDirectorySettings = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditDirectorySettings, False)
        CanEditContacts = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditContacts, True)
        CanEditUsers = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditUsers, False)
        CanEditUsersAnywhere = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditUsersAnywhere, False)
        CanViewUserHistory = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanViewUserHistory, False)
    End Sub

    Public Sub SyncToPermissions(permissions As PermissionsList)
        If permissions Is Nothing Then Exit Sub
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditDirectorySettings, CanEditDirectorySettings, False)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditContacts, CanEditContacts, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditUsers, CanEditUsers, False)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditUsersAnywhere, CanEditUsersAnywhere, False)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanViewUserHistory, CanViewUserHistory, False)
    End Sub
End Class

''' <summary>
''' One row of the Events table.
''' </summary>
Public Class EventItem
    Public Property Reference As Integer
    Public Property ApplicationAreaId As Integer
    Public Property EventId As Integer
    Public Property EventDateUtc As Date
    Public Property Notes As String = ""
    Public Property Status As DirectoryEventStatusEnum
    Public Property ContactReference As Integer
    Public Property ContactLoginName As String = ""
    Public Property LocationName As String = Environment.MachineName
    Public Property WindowsLogin As String = Environment.UserName
    Public Property DatabaseStation As String = ""
    Public Property StationName As String = ""
    Public Property DateTime1Utc As Date
    Public Property DateTime2Utc As Date
    Public Property ItemReference1 As String = ""
    Public Property ItemReference2 As String = ""
    Public Property IsSystemEvent As Boolean
    Public Property TaskId As Integer?
    Public Property RunId As Integer?

    Public Sub New()
    End Sub

    Public Sub New(applicationAreaId As Integer, eventId As Integer)
        Me.ApplicationAreaId = applicationAreaId
        Me.EventId = eventId
    End Sub

    Public Sub New(applicationAreaId As Integer, eventId As Integer, notes As String, status As DirectoryEventStatusEnum)
        Me.New(applicationAreaId, eventId)
        Me.Notes = notes
        Me.Status = status
    End Sub

    Public Sub New(applicationAreaId As Integer, eventId As Integer, stationName As String, notes As String, status As DirectoryEventStatusEnum)
        Me.New(applicationAreaId, eventId, notes, status)
        Me.StationName = If(stationName, "")
    End Sub

    Public Sub New(applicationAreaId As Integer, eventId As Integer, stationName As String, dateTime1Utc As Date, dateTime2Utc As Date, notes As String, status As DirectoryEventStatusEnum)
        Me.New(applicationAreaId, eventId, stationName, notes, status)
        Me.DateTime1Utc = dateTime1Utc
        Me.DateTime2Utc = dateTime2Utc
    End Sub

    Public Overrides Function ToString() As String
        Return $"{ApplicationAreaId}-{EventId} {Status} {Notes}"
    End Function
End Class

Public Class EventItemViewModel
    Public Property EventItem As New EventItem
    Public Property ApplicationAreaName As String
    Public Property EventName As String
End Class

''' <summary>
''' An entry of a pick list: a key and the text shown for it.
''' </summary>
Public Class BrComboBoxItem
    Public Property Key As Integer
    Public Property Value As String
    Public Property IndentLevel As Integer

    Public Overrides Function ToString() As String
        Return Value
    End Function
End Class

''' <summary>
''' The filters of a history search. A pick list entry with a key below 0 means any.
''' </summary>
Public Class EventsSearchParams
    Public Enum DirectoryEventStatusTypeEnum
        Any = -1
        Success = DirectoryEventStatusEnum.Success
        Failed = DirectoryEventStatusEnum.Failed
    End Enum

    Public Property StartDate As Date = Date.Today
    Public Property EndDate As Date = Date.Today.AddDays(1)
    Public Property ApplicationArea As BrComboBoxItem
    Public Property LogEvent As BrComboBoxItem
    Public Property EventType As BrComboBoxItem
    Public Property SuccessType As DirectoryEventStatusTypeEnum = DirectoryEventStatusTypeEnum.Any
    Public Property Computer As BrComboBoxItem
    Public Property Contact As BrComboBoxItem
    Public Property Notes As String
    Public Property NotesIsWholeWord As Boolean
    Public Property DatabaseStation As String
    Public Property DatabaseStationStartsWith As String
    Public Property StationName As String
    Public Property ItemReference As String
    Public Property AffectedHourUtc As Date?
    Public Property TaskId As Integer?
    Public Property RunId As Integer?
End Class

''' <summary>
''' A row of the contact list.
''' </summary>
Public Class FilteredContact
    Public ReadOnly Property Reference As Integer
    Public ReadOnly Property Guid As Guid
    Public ReadOnly Property LastModifiedDateUtc As Date
    Public ReadOnly Property Name As String
    Public ReadOnly Property LoginName As String
    Public ReadOnly Property Email As String
    Public Property CategoryDescription As String
    Public ReadOnly Property SecurityGroupDescription As String
    Public ReadOnly Property IsDisabled As Boolean
    Public ReadOnly Property ItemStatus As DirectoryItemStatusFlags

    Public Sub New(reference As Integer, guid As Guid, lastModifiedUtc As Date, name As String, loginName As String, email As String,
                   categoryDescription As String, securityGroupDescription As String, isDisabled As Boolean, itemStatus As DirectoryItemStatusFlags)
        Me.Reference = reference
        Me.Guid = guid
        Me.LastModifiedDateUtc = lastModifiedUtc
        Me.Name = name
        Me.LoginName = loginName
        Me.Email = email
        Me.CategoryDescription = categoryDescription
        Me.SecurityGroupDescription = securityGroupDescription
        Me.IsDisabled = isDisabled
        Me.ItemStatus = itemStatus
    End Sub

    Public ReadOnly Property AllowLogin As Boolean
        Get
            Return LoginName > ""
        End Get
    End Property

    Public ReadOnly Property IsDeleted As Boolean
        Get
            Return (ItemStatus And DirectoryItemStatusFlags.Deleted) = DirectoryItemStatusFlags.Deleted
        End Get
    End Property
End Class

Public Class ContactUrlStreamInfo
    Public Property ContactReference As Integer
    Public Property ContactName As String
    Public Property StreamUrl As String
End Class

Public Class UserValidatedByToken
    Public Property UserSecurityToken As UserSecurityToken
    Public Property UserGuid As Guid
    Public Property LoginName As String
    Public Property UserName As String
    Public Property TokenExpiresUtc As Date
    Public Property User As Contact
End Class

''' <summary>
''' The Directory's settings, stored in the Settings table.
''' </summary>
Public Class DirectorySettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private ReadOnly _Values As New Dictionary(Of String, Object)

    Private Function GetValue(Of T)(defaultValue As T, <Runtime.CompilerServices.CallerMemberName> Optional name As String = "") As T
        Dim value As Object = Nothing
        If _Values.TryGetValue(name, value) Then Return CType(value, T)
        Return defaultValue
    End Function

    Private Sub SetValue(Of T)(value As T, <Runtime.CompilerServices.CallerMemberName> Optional name As String = "")
        Dim old As Object = Nothing
        If _Values.TryGetValue(name, old) AndAlso Equals(old, value) Then Exit Sub
        _Values(name) = value
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    Public Property CompanyName As String
        Get
            Return GetValue("")
        End Get
        Set(value As String)
            SetValue(value)
        End Set
    End Property
    Public Property AllowLoginViaEmailAddress As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property PrimaryEmailAddressesMustBeUnique As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property AllowBlankPasswords As Boolean
        Get
            Return GetValue(True)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property AutomaticallyAddUsers As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property IsMFAEnabled As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property IsMFAEnabledLocalAuth As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property IsMFAEnabledRemoteAuth As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property IsMFARequiredRemoteAuth As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property IsLDAPEnabled As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property LDAPHost As String
        Get
            Return GetValue("")
        End Get
        Set(value As String)
            SetValue(value)
        End Set
    End Property
    Public Property LDAPPort As Integer
        Get
            Return GetValue(389)
        End Get
        Set(value As Integer)
            SetValue(value)
        End Set
    End Property
    Public Property LDAPRoot As String
        Get
            Return GetValue("")
        End Get
        Set(value As String)
            SetValue(value)
        End Set
    End Property
    Public Property StoreReplicationInformation As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property AutoRemoveLogEvents As Boolean
        Get
            Return GetValue(False)
        End Get
        Set(value As Boolean)
            SetValue(value)
        End Set
    End Property
    Public Property AutoRemoveLogEventsAfterDays As Integer
        Get
            Return GetValue(365)
        End Get
        Set(value As Integer)
            SetValue(value)
        End Set
    End Property

    ''' <summary>
    ''' Takes the sign-in settings (multi-factor authentication and LDAP) from the settings given,
    ''' so that a copy from another database keeps this database's own.
    ''' </summary>
    Public Sub CopyAuthSettings(source As DirectorySettings)
        If source Is Nothing Then Return
        IsMFAEnabled = source.IsMFAEnabled
        IsMFAEnabledLocalAuth = source.IsMFAEnabledLocalAuth
        IsMFAEnabledRemoteAuth = source.IsMFAEnabledRemoteAuth
        IsMFARequiredRemoteAuth = source.IsMFARequiredRemoteAuth
        IsLDAPEnabled = source.IsLDAPEnabled
        LDAPHost = source.LDAPHost
        LDAPPort = source.LDAPPort
        LDAPRoot = source.LDAPRoot
    End Sub

    ''' <summary>
    ''' The names of the stored settings, one row each in the Settings table.
    ''' </summary>
    Friend Shared ReadOnly Property SettingNames As String()
        Get
            Return GetType(DirectorySettings).GetProperties().Where(Function(p) p.CanWrite).Select(Function(p) p.Name).ToArray
        End Get
    End Property
End Class

Namespace MyriadPlayoutSecurity

    ''' <summary>
    ''' The application areas that hold playout permissions.
    ''' </summary>
    Public Enum PermissionId
        ''' <summary>Log (programme) editing rights, where the allowed station hours are kept.</summary>
        ModifyProgrammes = 2004
    End Enum

    ''' <summary>
    ''' A range of hours of a day in which a user may edit a station's log.
    ''' </summary>
    Public Class AllowedStationHoursInfo
        Public Property StartHour As Integer
        Public Property EndHour As Integer
    End Class

End Namespace
