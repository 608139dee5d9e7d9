Imports System.Data.SqlClient
Imports GaldeLio.Directory6
Imports GaldeLio.HardCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Gen5
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

    ''' <summary>
    ''' Returns only playout stations that pass FilterStationsByLicense; silentMode is passed
    ''' through to the read.
    ''' </summary>
    Public Async Function ReadAllStationsWithAttributesAsync(ByVal silentMode As Boolean) As Task(Of List(Of StationInfo))
        ' Using disposes the wait cursor even when the read throws.
        Using w As New WaitCursor
            Dim l As List(Of StationInfo) = (Await ReadStationInfosAsync(StationInfo.StationTypeEnum.Playout, True, silentMode))?.ToList
            If l IsNot Nothing Then l = l.Where(AddressOf FilterStationsByLicense).ToList
            Return l
        End Using
    End Function

    ''' <summary>
    ''' A station passes when the enabler code of its station (its parent's, for a child station)
    ''' has been read and validated and has not expired. Only validated codes are cached, so a
    ''' station whose code was refused, or not yet read, is left out.
    ''' </summary>
    Private Function FilterStationsByLicense(station As StationInfo) As Boolean
        Dim info As StationEnablerCodeInfo = Nothing
        Return _StationEnablerCodeCache.TryGetValue(If(station.ParentStationId, station.StationId), info) AndAlso info IsNot Nothing AndAlso Not info.HasExpired
    End Function


End Class
