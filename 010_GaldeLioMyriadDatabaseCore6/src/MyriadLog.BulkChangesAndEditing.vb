Imports System.IO
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Public Class MyriadLog
    Implements ILog

#Region "Bulk changes"

    Private _BulkChangeCount As Integer
    Private ReadOnly _BulkChangeLock As New Object

    ''' <summary>
    ''' True while at least one bulk change is open; views and the audio engine hold back their
    ''' per-item reloads until the last one finishes.
    ''' </summary>
    Public ReadOnly Property IsBulkChangeActive As Boolean Implements ILog.IsBulkChangeActive
        Get
            Return _BulkChangeCount > 0
        End Get
    End Property

    ''' <summary>
    ''' The manager begins a bulk change now and finishes it when disposed.
    ''' </summary>
    Public Function GetBulkChangeManager(reason As LogBulkChangeManager.BulkChangeManagerReasonEnum) As LogBulkChangeManager Implements ILog.GetBulkChangeManager
        Return New LogBulkChangeManager(Me, reason)
    End Function

    Public Sub BeginBulkChange(reason As LogBulkChangeManager.BulkChangeManagerReasonEnum) Implements ILog.BeginBulkChange
        SyncLock _BulkChangeLock
            _BulkChangeCount += 1
        End SyncLock
    End Sub

    ''' <summary>
    ''' Bulk changes nest; only the finish of the outermost one raises BulkChangeFinished.
    ''' </summary>
    Public Sub FinishBulkChange(reason As LogBulkChangeManager.BulkChangeManagerReasonEnum) Implements ILog.FinishBulkChange
        Dim finished As Boolean
        SyncLock _BulkChangeLock
            If _BulkChangeCount > 0 Then _BulkChangeCount -= 1
            finished = (_BulkChangeCount = 0)
        End SyncLock
        If finished Then
            RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(New LogItemSequence, ILog.ItemChangeTypeEnum.BulkChangeFinished, reason))
        End If
    End Sub

#End Region

