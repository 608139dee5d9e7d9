' Exposes station, schedule and database-description operations of a replication partner by
' handing each call to the shared _ResClient and returning its result. Most methods await the
' client and return what it gives back unchanged. ReadStationInfoAsync is the only one that checks
' the client first and may rebuild the result. WriteStationInfoAsync never reaches the client and
' always reports failure.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logging

Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Stations

Imports GaldeLio.MyriadPlayoutCore6.Directory
Imports GaldeLio.MyriadPlayoutCore6.Replication


Namespace Replication

Partial Public Class ResReplicationPartner
    Implements IReplicationPartner

#Region " Database Description "

    Public Async Function GetDatabaseDescriptionAsync() As Task(Of ObjectResult(Of DatabaseDescription)) Implements IReplicationPartner.GetDatabaseDescriptionAsync
        ' The client's result, whether it succeeded or failed, is passed straight back to the
        ' caller.
        Return Await _ResClient.GetDatabaseDescriptionAsync()
    End Function

#End Region

#Region " Schedule Items "

    Public Async Function ReadScheduleItemsModifiedSinceAsync(ByVal stationId As Integer, _
                                                              ByVal itemType As IScheduleElement.ScheduleElementType, _
                                                              Optional ByVal modifiedSinceUtc As Date? = Nothing) As Task(Of ObjectResult(Of List(Of ScheduleItemsModifiedSinceResult))) _
                                                              Implements IReplicationPartner.ReadScheduleItemsModifiedSinceAsync

        ' modifiedSinceUtc is forwarded exactly as given, including when it is Nothing.
        Return Await _ResClient.ReadScheduleItemsModifiedSinceAsync(stationId, itemType, modifiedSinceUtc)
    End Function

#End Region

#Region " Stations "

    Public Async Function ReadStationsAsync(ByVal params As MyriadDatabaseBase.ReadStationsParams) _
        As Task(Of ObjectResult(Of List(Of StationInfo))) Implements IReplicationPartner.ReadStationsAsync

        Return Await _ResClient.ReadStationsAsync(params)
    End Function

    Public Async Function ReadStationInfoAsync(ByVal stationId As Integer) As Task(Of ObjectResult(Of StationInfo)) _
        Implements IReplicationPartner.ReadStationInfoAsync

        Dim res As New ObjectResult(Of StationInfo)
        ' Without a client, the method returns a failed result carrying the not-connected message
        ' instead of attempting the call.
        If _ResClient Is Nothing Then
            res.FailMessage = My.Resources.GeneralResources.NotConnectedText
            Return res
        End If

        Dim resData As ObjectResult(Of StationInfo) = Await _ResClient.ReadStationInfoAsync(stationId)
        ' The null-conditional test catches two cases: resData itself being Nothing, or resData
        ' holding no StationInfo. Either way, a new ObjectResult is built from resData through its
        ' constructor rather than returning resData.
        If resData?.Result Is Nothing Then
            Return New ObjectResult(Of StationInfo)(resData)
        Else
            Return resData
        End If
    End Function

    Public Async Function CreateStationWithParamsAsync(ByVal params As MyriadDatabase.CreateStationParams) As Task(Of BooleanResult) Implements IReplicationPartner.CreateStationWithParamsAsync
        Return Await _ResClient.CreateStationWithParamsAsync(params)
    End Function

    Public Async Function WriteStationInfoAsync(ByVal info As StationInfo) As Task(Of BooleanResult) Implements IReplicationPartner.WriteStationInfoAsync
        ' Not supported by RES
        Await Task.CompletedTask
        ' The Await exists so the Async method contains an await. The returned BooleanResult
        ' always carries this fail message.
        Return New BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.ResReplicationPartnerDoesNotSupportRemotelyUpdatingStationDetailsText}
    End Function

    Public Async Function ReadStationEnablerCodeAsync(ByVal stationId As Integer) As Task(Of ObjectResult(Of StationEnablerCodeInfo)) Implements IReplicationPartner.ReadStationEnablerCodeAsync
        ' The client method's name ends in InfoAsync. Its result is returned without inspection.
        Dim resData As ObjectResult(Of StationEnablerCodeInfo) = Await _ResClient.ReadStationEnablerCodeInfoAsync(stationId)
        Return resData
    End Function

#End Region

End Class

End Namespace
