' Replication calls for clock assignment sets and playout log hours are passed on to this
' partner's MyriadDatabase, and each reply is wrapped in an IntegerResult, BooleanResult or
' ObjectResult. The clock assignment methods go to the database's ScheduleStorage. The log methods
' first get the station's shared playout log and then read, delete or add hours through it. When
' the log cannot be found, the caller gets a failed result with the station id in its message
' instead of an exception.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadLog
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.MyriadPlayoutCore6.Connections.RES
Imports System.Threading
Namespace Replication
Partial Public Class MyriadDatabaseReplicationPartner
    Implements IReplicationPartner
    ''' <summary>
    ''' On success the caller gets the set's own SetReference back as the integer. Otherwise the
    ''' storage result is wrapped, so its failure reaches the caller.
    ''' </summary>
    Public Async Function WriteClockAssignmentSetAsync(assignmentSet As Schedule.ClockAssignmentSet, flags As Schedule.Storage.WriteFlags) As Task(Of IntegerResult) Implements IReplicationPartner.WriteClockAssignmentSetAsync
        Dim result = Await MyriadDatabase.ScheduleStorage.WriteClockAssignmentSetAsync(assignmentSet, flags)
        If result.Result Then
            Return New IntegerResult(assignmentSet.SetReference)
        Else
            Return New IntegerResult(result)
        End If
    End Function
    Public Async Function SetClockAssignmentSetAsDefaultAsync(stationId As Integer, setReference As Integer) As Task(Of BooleanResult) Implements IReplicationPartner.SetClockAssignmentSetAsDefaultAsync
        ' The storage result, success or failure, is returned as a BooleanResult.
        Dim result = Await MyriadDatabase.ScheduleStorage.SetClockAssignmentSetAsDefaultAsync(stationId, setReference, True)
        Return New BooleanResult(result)
    End Function
    Public Async Function ReadLogHourStartItemsAsync(stationId As Integer, startHourUtc As Date, endHourUtc As Date) As Task(Of ObjectResult(Of List(Of ILog.HourStartItem))) Implements IReplicationPartner.ReadLogHourStartItemsAsync
        ' Each log method looks up the station's shared playout log first. A Nothing log returns
        ' at once with a failed result and reaches no storage.
        Dim log = Me.MyriadDatabase.GetSharedPlayoutLog(stationId, True)
        If log Is Nothing Then Return New ObjectResult(Of List(Of ILog.HourStartItem)) With {.FailMessage = String.Format(PlayoutStringResources.Station0CouldNotBeFoundText, stationId)}
        ' Both hour bounds are UTC. CancellationToken.None means this read cannot be cancelled
        ' from here.
        Dim result = Await log.ReadHourStartItemsAsync(startHourUtc, endHourUtc, CancellationToken.None, True)
        Return New ObjectResult(Of List(Of ILog.HourStartItem))(result)
    End Function

    Public Async Function ReadLogItemsFromSequenceAsync(stationId As Integer, startSequence As LogItemSequence, endSequence As LogItemSequence, additionalInfo As LogItemAdditionalInfoEnum, additionalWhereSQL As String) As Task(Of ObjectResult(Of LogItems)) Implements IReplicationPartner.ReadLogItemsFromSequenceAsync
        Await Task.CompletedTask
        Dim log = Me.MyriadDatabase.GetSharedPlayoutLog(stationId, True)
        If log Is Nothing Then Return New ObjectResult(Of LogItems) With {.FailMessage = String.Format(PlayoutStringResources.Station0CouldNotBeFoundText, stationId)}
        Dim result = Await log.ReadItemsAsync(startSequence, endSequence, additionalInfo, additionalWhereSQL)
        ' The null-conditional operators keep this line from throwing. If the read or its Result
        ' is Nothing, the items, message and exception are passed on as Nothing.
        Return New ObjectResult(Of LogItems)(result?.Result?.LogItems, result?.FailMessage, result?.Exception)
    End Function

    Public Async Function DeleteLogHoursAsync(params As MyriadLog.DeleteHoursParams) As Task(Of BooleanResult) Implements IReplicationPartner.DeleteLogHoursAsync
        ' params.StationId must hold a value, because .Value is read before the log lookup.
        Dim log = Me.MyriadDatabase.GetSharedPlayoutLog(params.StationId.Value, True)
        If log Is Nothing Then Return New BooleanResult With {.FailMessage = String.Format(PlayoutStringResources.Station0CouldNotBeFoundText, params.StationId)}
        Dim result = Await log.DeleteHoursAsync(params, Nothing, Nothing)
        Return New BooleanResult(result)
    End Function
    Public Async Function AddLogHourAsync(params As AddLogHourParams) As Task(Of Common6.BooleanResult) Implements IReplicationPartner.AddLogHourAsync
        ' Nothing params fail before any station lookup.
        If params Is Nothing Then Return New BooleanResult With {.FailMessage = DatabaseResources.NoParametersSuppliedText}
        Await Task.CompletedTask
        Dim log = Me.MyriadDatabase.GetSharedPlayoutLog(params.StationId, True)
        If log Is Nothing Then Return New BooleanResult With {.FailMessage = String.Format(PlayoutStringResources.Station0CouldNotBeFoundText, params.StationId)}
        ' The matching item is taken before AddHour so that its sequence and timestamp can be used
        ' afterwards.
        Dim firstEvent = params.LogItems.Where(Function(l) l.ItemType = CType(98, MyriadItemTypes)).FirstOrDefault()
        Dim result = log.AddHour(params.HourDateTimeUtc, params.LogItems, params.UpdateTiming, params.ActionLogNotes, params.AddToHistory, True)
        ' The stamp is changed only when AddHour succeeded and the caller asked to inhibit the
        ' automatic update. The hour's last-modified time is then set to the item's own time in
        ' UTC. The outcome of that update does not change the returned result.
        If result AndAlso params.InhibitAutoUpdateLastModified Then
            Dim updateResult = Await log.SetHourLastModifiedAsync(firstEvent.ItemSequence.SequenceBase, firstEvent.LastModifiedDateTime.ToUniversalTime)
            If updateResult?.FailOrExceptionMessage <> "" Then
            End If
        End If
        Return New BooleanResult(result)
    End Function
End Class
End Namespace