#Region "Reading"

    Public Function ReadItemsAsync(startSequence As LogItemSequence, endSequence As LogItemSequence, additionalInfo As LogItemAdditionalInfoEnum, additionalWhereSQL As String) As Task(Of ObjectResult(Of ILog.ReadItemsResult)) Implements ILog.ReadItemsAsync
        Return Task.Run(Function()
                            Try
                                Dim endReached As Boolean
                                Dim items = PrvReadItems(startSequence, endSequence, 0, additionalInfo, additionalWhereSQL, endReached, True)
                                If items Is Nothing Then
                                    Return New ObjectResult(Of ILog.ReadItemsResult)(Nothing, My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadLogItemsTimingText)
                                End If
                                Return New ObjectResult(Of ILog.ReadItemsResult)(New ILog.ReadItemsResult(items) With {.EndOfLogReached = endReached})
                            Catch ex As Exception
                                Return New ObjectResult(Of ILog.ReadItemsResult)(ex.Message, ex)
                            End Try
                        End Function)
    End Function

    Public Function ReadDisplayItemsAsync(startSequence As LogItemSequence, endSequence As LogItemSequence, ct As CancellationToken, silentMode As Boolean) As Task(Of ILog.ReadDisplayItemsResult) Implements ILog.ReadDisplayItemsAsync
        Return Task.Run(Function()
                            Dim endReached As Boolean
                            Dim items = PrvReadItems(startSequence, endSequence, 0, LogItemAdditionalInfoEnum.MediaItem, "", endReached, silentMode)
                            If items Is Nothing OrElse ct.IsCancellationRequested Then Return Nothing
                            Return New ILog.ReadDisplayItemsResult(items.ToList) With {.EndOfLogReached = endReached}
                        End Function, ct)
    End Function

    ''' <summary>
    ''' Reads whole hours, from the first index of startSequenceBase to the last of
    ''' endSequenceBase. With populateMissingSequences, an hour with no rows still gives its hour
    ''' start item, so the hour can be shown and inserted into.
    ''' </summary>
    Public Async Function ReadDisplayItemsForHoursAsync(startSequenceBase As Integer, endSequenceBase As Integer, populateMissingSequences As Boolean, info As ReadDisplayItemsInfoEnum, ct As CancellationToken, silentMode As Boolean) As Task(Of List(Of LogItem)) Implements ILog.ReadDisplayItemsForHoursAsync
        Dim startSequence As New LogItemSequence(startSequenceBase, 0)
        Dim endSequence As New LogItemSequence(endSequenceBase, Integer.MaxValue)
        Dim additionalInfo = If(info = ReadDisplayItemsInfoEnum.MediaAttributes, LogItemAdditionalInfoEnum.MediaItem Or LogItemAdditionalInfoEnum.MediaScheduling, LogItemAdditionalInfoEnum.MediaItem)
        Dim read = Await Task.Run(Function()
                                      Dim endReached As Boolean
                                      Return PrvReadItems(startSequence, endSequence, 0, additionalInfo, "", endReached, silentMode)
                                  End Function, ct)
        If read Is Nothing OrElse ct.IsCancellationRequested Then Return Nothing
        Dim items As List(Of LogItem) = read.ToList

        If populateMissingSequences Then
            Dim hourUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(startSequenceBase)
            Dim lastHourUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(endSequenceBase)
            While hourUtc <= lastHourUtc AndAlso Not ct.IsCancellationRequested
                Dim sequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(hourUtc)
                If Not items.Any(Function(i) i.ItemSequence.SequenceBase = sequenceBase) Then
                    Dim hourStart = ReadHourStartItem(hourUtc, silentMode)
                    If hourStart IsNot Nothing Then
                        Dim hourItem As New LogItem
                        hourStart.FillLogItem(hourItem)
                        Dim insertAt = items.FindIndex(Function(i) i.ItemSequence.SequenceBase > sequenceBase)
                        If insertAt < 0 Then items.Add(hourItem) Else items.Insert(insertAt, hourItem)
                    End If
                End If
                hourUtc = hourUtc.AddHours(1)
            End While
        End If

        Return items
    End Function

    ''' <summary>
    ''' One entry per hour from startHourUtc to endHourUtc inclusive that has an hour start row.
    ''' </summary>
    Public Function ReadHourStartItemsAsync(startHourUtc As Date, endHourUtc As Date, ct As CancellationToken, silentMode As Boolean) As Task(Of List(Of ILog.HourStartItem)) Implements ILog.ReadHourStartItemsAsync
        Return Task.Run(Function()
                            Dim results As New List(Of ILog.HourStartItem)
                            Dim hourUtc = ModGeneral.RoundDownToHour(startHourUtc)
                            While hourUtc <= endHourUtc AndAlso Not ct.IsCancellationRequested
                                Dim item = ReadHourStartItem(hourUtc, silentMode)
                                If item IsNot Nothing Then results.Add(item)
                                hourUtc = hourUtc.AddHours(1)
                            End While
                            Return results
                        End Function, ct)
    End Function

#End Region

