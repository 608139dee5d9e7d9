' Describes one entry of an auto hook list as a plain serializable record, with no change
' notification or validation. It names the media item and its list item type, the section of the
' item to use in seconds, and any volume changes. Newtonsoft.Json writes each property under a
' short key. Through IgnoreAndPopulate it omits values equal to their type default, so a zero
' MediaId or section time is not written.
Imports GaldeLio.SmoothStream6
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Public Class AutoHookListItem
    Private _MediaId As Integer
    <JsonProperty(PropertyName:="mId", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property MediaId As Integer
        Get
            Return _MediaId
        End Get
        Set(value As Integer)
            _MediaId = value
        End Set
    End Property

    Private _ListItemType As MyriadMediaEngineCore6.MediaListItem.ListItemTypeEnum
    <JsonProperty(PropertyName:="typ", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    <JsonConverter(GetType(EnumNameJsonConverter))>
    Public Property ListItemType As MyriadMediaEngineCore6.MediaListItem.ListItemTypeEnum
        Get
            Return _ListItemType
        End Get
        Set(value As MyriadMediaEngineCore6.MediaListItem.ListItemTypeEnum)
            _ListItemType = value
        End Set
    End Property

    ''' <summary>
    ''' A start and end of zero are defaults, so they are dropped from the JSON and read back as
    ''' zero when the key is absent. Nothing here checks that the start comes before the end.
    ''' </summary>
    Private _SectionStartSeconds As Single
    <JsonProperty(PropertyName:="sSt", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property SectionStartSeconds As Single
        Get
            Return _SectionStartSeconds
        End Get
        Set(value As Single)
            _SectionStartSeconds = value
        End Set
    End Property

    Private _SectionEndSeconds As Single
    <JsonProperty(PropertyName:="sEn", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property SectionEndSeconds As Single
        Get
            Return _SectionEndSeconds
        End Get
        Set(value As Single)
            _SectionEndSeconds = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until assigned. The setter keeps the caller's list instance, so later changes to
    ''' that list show through this property.
    ''' </summary>
    Private _VolumeChanges As List(Of VolumeChange)
    <JsonProperty(PropertyName:="vol", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property VolumeChanges As List(Of VolumeChange)
        Get
            Return _VolumeChanges
        End Get
        Set(value As List(Of VolumeChange))
            _VolumeChanges = value
        End Set
    End Property

End Class
