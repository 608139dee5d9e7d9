' Contract for the core database object: settings, basic media access with Id validation,
' per-station info and settings, enabler-code reads, and station attribute lookups. Stations and
' StationsAttributes are dictionaries keyed by station Id. The attribute lookups take an
' attributes-station Id, which GetStationAttributesId returns for an actual station Id.
' GetStationAdvertLinesId gives the corresponding Id for advert lines.
Option Explicit On
Option Strict On
Option Infer On

Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.SchedulerGroups

Public Interface IMyriadDatabaseBase
    Property DatabaseSettings As DatabaseSettings
    ReadOnly Property MediaBasic As Media.IMedia
    ReadOnly Property MaxMediaId As Int64

    ReadOnly Property Stations As Dictionary(Of Integer, StationInfo)
    Property StationsAttributes As Dictionary(Of Integer, List(Of StationAttribute))

    Function IsMediaIdValid(mediaId As Integer) As Boolean
    Function GetStationSettings(stationId As Integer, silentMode As Boolean) As StationSettings
    Function ReadStationEnablerCodeAsync(stationId As Integer, ignoreCache As Boolean, forceRenewal As Boolean, silentMode As Boolean) As Task(Of StationEnablerCodeInfo)
    Function GetAttributeTypeDescription(attrType As AttributeTypeInfo.AttributesTypeEnum, plural As Boolean) As String
    Function GetAllStationAttributes(attributesStationId As Integer, honourAlphabeticSortSetting As Boolean) As List(Of StationAttribute)
    Function GetStationAttributes(attributesStationId As Integer, itemType As MyriadCore6.MediaItemTypes, attributeType As AttributeTypeInfo.AttributesTypeEnum, honourAlphabeticSortSetting As Boolean) As List(Of StationAttribute)
    ''' <summary>
    ''' Takes an attribute number in place of the sort flag and returns a single attribute for that
    ''' item type and attribute type.
    ''' </summary>
    Function GetStationAttribute(attributesStationId As Integer, itemType As MyriadCore6.MediaItemTypes, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer) As StationAttribute
    Function GetStationAttributesId(actualStationId As Integer) As Integer
    Function GetStationAdvertLinesId(actualStationId As Integer) As Integer
    Function ReadActiveStationAttributesAsync(stationId As Integer, silentMode As Boolean) As Task(Of List(Of MyriadDatabaseBase.AttributeType))
    Function ReadActiveChildAttributesForParentAttributeAsync(params As ReadActiveChildAttributesParams) As Task(Of Common6.ObjectResult(Of List(Of Integer)))

End Interface