#Region "Editing"

    ''' <summary>
    ''' A soft delete sets the SoftDeleted status bit, so RestoreItemAsync can bring the item
    ''' back; otherwise the row is removed. A locked (playing) item is left alone.
    ''' </summary>
    Public Async Function DeleteItemAsync(deleteItemParams As DeleteLogItemParams, silentMode As Boolean) As Task(Of Boolean) Implements ILog.DeleteItemAsync
        If deleteItemParams Is Nothing OrElse deleteItemParams.Reference = 0 Then Return False

        Dim item = Await Task.Run(Function() ReadItem(deleteItemParams.Reference, LogItemAdditionalInfoEnum.None))
        If item Is Nothing Then Return False
        If IsItemLocked(item.ItemFlags, item.PlayingLocation, item.PlayingState, False, silentMode) Then Return False

        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim sql As String
                If deleteItemParams.SoftDelete Then
                    sql = $"UPDATE [{_TableName}] SET ItemStatus=@ItemStatus, LastEditLocationId=@LastEditLocationId, LastMajorEditAction=@LastMajorEditAction, LastModifiedDateUtc=GETUTCDATE() WHERE [Reference]=@Reference"
                Else
                    sql = $"DELETE FROM [{_TableName}] WHERE [Reference]=@Reference"
                End If
                Using command As New SqlClient.SqlCommand(sql, connection)
                    command.Parameters.Add("@Reference", SqlDbType.Int).Value = deleteItemParams.Reference
                    If deleteItemParams.SoftDelete Then
                        command.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = item.ItemStatus Or LogItemStatusEnum.SoftDeleted
                        command.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                        command.Parameters.Add("@LastMajorEditAction", SqlDbType.Int).Value = LogItem.LastMajorEditActionEnum.SoftDeleted
                    End If
                    Await ExecuteNonQueryRetryAsync(command, 5, 10)
                End Using
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToRestoreLogItem0Text, deleteItemParams.Reference), ex, silentMode)
            Return False
        End Try

        If deleteItemParams.DeleteVoiceLinkMediaItem AndAlso item.MediaId > 0 AndAlso item.ItemType = MyriadItemTypes.VoiceLink Then
            Await _MyriadDatabase.Media.DeleteItemAsync(item.MediaId, Nothing, silentMode)
        End If

        ItemEditedUpdateTimes(item.ItemSequence.SequenceBase, item.ItemSequence.SequenceIndex, item.ItemType, silentMode)
        RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(item.ItemSequence,
            If(deleteItemParams.SoftDelete, ILog.ItemChangeTypeEnum.SoftDeleted, ILog.ItemChangeTypeEnum.Deleted), Nothing))
        Return True
    End Function

    ''' <summary>
    ''' Writes a new copy of the item just before copyToBeforeSequence.
    ''' </summary>
    Public Function CopyItem(sourceReference As Integer, copyToBeforeSequence As LogItemSequence, allowEmptyHourCreation As Boolean, silentMode As Boolean) As Boolean Implements ILog.CopyItem
        Dim item = ReadItem(sourceReference, LogItemAdditionalInfoEnum.All)
        If item Is Nothing Then Return False
        Dim newSequence = GetInsertSequenceBefore(copyToBeforeSequence, allowEmptyHourCreation, silentMode)
        If newSequence.SequenceBase = 0 Then Return False
        newSequence.Reference = 0
        item.ItemSequence = newSequence
        If Not WriteNewItem(item, silentMode) Then Return False
        RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(item.ItemSequence, ILog.ItemChangeTypeEnum.Copied, sourceReference))
        Return True
    End Function

    ''' <summary>
    ''' Gives the item the sequence just before moveToBeforeSequence and returns it; an empty
    ''' sequence when the item can't be read, is locked or can't be written.
    ''' </summary>
    Public Function MoveLogItem(itemSequence As LogItemSequence, moveToBeforeSequence As LogItemSequence, allowEmptyHourCreation As Boolean, silentMode As Boolean) As LogItemSequence Implements ILog.MoveLogItem
        Dim item = If(itemSequence.Reference <> 0, ReadItem(itemSequence.Reference, LogItemAdditionalInfoEnum.All),
                      ReadItems(itemSequence, itemSequence, LogItemAdditionalInfoEnum.All, "", silentMode)?.FirstOrDefault)
        If item Is Nothing Then Return Nothing
        If IsItemLocked(item.ItemFlags, item.PlayingLocation, item.PlayingState, False, silentMode) Then Return Nothing
        Dim oldSequence = item.ItemSequence
        Dim newSequence = GetInsertSequenceBefore(moveToBeforeSequence, allowEmptyHourCreation, silentMode)
        If newSequence.SequenceBase = 0 Then Return Nothing
        newSequence.Reference = item.Reference
        item.ItemSequence = newSequence
        If Not WriteItem(item, silentMode) Then Return Nothing
        ItemEditedUpdateTimes(oldSequence.SequenceBase, oldSequence.SequenceIndex, item.ItemType, silentMode)
        If oldSequence.SequenceBase <> newSequence.SequenceBase Then
            ItemEditedUpdateTimes(newSequence.SequenceBase, newSequence.SequenceIndex, item.ItemType, silentMode)
        End If
        RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(newSequence, ILog.ItemChangeTypeEnum.Moved, oldSequence))
        Return newSequence
    End Function

    ''' <summary>
    ''' The hour's mode is kept in the first information field of its hour start row.
    ''' </summary>
    Public Function ChangeHourMode(sequenceBase As Integer, newHourMode As DbCoreShared.QaeModeEnum, silentMode As Boolean) As Boolean Implements ILog.ChangeHourMode
        If sequenceBase <= 0 Then Return False
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Using command As New SqlClient.SqlCommand($"UPDATE [{_TableName}] SET Information1=@HourMode, LastEditLocationId=@LastEditLocationId, LastModifiedDateUtc=GETUTCDATE() WHERE [SequenceBase]=@SequenceBase AND [SequenceIndex]=@SequenceIndex", connection)
                    command.Parameters.Add("@HourMode", SqlDbType.Int).Value = CInt(newHourMode)
                    command.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                    command.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase
                    command.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = HourStartIndex()
                    If ExecuteNonQueryRetry(command, 5, 250) = 0 Then Return False
                End Using
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadLogHourModeForHourReference0Text, LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime), ex, silentMode)
            Return False
        End Try
        RaiseEvent HoursChangedEvent(Me, New ILog.LogHoursChangedEventArgs(LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase), LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase), ILog.HoursChangeTypeEnum.BulkTimingUpdate))
        Return True
    End Function

