' Holds one log item's position, type, status, estimated UTC start, length, media number, title,
' artist and attribute list as a JSON record. Newtonsoft.Json attributes give each property a
' short key.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Public Class LogItemsMediaAttributes
    <JsonProperty(PropertyName:="seq")>
    Public Property ItemSequence As LogItemSequence

    <JsonProperty(PropertyName:="typ")>
    Public Property ItemType As MyriadItemTypes

    <JsonProperty(PropertyName:="sta")>
    Public Property ItemStatus As LogItemStatusEnum

    <JsonProperty(PropertyName:="est")>
    Public Property EstimatedStartDateUtc As Date

    <JsonProperty(PropertyName:="len")>
    Public Property ImpactLength As TimeSpan

    <JsonProperty(PropertyName:="mId")>
    Public Property MediaId As Integer

    ''' <summary>
    ''' Title, artist and attribute list are left out of the JSON while Nothing. A record missing
    ''' them reads back with them at Nothing.
    ''' </summary>
    <JsonProperty(PropertyName:="tit", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property ItemTitle As String

    <JsonProperty(PropertyName:="ar1", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property ArtistName1 As String

    <JsonProperty(PropertyName:="attrs", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property MediaAttributes As List(Of ItemAttribute)

End Class
