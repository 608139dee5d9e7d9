Imports GaldeLio.Common6

''' <summary>
''' Rights over the media library: editing items and jumps, importing, exporting and publishing, and the media ranges the user may write to
''' </summary>
Public Class MediaItemPermissions

    Inherits MyriadPermissionsBase

    Friend Const APP_AREA_ID As Integer = 2002

    Private _CanEditMediaItemDetails As Boolean = True
    Public Property CanEditMediaItemDetails() As Boolean
        Get
            Return _CanEditMediaItemDetails
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditMediaItemDetails.Equals(Value) Then
                _CanEditMediaItemDetails = Value
                NotifyPropertyChanged("CanEditMediaItemDetails")
            End If
        End Set
    End Property

    Private _CanEditMediaItemCommandDetails As Boolean = True
    Public Property CanEditMediaItemCommandDetails() As Boolean
        Get
            Return _CanEditMediaItemCommandDetails
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditMediaItemCommandDetails.Equals(Value) Then
                _CanEditMediaItemCommandDetails = Value
                NotifyPropertyChanged("CanEditMediaItemCommandDetails")
            End If
        End Set
    End Property

    Private _CanEditMediaItemStreamDetails As Boolean = True
    Public Property CanEditMediaItemStreamDetails() As Boolean
        Get
            Return _CanEditMediaItemStreamDetails
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditMediaItemStreamDetails.Equals(Value) Then
                _CanEditMediaItemStreamDetails = Value
                NotifyPropertyChanged("CanEditMediaItemStreamDetails")
            End If
        End Set
    End Property

    Private _AllowEditPersonalMedia As Boolean = True
    Public Property AllowEditPersonalMedia() As Boolean
        Get
            Return _AllowEditPersonalMedia
        End Get
        Set(ByVal Value As Boolean)
            If Not _AllowEditPersonalMedia.Equals(Value) Then
                _AllowEditPersonalMedia = Value
                NotifyPropertyChanged("AllowEditPersonalMedia")
            End If
        End Set
    End Property

    Private _CanEditLocalJumps As Boolean = True
    Public Property CanEditLocalJumps() As Boolean
        Get
            Return _CanEditLocalJumps
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditLocalJumps.Equals(Value) Then
                _CanEditLocalJumps = Value
                NotifyPropertyChanged("CanEditLocalJumps")
            End If
        End Set
    End Property

    Private _CanEditPersonalJumps As Boolean = True
    Public Property CanEditPersonalJumps() As Boolean
        Get
            Return _CanEditPersonalJumps
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditPersonalJumps.Equals(Value) Then
                _CanEditPersonalJumps = Value
                NotifyPropertyChanged("CanEditPersonalJumps")
            End If
        End Set
    End Property

    Private _CanEditSharedJumps As Boolean = True
    Public Property CanEditSharedJumps() As Boolean
        Get
            Return _CanEditSharedJumps
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanEditSharedJumps.Equals(Value) Then
                _CanEditSharedJumps = Value
                NotifyPropertyChanged("CanEditSharedJumps")
            End If
        End Set
    End Property

    Private _CanExportLocally As Boolean = True
    Public Property CanExportLocally() As Boolean
        Get
            Return _CanExportLocally
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanExportLocally.Equals(Value) Then
                _CanExportLocally = Value
                NotifyPropertyChanged("CanExportLocally")
            End If
        End Set
    End Property

    Private _CanExportRemotely As Boolean = True
    Public Property CanExportRemotely() As Boolean
        Get
            Return _CanExportRemotely
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanExportRemotely.Equals(Value) Then
                _CanExportRemotely = Value
                NotifyPropertyChanged("CanExportRemotely")
            End If
        End Set
    End Property

    Private _CanExportPersonalMediaRemotely As Boolean = True
    Public Property CanExportPersonalMediaRemotely() As Boolean
        Get
            Return _CanExportPersonalMediaRemotely
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanExportPersonalMediaRemotely.Equals(Value) Then
                _CanExportPersonalMediaRemotely = Value
                NotifyPropertyChanged("CanExportPersonalMediaRemotely")
            End If
        End Set
    End Property

    Private _CanImportRemotely As Boolean = True
    Public Property CanImportRemotely() As Boolean
        Get
            Return _CanImportRemotely
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanImportRemotely.Equals(Value) Then
                _CanImportRemotely = Value
                NotifyPropertyChanged("CanImportRemotely")
            End If
        End Set
    End Property

    Private _CanImportMediaPacks As Boolean = True
    Public Property CanImportMediaPacks() As Boolean
        Get
            Return _CanImportMediaPacks
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanImportMediaPacks.Equals(Value) Then
                _CanImportMediaPacks = Value
                NotifyPropertyChanged("CanImportMediaPacks")
            End If
        End Set
    End Property

    Private _CanPublishItems As Boolean = True
    Public Property CanPublishItems() As Boolean
        Get
            Return _CanPublishItems
        End Get
        Set(ByVal Value As Boolean)
            If Not _CanPublishItems.Equals(Value) Then
                _CanPublishItems = Value
                NotifyPropertyChanged("CanPublishItems")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The user's own media range, which AllowEditPersonalMedia lets them edit.
    ''' </summary>
    Public Property PersonalMediaRangeStartId As Integer
    Public Property PersonalMediaRangeEndId As Integer

    ''' <summary>
    ''' Further media ranges the user may write to; stored as JSON text.
    ''' </summary>
    Public Property WriteRanges As New List(Of MediaRange)


    Friend Enum PermissionIdsEnum
        CanEditMediaItemDetails = 1
        CanEditMediaItemCommandDetails = 2
        CanEditMediaItemStreamDetails = 3
        AllowEditPersonalMedia = 4
        CanEditLocalJumps = 11
        CanEditPersonalJumps = 12
        CanEditSharedJumps = 13
        CanExportLocally = 21
        CanExportRemotely = 22
        CanExportPersonalMediaRemotely = 23
        CanImportRemotely = 31
        CanImportMediaPacks = 32
        CanPublishItems = 41
        <EnumFunctions.EnumValueType(GetType(Integer))>
        PersonalMediaRangeStartId = 101
        <EnumFunctions.EnumValueType(GetType(Integer))>
        PersonalMediaRangeEndId = 102
        <EnumFunctions.EnumValueType(GetType(String))>
        WriteRanges = 103
    End Enum

    Friend Overrides Sub SyncFromPermissions(permissions As Directory6.PermissionsList)
        Me.CanEditMediaItemDetails = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditMediaItemDetails, True)
        Me.CanEditMediaItemCommandDetails = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditMediaItemCommandDetails, True)
        Me.CanEditMediaItemStreamDetails = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditMediaItemStreamDetails, True)
        Me.AllowEditPersonalMedia = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.AllowEditPersonalMedia, True)
        Me.CanEditLocalJumps = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditLocalJumps, True)
        Me.CanEditPersonalJumps = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditPersonalJumps, True)
        Me.CanEditSharedJumps = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanEditSharedJumps, True)
        Me.CanExportLocally = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanExportLocally, True)
        Me.CanExportRemotely = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanExportRemotely, True)
        Me.CanExportPersonalMediaRemotely = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanExportPersonalMediaRemotely, True)
        Me.CanImportRemotely = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanImportRemotely, True)
        Me.CanImportMediaPacks = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanImportMediaPacks, True)
        Me.CanPublishItems = permissions.GetPermissionData(Of Boolean)(APP_AREA_ID, PermissionIdsEnum.CanPublishItems, True)
        Me.PersonalMediaRangeStartId = permissions.GetPermissionData(Of Integer)(APP_AREA_ID, PermissionIdsEnum.PersonalMediaRangeStartId, 0)
        Me.PersonalMediaRangeEndId = permissions.GetPermissionData(Of Integer)(APP_AREA_ID, PermissionIdsEnum.PersonalMediaRangeEndId, 0)
        Try
            Me.WriteRanges = If(Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of MediaRange))(permissions.GetPermissionData(Of String)(APP_AREA_ID, PermissionIdsEnum.WriteRanges, "")), New List(Of MediaRange))
        Catch ex As Exception
        End Try
    End Sub

    Friend Overrides Sub SyncToPermissions(permissions As Directory6.PermissionsList)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditMediaItemDetails, CanEditMediaItemDetails, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditMediaItemCommandDetails, CanEditMediaItemCommandDetails, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditMediaItemStreamDetails, CanEditMediaItemStreamDetails, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.AllowEditPersonalMedia, AllowEditPersonalMedia, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditLocalJumps, CanEditLocalJumps, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditPersonalJumps, CanEditPersonalJumps, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanEditSharedJumps, CanEditSharedJumps, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanExportLocally, CanExportLocally, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanExportRemotely, CanExportRemotely, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanExportPersonalMediaRemotely, CanExportPersonalMediaRemotely, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanImportRemotely, CanImportRemotely, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanImportMediaPacks, CanImportMediaPacks, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.CanPublishItems, CanPublishItems, True)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.PersonalMediaRangeStartId, PersonalMediaRangeStartId, 0)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.PersonalMediaRangeEndId, PersonalMediaRangeEndId, 0)
        permissions.SetPermissionData(APP_AREA_ID, PermissionIdsEnum.WriteRanges, Newtonsoft.Json.JsonConvert.SerializeObject(WriteRanges), "")
    End Sub

End Class