#End Region

#Region "Auto hooks and billboard"

    ''' <summary>
    ''' Fills an auto hook item's media list with the hooks of the songs that follow it: the
    ''' settings come from the item's first information string (JSON), else the station's
    ''' defaults. Returns False when no song with a hook follows within the hours to look at.
    ''' </summary>
    Public Function PopulateAutoHookLogItem(item As LogItem, silentMode As Boolean) As Boolean Implements ILog.PopulateAutoHookLogItem
        If item Is Nothing Then Return False

        Dim params As AutoHookParams = Nothing
        If Not String.IsNullOrWhiteSpace(item.InformationString(1)) AndAlso item.InformationString(1).TrimStart.StartsWith("{") Then
            Try
                params = JsonConvert.DeserializeObject(Of AutoHookParams)(item.InformationString(1))
            Catch ex As Exception
                params = Nothing
            End Try
        End If
        If params Is Nothing Then params = If(StationSettings?.AutoHooks?.Defaults, New AutoHookParams)
        If params.NumberItems <= 0 Then Return False

        ' Songs after this item, up to the end of the last hour to look at.
        Dim startSequence = If(item.ItemSequence.SequenceBase > 0, item.ItemSequence, GetSequenceWithHourStartIndex(ModGeneral.RoundDownToHour(Date.UtcNow)))
        Dim lastHourUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(startSequence.SequenceBase).AddHours(Math.Max(1, params.NumberHours) - 1)
        Dim following = ReadItems(New LogItemSequence(startSequence.SequenceBase, startSequence.SequenceIndex + 1), GetSequenceWithLastIndex(lastHourUtc),
                                  LogItemAdditionalInfoEnum.MediaItem, "", silentMode)

        Dim songs As New List(Of MediaItem)
        If following IsNot Nothing Then
            For Each logItem As LogItem In following
                If params.StopAtNextHook AndAlso (logItem.ItemType = MyriadItemTypes.AutoHook OrElse logItem.ItemType = MyriadItemTypes.LiveAutoHook) Then Exit For
                If logItem.ItemType = MyriadItemTypes.Song AndAlso logItem.MediaItem IsNot Nothing AndAlso logItem.MediaItem.Hook.Length > TimeSpan.Zero Then
                    songs.Add(logItem.MediaItem)
                End If
            Next
        End If

        Select Case params.SelectionMode
            Case AutoHookParams.SelectionModeEnum.Random
                Dim rnd As New Random
                songs = songs.OrderBy(Function(s) rnd.Next).Take(params.NumberItems).ToList
            Case AutoHookParams.SelectionModeEnum.NextReverse
                songs = songs.Take(params.NumberItems).Reverse.ToList
            Case Else
                songs = songs.Take(params.NumberItems).ToList
        End Select

        Dim list As New MediaList
        If songs.Count = 0 Then
            If params.AlternateMediaId <= 0 Then Return False
            Dim alternate = _MyriadDatabase.Media.ReadItem(params.AlternateMediaId, silentMode)
            If alternate Is Nothing Then Return False
            list.AddItem(alternate, MediaListItem.ListItemTypeEnum.Full)
        Else
            Dim separator = If(params.SeparatorMediaId > 0, _MyriadDatabase.Media.ReadItem(params.SeparatorMediaId, silentMode), Nothing)
            If params.StartMediaId > 0 Then
                Dim startItem = _MyriadDatabase.Media.ReadItem(params.StartMediaId, silentMode)
                If startItem IsNot Nothing Then list.AddItem(startItem, MediaListItem.ListItemTypeEnum.Full)
            End If
            For n = 0 To songs.Count - 1
                If n > 0 AndAlso separator IsNot Nothing Then list.AddItem(separator, MediaListItem.ListItemTypeEnum.Separator)
                list.AddItem(songs(n), MediaListItem.ListItemTypeEnum.Hook)
            Next
            If params.EndMediaId > 0 Then
                Dim endItem = _MyriadDatabase.Media.ReadItem(params.EndMediaId, silentMode)
                If endItem IsNot Nothing Then list.AddItem(endItem, MediaListItem.ListItemTypeEnum.Full)
            End If
        End If
        item.MediaList = list
        Return True
    End Function

    ''' <summary>
    ''' Writes the items to the station's now playing billboard file (XML), when the station's
    ''' now playing settings ask for it.
    ''' </summary>
    Public Async Sub WriteBillboardFileAsync(logItemsToSend As List(Of LogItem)) Implements ILog.WriteBillboardFileAsync
        If StationSettings?.NowPlaying Is Nothing OrElse Not StationSettings.NowPlaying.WriteBillboardFile Then Return
        Dim filename = StationSettings.GetNowPlayingBillboardFilename
        If String.IsNullOrEmpty(filename) Then Return
        Try
            Dim billboardX As New XElement("billboard", New XAttribute("createdUtc", Date.UtcNow.ToString("o")),
                                           If(logItemsToSend, New List(Of LogItem)).Where(Function(i) i IsNot Nothing).Select(Function(i) i.Xml))
            Await Task.Run(Sub() billboardX.Save(filename))
        Catch ex As Exception
            ReportError($"writing the billboard file {filename}", ex, True)
        End Try
    End Sub

#End Region

#Region "History"

    ''' <summary>
    ''' An action over a range of hours that succeeded.
    ''' </summary>
    Public Sub LogActionWithDatesToHistory(eventId As SecurityLogging.ScheduledLogEventIdsEnum, dateTime1Utc As DateTime, dateTime2Utc As DateTime, notes As String)
        LogActionWithDatesToHistory(eventId, dateTime1Utc, dateTime2Utc, notes, DirectoryEventStatusEnum.Success)
    End Sub

