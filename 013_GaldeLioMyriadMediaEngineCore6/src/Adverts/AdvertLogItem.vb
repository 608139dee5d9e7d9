' Holds one advert log entry for Json.NET: a UTC time, media id, titles, duration and optional
' text fields.
Imports Newtonsoft.Json

Namespace Adverts
Public Class AdvertLogItem

    Public Property DateTimeUtc As DateTime
    Public Property MediaId As Integer


    ''' <summary>
    ''' IgnoreAndPopulate omits this from JSON while it is Nothing, and on reading fills in its
    ''' default when it is absent.
    ''' </summary>
    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property MediaExternalReference As String


    Public Property AdvertTitle As String

    Public Property AdvertSubTitle As String

    Public Property Duration As TimeSpan

    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property SchedulerReference As String

    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property Notes As String


End Class
End Namespace
