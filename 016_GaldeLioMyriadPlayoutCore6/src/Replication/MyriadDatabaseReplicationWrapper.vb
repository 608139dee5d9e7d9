Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo

Namespace Replication

''' <summary>
''' A database reached through a replication partner (another database or the Remote Edit Server),
''' seen as a MyriadDatabaseBase so the media windows can browse it: its settings, stations and
''' station attributes are read once by InitializeAsync; media reads go to the partner.
''' </summary>
Public Class MyriadDatabaseReplicationWrapper
    Inherits MyriadDatabaseBase

    Private _Partner As IReplicationPartner
    Private ReadOnly _Stations As New Dictionary(Of Integer, StationInfo)
    Private _StationAttributes As New List(Of StationAttribute)
    Private _MediaBasic As MediaReplicationWrapper

    Public ReadOnly Property ReplicationPartner As IReplicationPartner
        Get
            Return _Partner
        End Get
    End Property

    ''' <summary>
    ''' False when the partner's settings or stations cannot be read.
    ''' </summary>
    Public Async Function InitializeAsync(partner As IReplicationPartner) As Task(Of Boolean)
        _Partner = partner
        _MediaBasic = New MediaReplicationWrapper With {.ReplicationPartner = partner}
        If partner Is Nothing Then Return False

        Dim settings = Await partner.ReadDatabaseSettingsAsync()
        If settings?.Result Is Nothing Then Return False
        DatabaseSettings = settings.Result

        Dim stations = Await partner.ReadStationsAsync(Nothing)
        If stations?.Result Is Nothing Then Return False
        _Stations.Clear()
        For Each station In stations.Result
            _Stations(station.StationId) = station
        Next

        Dim attributes = Await partner.ReadStationAttributesAsync(Nothing, Nothing, Nothing)
        _StationAttributes = If(attributes?.Result, New List(Of StationAttribute))
        StationsAttributes = _StationAttributes.GroupBy(Function(a) a.StationId).ToDictionary(Function(g) g.Key, Function(g) g.ToList())
        Return True
    End Function

    Private Function Wait(Of T)(work As Func(Of Task(Of T))) As T
        Return Task.Run(work).Result
    End Function

    Public Overrides ReadOnly Property MediaBasic As Media.IMedia
        Get
            Return _MediaBasic
        End Get
    End Property

    ''' <summary>
    ''' A partner's media items are not compared here; the items count as in step.
    ''' </summary>
    Public Overrides Function CheckMediaItemsSyncedAsync(items As List(Of SyncMediaItemsStruct), checkType As CheckItemsSyncTypeEnum) As Task(Of Boolean)
        Return Task.FromResult(True)
    End Function

    Public Overrides Function CheckMediaItemFileLastModifiedDateAsync(mediaId As Integer) As Task
        Return Task.CompletedTask
    End Function

#Region "Stations"

    Public Overrides ReadOnly Property Stations As Dictionary(Of Integer, StationInfo)
        Get
            Return _Stations
        End Get
    End Property

    Public Overrides Function ReadStationInfos(stationType As StationInfo.StationTypeEnum?, isEnabledState As Boolean?, silentMode As Boolean) As List(Of StationInfo)
        Return _Stations.Values.Where(Function(s) (Not stationType.HasValue OrElse s.StationType = stationType.Value) AndAlso
                                                  (Not isEnabledState.HasValue OrElse s.IsEnabled = isEnabledState.Value)).ToList()
    End Function

    Public Overrides Function ReadStationInfos(params As ReadStationsParams) As ObjectResult(Of List(Of StationInfo))
        Dim result = ReadStationInfos(params?.StationType, params?.IsEnabled, True)
        If params?.IsVisible.HasValue Then result = result.Where(Function(s) s.IsVisible = params.IsVisible.Value).ToList()
        Return New ObjectResult(Of List(Of StationInfo))(result)
    End Function

    Public Overrides Function ReadStationInfosAsync(stationType As StationInfo.StationTypeEnum?, isEnabledState As Boolean?, silentMode As Boolean) As Task(Of List(Of StationInfo))
        Return Task.FromResult(ReadStationInfos(stationType, isEnabledState, silentMode))
    End Function

    Public Overrides Function ReadStationInfosAsync(params As ReadStationsParams) As Task(Of ObjectResult(Of List(Of StationInfo)))
        Return Task.FromResult(ReadStationInfos(params))
    End Function

    Public Overrides Function GetStationSettings(stationId As Integer, silentMode As Boolean) As StationSettings
        If _Partner Is Nothing Then Return Nothing
        Return Wait(Function() _Partner.ReadStationSettingsAsync(stationId))?.Result
    End Function

    ''' <summary>
    ''' A partner's log is not played here.
    ''' </summary>
    Public Overrides Function GetSharedPlayoutLog(stationId As Integer, silentMode As Boolean) As MyriadLog
        Return Nothing
    End Function

    Public Overrides Function GetStationLogoFilename(stationId As Integer) As String
        Return ""
    End Function

    ''' <summary>
    ''' As the local database: the station's family when stations have their own attributes, else 0.
    ''' </summary>
    Public Overrides Function GetStationAttributesId(actualStationId As Integer) As Integer
        If DatabaseSettings?.Media Is Nothing OrElse Not DatabaseSettings.Media.EnablePerStationAttributes Then Return 0
        Dim s As StationInfo = Nothing
        If Not _Stations.TryGetValue(actualStationId, s) Then Return -1
        Return s.FamilyStationId
    End Function

    Public Overrides Function GetStationAdvertLinesId(actualStationId As Integer) As Integer
        If DatabaseSettings?.Media Is Nothing OrElse Not (DatabaseSettings.Media.EnablePerStationAttributes OrElse DatabaseSettings.Media.EnablePerStationAdvertLines) Then Return 0
        Dim s As StationInfo = Nothing
        If Not _Stations.TryGetValue(actualStationId, s) Then Return -1
        Return s.FamilyStationId
    End Function

    Public Overrides Async Function ReadStationEnablerCodeAsync(stationId As Integer, ignoreCache As Boolean, forceRenewal As Boolean, silentMode As Boolean) As Task(Of StationEnablerCodeInfo)
        If _Partner Is Nothing Then Return Nothing
        Return (Await _Partner.ReadStationEnablerCodeAsync(stationId))?.Result
    End Function

    ''' <summary>
    ''' Live read scripts are not replicated.
    ''' </summary>
    Public Overrides Function ReadLiveReadScripts() As List(Of LiveReadScriptInfo)
        Return New List(Of LiveReadScriptInfo)
    End Function

    Public Overrides Function ReadLiveReadScript(reference As String) As String
        Return ""
    End Function

