' The base of a Myriad database (MyriadDatabase, and the replication partners' views of one): the
' stations, their settings and attributes, and the media, as the playout and scheduling code
' reads them through IMyriadDatabaseBase. The reading itself is done by the derived class.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports GaldeLio.MyriadDatabaseCore6.Stations

Public MustInherit Class MyriadDatabaseBase
    Implements IMyriadDatabaseBase

#Region "Types"

    ''' <summary>
    ''' An attribute (item type, attribute type and number) that at least one media item uses.
    ''' </summary>
    Public Class AttributeType
        Public Property ItemType As MediaItemTypes
        Public Property AttributeType As AttributesTypeEnum
        Public Property AttributeNumber As Integer

        Public Overrides Function ToString() As String
            Return $"{ItemType}:{AttributeType}:{AttributeNumber}"
        End Function
    End Class

    ''' <summary>
    ''' A live read script file: Reference is its file name, Header the name shown.
    ''' </summary>
    Public Class LiveReadScriptInfo
        Public Property Reference As String
        Public Property Header As String

        Public Overrides Function ToString() As String
            Return Header
        End Function
    End Class

    ''' <summary>
    ''' Filters for reading stations; a property left Nothing does not filter.
    ''' </summary>
    Public Class ReadStationsParams
        Public Property StationType As StationInfo.StationTypeEnum?
        Public Property IsEnabled As Boolean?
        Public Property IsVisible As Boolean?
    End Class

    ''' <summary>
    ''' A media item whose audio a remote player needs, and how soon it needs it.
    ''' </summary>
    Public Structure SyncMediaItemsStruct
        Public Enum SyncTypeEnum
            CurrentlyPlaying
            CurrentlyRecording
            NextFewItems
            Remainder
            ' The segue editor's: a segue item's audio is needed soon; a voice link just
            ' recorded or added is sent as it is being recorded.
            Premaster = NextFewItems
            AudioFileOnly = CurrentlyRecording
            AddOrUpdate = CurrentlyRecording
        End Enum

        Public MediaItem As MediaItem
        Public SyncType As SyncTypeEnum

        Public Sub New(mediaItem As MediaItem, syncType As SyncTypeEnum)
            Me.MediaItem = mediaItem
            Me.SyncType = syncType
        End Sub
    End Structure

    Public Enum CheckItemsSyncTypeEnum
        CheckOnly
        AddToQueue
        ForRemotePlayout
    End Enum

#End Region

#Region "Settings and media"

    Public Property DatabaseSettings As DatabaseSettings Implements IMyriadDatabaseBase.DatabaseSettings

    Public MustOverride ReadOnly Property MediaBasic As Media.IMedia Implements IMyriadDatabaseBase.MediaBasic

    ''' <summary>
    ''' The highest media id the database's settings allow.
    ''' </summary>
    Public ReadOnly Property MaxMediaId As Long Implements IMyriadDatabaseBase.MaxMediaId
        Get
            If DatabaseSettings?.Media Is Nothing Then Return 0
            Return DatabaseSettings.Media.MaxMediaId
        End Get
    End Property

    Public Function IsMediaIdValid(mediaId As Integer) As Boolean Implements IMyriadDatabaseBase.IsMediaIdValid
        Return mediaId > 0 AndAlso mediaId <= MaxMediaId
    End Function

    Public MustOverride Function CheckMediaItemsSyncedAsync(items As List(Of SyncMediaItemsStruct), checkType As CheckItemsSyncTypeEnum) As Task(Of Boolean)
    ''' <summary>
    ''' Checks the items and queues those whose audio is missing here.
    ''' </summary>
    Public Function CheckMediaItemsSyncedAsync(items As List(Of SyncMediaItemsStruct)) As Task(Of Boolean)
        Return CheckMediaItemsSyncedAsync(items, CheckItemsSyncTypeEnum.AddToQueue)
    End Function
    Public MustOverride Function CheckMediaItemFileLastModifiedDateAsync(mediaId As Integer) As Task

#End Region

