Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections.Database.Log
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.InvalidatedQueryTypes
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Connections.RES


''' <summary>
''' Log access for a station. Nearly every member takes the station id first, and results come back
''' wrapped in result objects rather than as bare values.
''' </summary>
Public Interface ILogSr
#Region "Read Log Hour Items"
    'Reads a log item given its reference. Populates additional info as specified.
    Function ReadLogPreviousItem(stationId As Integer, reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As ObjectResult(Of LogItem)

    'Reads a log item given its reference. Populates additional info as specified.
    Function ReadLogItem(stationId As Integer, reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As ObjectResult(Of LogItem)

    'Reads log items for the given station and specified sequence bases.
    Function ReadLogItemsFromSequence(stationId As Integer, startSequence As LogItemSequence, endSequence As LogItemSequence, additionalInfo As LogItemAdditionalInfoEnum, Optional additionalWhereSQL As String = "") As ObjectResult(Of LogItems)

    'Reads log items for the given station, starting from the specified sequence and retrieving the given number of items.
    Function ReadLogItemsFromCount(stationId As Integer, startSequence As LogItemSequence, numberItems As Integer, additionalInfo As LogItemAdditionalInfoEnum, Optional additionalWhereSQL As String = "") As ObjectResult(Of LogItems)

    'Reads a log item given its reference. Populates additional info as specified.
    Function ReadLogNextItem(stationId As Integer, reference As Integer, additionalInfo As LogItemAdditionalInfoEnum) As ObjectResult(Of LogItem)

    'Reads log items for the given station and specified sequence bases.
    Function ReadLogHourStartItemFromSequence(stationId As Integer, sequenceBase As Integer) As ObjectResult(Of ILog.HourStartItem)

    'Reads log items for the given station and specified sequence bases.
    Function ReadLogHourStartItemFromDate(stationId As Integer, hourDateTime As Date) As ObjectResult(Of ILog.HourStartItem)

    'Reads log hour start items between the given dates for the given station.
    Function ReadLogHourStartItems(stationId As Integer, startHourUtc As Date, endHourUtc As Date) As Threading.Tasks.Task(Of ObjectResult(Of List(Of ILog.HourStartItem)))

    Function ReadLogDisplayItems(stationId As Integer, startSequence As LogItemSequence, endSequence As LogItemSequence) As Task(Of ObjectResult(Of ILog.ReadDisplayItemsResult))

    ''' <summary>
    ''' Takes sequence bases as plain integers covering a range of hours, unlike
    ''' ReadLogDisplayItems, which takes full sequences.
    ''' </summary>
    Function ReadDisplayItemsForHoursAsync(
        stationId As Integer,
        startSequenceBase As Integer,
        endSequenceBase As Integer,
        populateMissingSequences As Boolean) As Task(Of ObjectResult(Of LogItems))

    ''' <summary>
    ''' The params object carries its own StationId as well as this argument, so set both to the
    ''' same station.
    ''' </summary>
    Function ReadLogDisplayItemsForHoursWithParams(
        stationId As Integer,
        params As ReadLogDisplayItemsForHoursParams) As Task(Of ObjectResult(Of List(Of LogItem)))

#End Region

#Region " Item sequence functions "
    Function ReadLogItemSequence(stationId As Integer, reference As Integer) As LogItemSequenceResult

    Function ReadLogFirstSequence(stationId As Integer) As LogItemSequenceResult

    Function ReadLogPreviousItemSequenceByItemType(stationId As Integer, startReference As Integer, itemType As MyriadItemTypes) As LogItemSequenceResult
    Function ReadLogNextItemSequenceFromSequence(stationId As Integer, startSequence As LogItemSequence) As LogItemSequenceResult

    Function ReadLogNextItemSequenceFromReference(stationId As Integer, startReference As Integer) As LogItemSequenceResult

    Function ReadLogNextItemSequenceByItemType(stationId As Integer, startReference As Integer, itemType As MyriadItemTypes) As LogItemSequenceResult

    Function ReadLogLastSequence(stationId As Integer) As LogItemSequenceResult

    ''' <summary>
    ''' Sequence offsets can be looked up from a whole LogItemSequence here, or from separate base
    ''' and index values in the next overload.
    ''' </summary>
    Function ReadLogItemSequenceByOffsetFromOffset(stationId As Integer, sequence As LogItemSequence, offset As Integer) As LogItemSequenceResult

    Function ReadLogItemSequenceByOffsetFromIndex(stationId As Integer, sequenceBase As Integer, sequenceIndex As Integer, offset As Integer) As LogItemSequenceResult
#Region " Near log items "
    ''' <summary>
    ''' Takes a full LogItemSequence but returns an IntegerResult, not a sequence.
    ''' </summary>
    Function ReadNearestItemSequenceBaseByOffsetAsync(
        stationId As Integer,
        sequenceBase As LogItemSequence,
        maxOffset As Integer,
        maxHours As Integer) As Task(Of IntegerResult)

    Function ReadLogFirstItemSequenceAfterTime(
        stationId As Integer,
        startTime As Date) As LogItemSequenceResult
#End Region
#End Region

#Region " Log functions "
    Function AddLogHour(params As AddLogHourParams) As Task(Of BooleanResult)

#Region "Write a new log item"
    'Writes a new log item at the end of the hour relative to the given sequence.
    Function WriteNewLogItem(stationId As Integer, logItem As LogItem) As IntegerResult

    'Writes a new log item at the end of the hour relative to the given sequence.
    Function WriteNewLogItemWithParams(stationId As Integer, params As MyriadLog.WriteItemParams) As IntegerResult
#End Region

#Region "Write an existing log item"
    'Writes the specified log item with the given sequence base and index. The log item is assumed to exist the log.
    Function WriteLogItem(stationId As Integer, item As LogItem) As BooleanResult

    'Writes the specified log item with the given sequence base and index. The log item is assumed to exist the log.
    Function WriteLogItemWithParams(stationId As Integer, params As MyriadLog.WriteItemParams) As BooleanResult
#End Region

    ''' <summary>
    ''' None of these takes a log item. Each one yields a sequence, worked out from one neighbouring
    ''' sequence or from both.
    ''' </summary>
    Function GetLogInsertSequenceBefore(stationId As Integer, itemSequence As LogItemSequence) As LogItemSequenceResult
    Function GetLogSequenceBetween(stationId As Integer, prevItemSequence As LogItemSequence, postItemSequence As LogItemSequence) As LogItemSequenceResult
    Function GetLogInsertSequenceAfter(stationId As Integer, itemSequence As LogItemSequence) As LogItemSequenceResult

    'Soft deletes a log item given its reference.
    Function DeleteLogItemAsync(stationId As Integer, reference As Integer, softDelete As Boolean, deleteVoiceLink As Boolean) As Task(Of BooleanResult)

    'Soft deletes a log item given its reference or sequence.
    Function DeleteLogItemWithParams(stationId As Integer, params As DeleteLogItemParams) As Task(Of BooleanResult)

    'Restores a soft deleted log item given its reference.
    Function RestoreLogItemAsync(stationId As Integer, reference As Integer) As Task(Of BooleanResult)

    'Copies a log item from a given reference to a destination
    Function CopyLogItem(stationId As Integer, sourceReference As Integer, copyToBeforeSequence As LogItemSequence) As BooleanResult

    'Moves a log item or chain from a given sequence to a destination.
    Function MoveLogItem(stationId As Integer, itemSequence As LogItemSequence, moveToBeforeSequence As LogItemSequence) As LogItemSequenceResult

    'Returns a new log item containing the information for the given media item.
    Function GetNewLogItemFromMediaItem(stationId As Integer, mediaItem As MediaItem) As ObjectResult(Of LogItem)

    'Returns a new log item containing the information for the given media id.
    Function GetNewLogItemFromMediaId(stationId As Integer, mediaId As Integer) As ObjectResult(Of LogItem)

    'Fills a log item with the information of the given media item.
    Function FillExistingLogItemFromMediaItem(logItem As LogItem, mediaItem As MediaItem, chainType As MyriadLog.FillLogItemChainTypeEnum) As ObjectResult(Of LogItem)

    'Sets the given item flags for the given log item.
    Function SetLogItemFlags(stationId As Integer, logReference As Double, itemFlags As LogItemFlagsEnum) As BooleanResult

    'Sets the lock state for the given log item.
    Function SetLogItemLocked(stationId As Integer, logReference As Double, isLocked As Boolean) As BooleanResult

    'Sets the chain type for the hook item at or after the given sequence
    Function SetLogItemChainTypeAsync(stationId As Integer, itemSequence As LogItemSequence, newChainType As LogItemChainTypeEnum) As Task(Of BooleanResult)

    'Changes the mode of the given log hour
    Function ChangeLogHourMode(stationId As Integer, sequenceBase As Integer, newHourMode As DbCoreShared.QaeModeEnum) As BooleanResult

    ''' <summary>
    ''' Starts from a full LogItemSequence rather than a sequence base, and applies to all items in
    ''' the hour. SetLogItemChainTypeAsync changes a single hook item instead.
    ''' </summary>
    Function SetAllLogItemsInHourChainTypeAsync(
        stationId As Integer,
        startSequence As LogItemSequence,
        newChainType As LogItemChainTypeEnum) As Task(Of BooleanResult)
#End Region

#Region " Log Hook Autohook Population "
    'Populates the autohook parameters of the log hook item
    Function PopulateAutoHookLogItem(stationId As Integer, item As LogItem) As ObjectResult(Of LogItem)
#End Region

    ''' <summary>
    ''' Both references are strings, so numeric references must be converted by the caller.
    ''' </summary>
    Function LogActionToLogHistory(
        stationId As Integer,
        eventId As SecurityLogging.ScheduledLogEventIdsEnum,
        firstReference As String,
        secondReference As String,
        notes As String,
        success As Directory6.DirectoryEventStatusEnum) As VoidResult

#Region " Log Changes "
    ''' <summary>
    ''' Begin, finish and the active check take only the station id. There is no handle to tell one
    ''' bulk change from another on the same station.
    ''' </summary>
    Function GetBulkChangeManager(stationId As Integer, reason As LogBulkChangeManager.BulkChangeManagerReasonEnum) As ObjectResult(Of LogBulkChangeManager)
    Function IsBulkChangeActive(stationId As Integer) As BooleanResult
    Function BeginBulkChange(stationId As Integer) As VoidResult
    Function FinishBulkChange(stationId As Integer) As VoidResult
    ''' <summary>
    ''' The structure is passed ByRef, so the implementation can overwrite the caller's copy. Read
    ''' the start-time values from params after the call, not from a copy taken before it.
    ''' </summary>
    Function UpdateHourStartTimes(stationId As Integer, ByRef params As ILog.UpdateStartTimesStructure) As BooleanResult

#Region " Log Change Notification "
    ''' <summary>
    ''' notificationReference is the only key that RemoveLogChangeNotification takes, so keep the
    ''' value passed here to remove this request later.
    ''' </summary>
    Function RequestLogChangeNotificationAsync(stationId As Integer, startHourUtc As Date, endHourUtc As Date, notificationReference As Integer) As Task(Of BooleanResult)
    Function RemoveLogChangeNotification(stationId As Integer, notificationReference As Integer) As VoidResult
#End Region

#End Region

    Function CanEditScheduledLogHour(stationId As Integer, hourUtc As Date) As BooleanResult

    ''' <summary>
    ''' Returns a GuidResult rather than the outcome of the publish itself. MixdownLogHour and
    ''' RefreshLogByTask follow the same shape.
    ''' </summary>
    Function PublishLogHourToMixcloud(params As PublishLogHourToMixcloudMyriadTask.PublishLogHourToMixcloudTaskParams) As Task(Of GuidResult)

    Function MixdownLogHour(params As LogHourMixdownMyriadTask.LogHourMixdownTaskParams) As Task(Of GuidResult)
    ''' <summary>
    ''' Source and destination station ids are separate, so an hour can be copied from one station's
    ''' log into another station's log.
    ''' </summary>
    Function CopyHour(sourceStationId As Integer, destStationId As Integer, params As CopyLogHourParams) As BooleanResult

    Function RefreshLogByTask(stationId As Integer, callbackId As Integer, params As Scheduling.LogRefreshParams) As Task(Of GuidResult)

    Function UpdateItemWithListenerRequest(stationId As Integer, params As UpdateItemWithListenerRequestParams) As Task(Of BooleanResult)

#Region " Parameter Types "

    ''' <summary>
    ''' Mirrors the arguments of ReadDisplayItemsForHoursAsync, with Info added.
    ''' </summary>
    Class ReadLogDisplayItemsForHoursParams
        Public Property StationId As Integer
        Public Property StartSequenceBase As Integer
        Public Property EndSequenceBase As Integer
        Public Property PopulateMissingSequences As Boolean
        Public Property Info As ReadDisplayItemsInfoEnum
    End Class

    Class UpdateItemWithListenerRequestParams
        Public Property Reference As Integer
        Public Property LockSlotIfNoRequestFound As Boolean
        Public Property UpdateHourTimings As Boolean
    End Class

#End Region

End Interface

End Namespace