#End Region

#Region "Station attributes"

    Public Overrides Function ReadStationAttributes(Optional stationId As Integer = -1, Optional itemType As MediaItemTypes = -1, Optional attributeType As AttributesTypeEnum = -1, Optional silentMode As Boolean = False) As List(Of StationAttribute)
        Return _StationAttributes.Where(Function(a) (stationId = -1 OrElse a.StationId = stationId) AndAlso
                                                   (itemType = CType(-1, MediaItemTypes) OrElse a.ItemType = itemType) AndAlso
                                                   (attributeType = CType(-1, AttributesTypeEnum) OrElse a.AttributeType = attributeType)).ToList()
    End Function

    Public Overrides Function ReadStationAttributesAsync(Optional stationId As Integer = -1, Optional itemType As MediaItemTypes = CType(-1, MediaItemTypes), Optional attributeType As AttributesTypeEnum = CType(-1, AttributesTypeEnum), Optional silentMode As Boolean = False) As Task(Of List(Of StationAttribute))
        Return Task.FromResult(ReadStationAttributes(stationId, itemType, attributeType, silentMode))
    End Function

    Public Overrides Async Function ReadActiveStationAttributesAsync(stationId As Integer, silentMode As Boolean) As Task(Of List(Of AttributeType))
        If _Partner Is Nothing Then Return New List(Of AttributeType)
        Return If((Await _Partner.ReadActiveStationAttributesAsync(stationId))?.Result, New List(Of AttributeType))
    End Function

    Public Overrides Async Function ReadActiveChildAttributesForParentAttributeAsync(params As ReadActiveChildAttributesParams) As Task(Of ObjectResult(Of List(Of Integer)))
        If _Partner Is Nothing Then Return New ObjectResult(Of List(Of Integer))(New List(Of Integer))
        Return Await _Partner.ReadActiveChildAttributesForParentAttributeAsync(params)
    End Function

    Public Overrides Async Function ReadAttributeTypesAsync() As Task(Of List(Of AttributeTypeInfo))
        If _Partner Is Nothing Then Return New List(Of AttributeTypeInfo)
        Return If((Await _Partner.ReadAttributeTypesAsync())?.Result, New List(Of AttributeTypeInfo))
    End Function

#End Region

End Class

End Namespace