#Region "Where the database is"

    ''' <summary>
    ''' The shared file locations; Nothing where a database has none of its own.
    ''' </summary>
    Public Overridable Property FileLocations As SharedSettings.FileLocationsClass

    ''' <summary>
    ''' What the database is; Nothing where a database has no description of its own.
    ''' </summary>
    Public Overridable ReadOnly Property DatabaseDescription As DatabaseDescription
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region "Stations"

    Public MustOverride ReadOnly Property Stations As Dictionary(Of Integer, StationInfo) Implements IMyriadDatabaseBase.Stations

    Public MustOverride Function ReadStationInfos(stationType As StationInfo.StationTypeEnum?, isEnabledState As Boolean?, silentMode As Boolean) As List(Of StationInfo)
    Public MustOverride Function ReadStationInfos(params As ReadStationsParams) As ObjectResult(Of List(Of StationInfo))
    Public MustOverride Function ReadStationInfosAsync(stationType As StationInfo.StationTypeEnum?, isEnabledState As Boolean?, silentMode As Boolean) As Task(Of List(Of StationInfo))
    Public MustOverride Function ReadStationInfosAsync(params As ReadStationsParams) As Task(Of ObjectResult(Of List(Of StationInfo)))

    Public MustOverride Function GetStationSettings(stationId As Integer, silentMode As Boolean) As StationSettings Implements IMyriadDatabaseBase.GetStationSettings
    Public MustOverride Function GetSharedPlayoutLog(stationId As Integer, silentMode As Boolean) As MyriadLog
    Public MustOverride Function GetStationLogoFilename(stationId As Integer) As String
    Public MustOverride Function GetStationAttributesId(actualStationId As Integer) As Integer Implements IMyriadDatabaseBase.GetStationAttributesId
    Public MustOverride Function GetStationAdvertLinesId(actualStationId As Integer) As Integer Implements IMyriadDatabaseBase.GetStationAdvertLinesId
    Public MustOverride Function ReadStationEnablerCodeAsync(stationId As Integer, ignoreCache As Boolean, forceRenewal As Boolean, silentMode As Boolean) As Task(Of StationEnablerCodeInfo) Implements IMyriadDatabaseBase.ReadStationEnablerCodeAsync

    Public MustOverride Function ReadLiveReadScripts() As List(Of LiveReadScriptInfo)
    Public MustOverride Function ReadLiveReadScript(reference As String) As String

#End Region

