' Implements the clock, clock-assignment-set and log-reading members of IReplicationPartner by
' handing each call to the shared _ResClient field. Every method passes its arguments on
' unchanged, awaits the client's task and returns its result object as is. So this part of the
' class keeps no state, checks no arguments and needs no call order.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage

Namespace Replication
Partial Public Class ResReplicationPartner
    Implements IReplicationPartner


    ''' <summary>
    ''' The station used for attributes and the expansion flag go to the client untouched, and the
    ''' returned clock is not cached here.
    ''' </summary>
    Public Async Function ReadClockAsync(clockReference As Integer, attributesStationId As Integer, expandClockInClock As Boolean) As Task(Of ObjectResult(Of Clock)) Implements IReplicationPartner.ReadClockAsync
        Return Await _ResClient.ReadClockAsync(clockReference, attributesStationId, expandClockInClock)
    End Function

    ''' <summary>
    ''' includeDeleted is passed on as given, so whether deleted sets appear in the list depends
    ''' only on the client call.
    ''' </summary>
    Public Async Function ReadClockAssignmentSetInfosAsync(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of ClockAssignmentSetInfo))) Implements IReplicationPartner.ReadClockAssignmentSetInfosAsync
        Return Await _ResClient.ReadClockAssignmentSetInfosAsync(stationId, includeDeleted)
    End Function

    Public Async Function ReadClockAssignmentSetAsync(setReference As Integer, stationId As Integer) As Task(Of ObjectResult(Of ClockAssignmentSet)) Implements IReplicationPartner.ReadClockAssignmentSetAsync
        Return Await _ResClient.ReadClockAssignmentSetAsync(setReference, stationId)
    End Function

    ''' <summary>
    ''' The write flags reach the client unmodified, and the IntegerResult it produces is returned
    ''' without inspection.
    ''' </summary>
    Public Async Function WriteClockAssignmentSetAsync(assignmentSet As ClockAssignmentSet, flags As WriteFlags) As Task(Of IntegerResult) Implements IReplicationPartner.WriteClockAssignmentSetAsync
        Return Await _ResClient.WriteClockAssignmentSetAsync(assignmentSet, flags)
    End Function

    Public Async Function SetClockAssignmentSetAsDefaultAsync(stationId As Integer, setReference As Integer) As Task(Of BooleanResult) Implements IReplicationPartner.SetClockAssignmentSetAsDefaultAsync
        Return Await _ResClient.SetClockAssignmentSetAsDefaultAsync(stationId, setReference)
    End Function

    ''' <summary>
    ''' Neither hour bound is converted between time zones or checked for order before it is passed
    ''' on.
    ''' </summary>
    Public Async Function ReadLogHourStartItemsAsync(stationId As Integer, startHourUtc As Date, endHourUtc As Date) As Task(Of ObjectResult(Of List(Of ILog.HourStartItem))) Implements IReplicationPartner.ReadLogHourStartItemsAsync
        Return Await _ResClient.ReadLogHourStartItemsAsync(stationId, startHourUtc, endHourUtc)
    End Function

    ''' <summary>
    ''' The extra where-clause text is passed on verbatim along with both sequence bounds.
    ''' </summary>
    Public Async Function ReadLogItemsFromSequenceAsync(stationId As Integer, startSequence As LogItemSequence, endSequence As LogItemSequence, additionalInfo As LogItemAdditionalInfoEnum, additionalWhereSQL As String) As Task(Of ObjectResult(Of LogItems)) Implements IReplicationPartner.ReadLogItemsFromSequenceAsync
        Return Await _ResClient.ReadLogItemsFromSequenceAsync(stationId, startSequence, endSequence, additionalInfo, additionalWhereSQL)
    End Function
End Class
End Namespace
