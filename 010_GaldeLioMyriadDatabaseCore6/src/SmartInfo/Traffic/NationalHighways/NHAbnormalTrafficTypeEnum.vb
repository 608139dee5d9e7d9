Imports Newtonsoft.Json

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' This is used to say what type of traffic is being queued
    ''' </summary>
    Public Enum NHAbnormalTrafficTypeEnum
        ''' <summary>
        ''' This is used to say that the traffic shall be defined as stationary.
        ''' </summary>
        <JsonProperty("stationaryTraffic")> StationaryTraffic = 0
        ''' <summary>
        ''' This is used to say that the traffic shall be defined as queuing.
        ''' </summary>
        <JsonProperty("queuingTraffic")> QueuingTraffic = 1
        ''' <summary>
        ''' This is used to say that the traffic shall be defined as driving slowly.
        ''' </summary>
        <JsonProperty("slowTraffic")> SlowTraffic = 2
        ''' <summary>
        ''' This is used to say that the traffic shall be defined as heavy.
        ''' </summary>
        <JsonProperty("heavyTraffic")> HeavyTraffic = 3
        ''' <summary>
        ''' This is used to say that the traffic should be defined as abnormal but that further information is not available.
        ''' </summary>
        <JsonProperty("unspecifiedAbnormalTraffic")> UnspecifiedAbnormalTraffic = 4
        ''' <summary>
        ''' This is used to say that the traffic condition shall be defined with a comment.
        ''' </summary>
        <JsonProperty("other")> Other = 5
        ''' <summary>
        ''' ExtendedG has no summary. Every number here is explicit, so a new member takes 7 or
        ''' higher rather than reusing one. Each JsonProperty text is the member name in camel case,
        ''' and renaming a member leaves that text unchanged.
        ''' </summary>
        <JsonProperty("extendedG")> ExtendedG = 6
    End Enum
End Namespace