#Region "Station attributes"

    ''' <summary>
    ''' Each attributes station's attributes, by attributes station id; filled by
    ''' CacheAllStationAttributesAsync.
    ''' </summary>
    Public Property StationsAttributes As Dictionary(Of Integer, List(Of StationAttribute)) Implements IMyriadDatabaseBase.StationsAttributes

    Public MustOverride Function ReadStationAttributes(Optional stationId As Integer = -1, Optional itemType As MediaItemTypes = -1, Optional attributeType As AttributesTypeEnum = -1, Optional silentMode As Boolean = False) As List(Of StationAttribute)
    Public MustOverride Function ReadStationAttributesAsync(Optional stationId As Integer = -1, Optional itemType As MediaItemTypes = CType(-1, MediaItemTypes), Optional attributeType As AttributesTypeEnum = CType(-1, AttributesTypeEnum), Optional silentMode As Boolean = False) As Task(Of List(Of StationAttribute))
    Public MustOverride Function ReadActiveStationAttributesAsync(stationId As Integer, silentMode As Boolean) As Task(Of List(Of AttributeType)) Implements IMyriadDatabaseBase.ReadActiveStationAttributesAsync
    Public MustOverride Function ReadActiveChildAttributesForParentAttributeAsync(params As ReadActiveChildAttributesParams) As Task(Of ObjectResult(Of List(Of Integer))) Implements IMyriadDatabaseBase.ReadActiveChildAttributesForParentAttributeAsync
    Public MustOverride Function ReadAttributeTypesAsync() As Task(Of List(Of AttributeTypeInfo))

    ''' <summary>
    ''' Reads every station's attributes and caches them by station. Returns False, keeping the
    ''' cache, when they cannot be read.
    ''' </summary>
    Public Async Function CacheAllStationAttributesAsync() As Task(Of Boolean)
        Dim allAttributes As List(Of StationAttribute) = Await ReadStationAttributesAsync(-1, CType(-1, MediaItemTypes), CType(-1, AttributesTypeEnum), True)
        If allAttributes Is Nothing Then Return False
        StationsAttributes = allAttributes.GroupBy(Function(a) a.StationId).ToDictionary(Function(g) g.Key, Function(g) g.ToList)
        Return True
    End Function

    Public Function GetAllStationAttributes(attributesStationId As Integer, honourAlphabeticSortSetting As Boolean) As List(Of StationAttribute) Implements IMyriadDatabaseBase.GetAllStationAttributes
        Dim attributes As List(Of StationAttribute) = Nothing
        If StationsAttributes Is Nothing OrElse Not StationsAttributes.TryGetValue(attributesStationId, attributes) Then Return New List(Of StationAttribute)
        Return SortIfSet(attributes, honourAlphabeticSortSetting)
    End Function

    Public Function GetStationAttributes(attributesStationId As Integer, itemType As MediaItemTypes, attributeType As AttributesTypeEnum, honourAlphabeticSortSetting As Boolean) As List(Of StationAttribute) Implements IMyriadDatabaseBase.GetStationAttributes
        Return SortIfSet(GetAllStationAttributes(attributesStationId, False).Where(Function(a) a.ItemType = itemType AndAlso a.AttributeType = attributeType), honourAlphabeticSortSetting)
    End Function

    Public Function GetStationAttribute(attributesStationId As Integer, itemType As MediaItemTypes, attributeType As AttributesTypeEnum, attributeNumber As Integer) As StationAttribute Implements IMyriadDatabaseBase.GetStationAttribute
        Return GetAllStationAttributes(attributesStationId, False).FirstOrDefault(Function(a) a.ItemType = itemType AndAlso a.AttributeType = attributeType AndAlso a.AttributeNumber = attributeNumber)
    End Function

    ''' <summary>
    ''' The station's attribute of the type whose description (or, with matchAliases, one of
    ''' whose aliases) is the given text, ignoring case; an Undefined item type matches any.
    ''' Nothing when there is none.
    ''' </summary>
    Public Function FindAttributeByDescription(description As String, attributesStationId As Integer, itemType As MediaItemTypes, attributeType As AttributesTypeEnum, matchAliases As Boolean) As StationAttribute
        If String.IsNullOrWhiteSpace(description) Then Return Nothing
        Dim text = description.Trim
        Dim candidates = GetAllStationAttributes(attributesStationId, False).Where(Function(a) a.AttributeType = attributeType AndAlso (itemType = MediaItemTypes.Undefined OrElse a.ItemType = itemType)).ToList
        Dim found = candidates.FirstOrDefault(Function(a) String.Equals(a.Description?.Trim, text, StringComparison.CurrentCultureIgnoreCase))
        If found Is Nothing AndAlso matchAliases Then
            found = candidates.FirstOrDefault(Function(a) a.Aliases IsNot Nothing AndAlso a.Aliases.Any(Function(al) String.Equals(al?.Trim, text, StringComparison.CurrentCultureIgnoreCase)))
        End If
        Return found
    End Function

    Private Function SortIfSet(attributes As IEnumerable(Of StationAttribute), honourAlphabeticSortSetting As Boolean) As List(Of StationAttribute)
        If honourAlphabeticSortSetting AndAlso DatabaseSettings?.Media IsNot Nothing AndAlso DatabaseSettings.Media.SortAttributesAlphabetically Then
            Return attributes.OrderBy(Function(a) a.Description, StringComparer.CurrentCultureIgnoreCase).ToList
        End If
        Return attributes.OrderBy(Function(a) a.AttributeNumber).ToList
    End Function

    ''' <summary>
    ''' The name of an attribute type, such as Category or Categories.
    ''' </summary>
    Public Function GetAttributeTypeDescription(attrType As AttributesTypeEnum, plural As Boolean) As String Implements IMyriadDatabaseBase.GetAttributeTypeDescription
        Dim description As String = EnumFunctions.EnumDescription(attrType)
        If Not plural Then Return description
        If description.EndsWith("y") Then Return description.Substring(0, description.Length - 1) & "ies"
        Return description & "s"
    End Function

#End Region

End Class
