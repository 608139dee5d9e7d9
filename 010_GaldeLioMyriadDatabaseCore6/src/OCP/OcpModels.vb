' Defines the serializable snapshot of a station's current state: the controller location,
' surrounding log items, show details and presenters, the running status, and the latest social
' and app notification results, plus per-output update statuses. Data contract and Json.NET
' attributes together shape how each member is written.
Imports System.Runtime.Serialization
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6.NowPlaying
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace OCP

<DataContract>
Public Class OcpCurrentInfo

    ''' <summary>
    ''' EmitDefaultValue True keeps Controller in data contract output even when it is Nothing.
    ''' </summary>
    <DataMember(EmitDefaultValue:=True)>
    Public Property Controller As LocationInfo

    ''' <summary>
    ''' EmitDefaultValue False drops this member, and each of the next four, from data contract
    ''' output while it is Nothing.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property PreviousItems As List(Of LogItem)

    <DataMember(EmitDefaultValue:=False)>
    Public Property CurrentItem As LogItem

    <DataMember(EmitDefaultValue:=False)>
    Public Property NextItems As List(Of LogItem)

    <DataMember(EmitDefaultValue:=False)>
    Public Property ShowInfo As ShowInformation

    <DataMember(EmitDefaultValue:=False)>
    Public Property ShowPresenters As List(Of Contact)

    ''' <summary>
    ''' Json.NET writes the enum name here instead of its numeric value.
    ''' </summary>
    <DataMember>
    <JsonConverter(GetType(StringEnumConverter))>
    Public Property RunningStatus As OcpStationRunningStatusEnum

    <DataMember>
    Public Property LastSocialReference As String

    <DataMember>
    Public Property LastTwitterPost As String

    <DataMember>
    Public Property TwitterStatus As String

    <DataMember>
    Public Property LastBlueskyPost As String

    <DataMember>
    Public Property BlueskyStatus As String

    <DataMember>
    Public Property LastFacebookPost As String

    <DataMember>
    Public Property FacebookStatus As String

    <DataMember>
    Public Property LastAppNotificationMessage As String

    <DataMember>
    Public Property AppNotificationStatus As String

    <DataMember>
    Public Property TravelFlagIsActive As Boolean

    <DataMember>
    Public Property OutputStatuses As List(Of OcpOutputStatus)

End Class

''' <summary>
''' Entries of OcpCurrentInfo.OutputStatuses, where Status is likewise written by name in JSON.
''' </summary>
Public Class OcpOutputStatus

    Public Property Reference As Integer

    Public Property OutputType As OutputTypeEnum

    Public Property Destination As String

    <JsonConverter(GetType(StringEnumConverter))>
    Public Property Status As UpdateStatusEnum

End Class

End Namespace
