' Defines the classes Newtonsoft.Json fills when it deserializes a JSON response. SongfactsResult
' is the root and holds Songinfo, Songfacts and Debug; Debug nests Settings, which nests Input and
' Internal. Each JsonProperty attribute binds a property to its exact JSON key, so a property may
' be renamed, but the attribute strings must match the keys. Any object absent from the JSON stays
' Nothing.
Imports Newtonsoft.Json

Namespace Songfacts.Songs
Public Class SongfactsResult
    <JsonProperty("result")>
    Public Property Result As Boolean

    ''' <summary>
    ''' The brackets let the Visual Basic keyword Error serve as a property name; the JSON key is
    ''' still error.
    ''' </summary>
    <JsonProperty("error")>
    Public Property [Error] As String

    <JsonProperty("songinfo")>
    Public Property Songinfo As Songinfo

    <JsonProperty("songfacts")>
    Public Property Songfacts As Songfacts

    <JsonProperty("debug")>
    Public Property Debug As Debug
End Class

Public Class Debug
    <JsonProperty("key")>
    Public Property Key As String

    <JsonProperty("settings")>
    Public Property Settings As Settings

    <JsonProperty("timer")>
    Public Property Timer As String
End Class

Public Class Settings
    <JsonProperty("category")>
    Public Property Category As String

    <JsonProperty("matchtype")>
    Public Property Matchtype As String

    ''' <summary>
    ''' The brackets only escape the identifier; the attribute still reads the key action.
    ''' </summary>
    <JsonProperty("action")>
    Public Property [Action] As String

    <JsonProperty("input")>
    Public Property Input As Input

    <JsonProperty("internal")>
    Public Property Internal As Internal
End Class

Public Class Input
    <JsonProperty("artistname")>
    Public Property Artistname As String

    <JsonProperty("songtitle")>
    Public Property Songtitle As String
End Class

Public Class Internal
    <JsonProperty("songfacts_id_matched")>
    Public Property SongfactsIdMatched As Long
End Class

Public Class Songfacts
    <JsonProperty("totalfound")>
    Public Property Totalfound As Long

    <JsonProperty("limit")>
    Public Property Limit As Long

    <JsonProperty("skipped")>
    Public Property Skipped As Long

    <JsonProperty("displayed")>
    Public Property Displayed As Long

    <JsonProperty("facts")>
    Public Property Facts As List(Of String)
End Class

Public Class Songinfo
    <JsonProperty("tracktitle")>
    Public Property Tracktitle As String

    <JsonProperty("title_string")>
    Public Property TitleString As String

    <JsonProperty("artistname")>
    Public Property Artistname As String

    <JsonProperty("artist_string")>
    Public Property ArtistString As String

    <JsonProperty("year")>
    Public Property Year As String
End Class
End Namespace