#End Region

#Region "Locks and timing after edits"

    ''' <summary>
    ''' An item is locked while it is cued or playing somewhere, or while it carries the Locked
    ''' flag (unless ignoreLockedFlag).
    ''' </summary>
    Public Shared Function IsItemLocked(itemFlags As LogItemFlagsEnum, playingLocation As Integer, playingState As LogItemPlayingStateEnum, ignoreLockedFlag As Boolean, silentMode As Boolean) As Boolean
        If playingLocation <> 0 AndAlso playingState <> LogItemPlayingStateEnum.None Then Return True
        If Not ignoreLockedFlag AndAlso (itemFlags And LogItemFlagsEnum.Locked) = LogItemFlagsEnum.Locked Then Return True
        Return False
    End Function

    Public Shared Function IsItemLocked(item As LogItem, ignoreLockedFlag As Boolean, silentMode As Boolean) As Boolean
        If item Is Nothing Then Return False
        Return IsItemLocked(item.ItemFlags, item.PlayingLocation, item.PlayingState, ignoreLockedFlag, silentMode)
    End Function

    ''' <summary>
    ''' Recalculates the start times of the hour from the edited item on (or the whole hour) and
    ''' writes the changes.
    ''' </summary>
    Private Sub ItemEditedUpdateTimes(sequenceBase As Integer, sequenceIndex As Integer, itemType As MyriadItemTypes, silentMode As Boolean)
        ItemEditedUpdateTimes(New LogItemSequence(sequenceBase, sequenceIndex), itemType, False, False, silentMode)
    End Sub

    Friend Sub ItemEditedUpdateTimes(itemSequence As LogItemSequence, itemType As MyriadItemTypes, forceUpdate As Boolean, recalculateEntireHour As Boolean, silentMode As Boolean)
        If itemSequence.SequenceBase <= 0 Then Return
        Dim params As New ILog.UpdateStartTimesStructure With {
            .StartSequenceBase = itemSequence.SequenceBase,
            .StartSequenceIndex = If(recalculateEntireHour, 0, itemSequence.SequenceIndex),
            .BaseStartDateTimeUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(itemSequence.SequenceBase),
            .UseAutoFadeInfo = True,
            .RecalculateEntireHourDuration = recalculateEntireHour OrElse forceUpdate,
            .WriteTimingChanges = True}
        UpdateHourStartTimes(params, silentMode)
    End Sub

#End Region

End Class
