' Writes log rows to the SQL database: it inserts a new log item with its follow-up records and
' notifications, updates an item's flags, and updates the stored lengths of split breaks and split
' groups. WriteNewItem works inside the caller's connection and transaction. The other methods
' each open their own connection and close it in a Finally block. Every method reports failures
' through BrReport and returns False instead of passing exceptions on. Successful changes raise
' ItemChangedEvent so that listeners can refresh their view of the log.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Runtime.Caching
Imports GaldeLio.Common6
Imports GaldeLio.Common6.GaldeLioException
Imports GaldeLio.Common6.ModGeneral
Imports GaldeLio.Common6.StringExtensions
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.My.Resources.DirectoryResources
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.HardCoreClient6.UsageText
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core.My.Resources
Imports GaldeLio.SmoothStream6

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

    ''' <summary>
    ''' Writes the new item to the database.
    ''' </summary>
    Public Function WriteNewItem(connection As SqlConnection, transaction As SqlTransaction, params As WriteItemParams) As Boolean
        BrTraceNotice()
        ' The checks run in this order: params, then LogItem, then a positive SequenceBase, then
        ' connection. Each failure traces a reason and returns False before any database work is
        ' done.
        If params Is Nothing Then
            BrTrace("no parameters supplied")
            Return False
        End If
        With params
            If .LogItem Is Nothing Then
                BrTrace("No LogItem")
                Return False
            End If
            ' A SequenceBase of zero or less means the item has no slot in the log, so it cannot
            ' be inserted.
            If .LogItem.SequenceBase <= 0 Then
                BrTrace("No Sequence")
                Return False
            End If
            ' Only the connection is required here. The transaction is passed through unchecked.
            If connection Is Nothing Then
                BrTrace("No Connection supplied")
                Return False
            End If
            Try
                ' The insert command is built on the caller's connection and transaction, and the
                ' note and rejected-item writes below use them too. A failure while building the
                ' command falls through to the outer Catch, which reports it as a connection
                ' problem.
                Using command = GetInsertCommand(connection, transaction)
                    With .LogItem
                        ' The reference is cleared before the values are copied into the command.
                        ' The real reference is the scalar the insert returns. The two timestamps
                        ' come from separate UtcNow calls, so they can differ by a few ticks.
                        .Reference = 0
                        .LastModifiedDateTime = DateTime.UtcNow
                        .CreatedDateTime = DateTime.UtcNow
                    End With
                    SetValuesIntoLogCommand(.LogItem, command, False)
                    Try
                        Dim reference = DatabaseMethods.ExecuteScalarRetry(command, 5, 10)
                        ' A zero scalar means no row was inserted. This is reported and the method
                        ' returns False, with no notes, events or history written.
                        If reference = 0 Then
                            BrReport(String.Format(My.Resources.DatabaseResources.WritingNewLogItem0ToLogText, .LogItem.ToString), CStr(Nothing), .SilentMode)
                            BrTrace("Failed to update any records")
                            Return False
                        End If
                        ' The new reference is written back into the caller's LogItem, so the note
                        ' and rejected-item writes and the raised event all see the
                        ' database-assigned value.
                        params.LogItem.Reference = reference

                        If .LogItem.ItemType = MyriadItemTypes.Advert Then
                            ' The adjacent-advert date update runs only for Copied, Moved or
                            ' WriteNew reasons. A missing WriteReason skips it.
                            If params.WriteReason IsNot Nothing AndAlso {ILog.ItemChangeTypeEnum.Copied, ILog.ItemChangeTypeEnum.Moved, ILog.ItemChangeTypeEnum.WriteNew}.Contains(params.WriteReason.Value) Then
                                Try
                                    ' A failure here is only appended to the trace. The row is
                                    ' already inserted, so the write still counts as a success.
                                    UpdateAdvertReferenceDateTimeFromAdjacentAdvert(.LogItem.ItemSequence)
                                Catch ex As Exception
                                    BrAppend("Failed to update Advert Reference Date:")
                                    BrAppendException(ex)
                                End Try
                            End If
                        End If

                        'Write Notes
                        WriteItemNotes(.LogItem, connection, transaction, .SilentMode)

                        'Write RejectedItems
                        If .LogItem.RejectedItems IsNot Nothing AndAlso .LogItem.RejectedItems.Count > 0 Then
                            ' Unless the station keeps the entire tested-items list, the rejected
                            ' items are trimmed before they are written. An empty or missing list
                            ' skips both steps.
                            If Not StationSettings.Scheduling.KeepEntireTestedItemsList Then
                                CheckAndLimitRejectedItems(.LogItem)
                            End If
                            WriteItemTestedRejectedItems(.LogItem, connection, transaction, .SilentMode)
                        End If

                        If .LogItem.ItemType = MyriadItemTypes.VoiceLink Then
                            'Write to MetricsWatcher to record that file has been loaded
                            Dim trackTraits As New Dictionary(Of String, String) From {{"voiceLinkDuration", ModGeneral.ToInvariantString(.LogItem.TotalLength.TotalMilliseconds)}, {"voiceLinkExtroLength", ModGeneral.ToInvariantString(.LogItem.ExtroLength.TotalMilliseconds)}}
                            ' The time-before-play trait is only added when an estimated start is
                            ' known. A start 90 s ahead of now gives about 90000, and a start in
                            ' the past gives a negative value.
                            If .LogItem.EstimatedStartDateTimeUtc > DateTime.MinValue Then
                                trackTraits.Add("voiceLinkTimeBeforePlay", ModGeneral.ToInvariantString((.LogItem.EstimatedStartDateTimeUtc - DateTime.UtcNow).TotalMilliseconds))
                            End If
                            _MyriadDatabase.MetricsWatcher.TrackEvent("Log.WriteNewVoiceLink", trackTraits, Nothing)
                        End If

                        If .RaiseNotifications Then
                            ' An unset WriteReason on params is defaulted to WriteExisting here.
                            ' The raised event itself always uses WriteNew. This default is
                            ' applied after the advert check above, so it does not affect that
                            ' check.
                            If Not .WriteReason.HasValue Then .WriteReason = ILog.ItemChangeTypeEnum.WriteExisting
                            BrAppend(String.Format("Raising ItemChangedEvent {0} for '{1}'", ILog.ItemChangeTypeEnum.WriteNew, .LogItem.ToString))
                            RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(.LogItem.ItemSequence, ILog.ItemChangeTypeEnum.WriteNew, .LogItem))
                        End If

                        If Not params.InhibitWriteHistory Then
                            ' User history is written for voice links always, and for other items
                            ' only when the security setting is on. The history date is the
                            ' estimated start when known, otherwise the time of the sequence base.
                            If .LogItem.ItemType = MyriadItemTypes.VoiceLink OrElse MyriadDatabase.DatabaseSettings.Security.LogRemoveLogItemInUserHistory Then
                                'Write to user history
                                LogActionWithDatesToHistory(If(.LogItem.ItemType = MyriadItemTypes.VoiceLink, SecurityLogging.ScheduledLogEventIdsEnum.VoiceInsert, SecurityLogging.ScheduledLogEventIdsEnum.LogInsert),
                                                            If(.LogItem.EstimatedStartDateTimeUtc > DateTime.MinValue, .LogItem.EstimatedStartDateTimeUtc, .LogItem.SequenceBaseDateTimeUtc),
                                                           Nothing, $"{.LogItem.ItemTitle} ({.LogItem.MediaId})", DirectoryEventStatusEnum.Success)
                            End If
                        End If

                        ' Hour timings are recalculated last, after the event and history writes,
                        ' so they include the newly inserted item.
                        If params.UpdateHourTimings Then
                            'Update start/end times for items in this hour
                            ItemEditedUpdateTimes(.LogItem.ItemSequence, .LogItem.ItemType, False, True, .SilentMode)
                        End If

                        BrTrace("Success")
                        Return True
                    Catch ex As SqlException When ex.Number = 2601 Or ex.Number = 2627
                        'Duplicate Index
                        BrReport(String.Format(My.Resources.DatabaseResources.InsertingNewLogItem0InHourNoFreeSpacesLeftText, .LogItem.ToString, .LogItem.SequenceBaseDateTimeUtc.ToLocalTime), "", .SilentMode)
                        ' Errors 2601 and 2627 are SQL Server duplicate-key violations. They are
                        ' reported as the hour having no free position for the item. This filtered
                        ' Catch must stay ahead of the general SqlException Catch, or it would
                        ' never be reached.
                        BrTrace("Failed SQL Exception (Duplicate Index)")
                        Return False
                    Catch ex As SqlException
                        ' This also catches failures from the follow-up writes after a successful
                        ' insert. In that case False is returned even though the row exists and
                        ' Reference has been set.
                        BrReport(String.Format(My.Resources.DatabaseResources.SavingNewLogItem0ToSqlDatabaseText, .LogItem.ToString), ex, .SilentMode)
                        BrTrace("Failed SQL Exception")
                        Return False
                    Catch ex As Exception
                        BrReport(String.Format(My.Resources.DatabaseResources.SavingNewLogItem0ToDatabaseText, .LogItem.ToString), ex, .SilentMode)
                        BrTrace("Failed Exception")
                        Return False
                    End Try
                End Using
            Catch ex As Exception
                ' This outer Catch only sees failures from outside the inner Try, chiefly from
                ' creating the insert command.
                BrReport(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSaveNewLogItem0Text, .LogItem.ToString), ex, .SilentMode)
                BrTrace("Failed to open connection")
                Return False
            End Try
        End With
    End Function

    Public Function SetItemFlags(logReference As Double, itemFlags As LogItemFlagsEnum, silentMode As Boolean) As Boolean Implements ILog.SetItemFlags
        ' For a Double, Nothing is 0, so a zero reference is rejected without touching the
        ' database.
        If logReference.Equals(Nothing) Then
            Return False
        Else
            Try
                ' The method uses its own new connection, so this update is not part of any
                ' caller's transaction.
                Using connection = _MyriadDatabase.GetNewDbConnection(False)
                    ' ItemFlags is replaced as a whole rather than OR-ed with the existing flags,
                    ' so the caller must pass the complete flag set. The modification time comes
                    ' from the server clock.
                    Dim sql = "UPDATE [" & _TableName & "]  Set ItemFlags=@itemFlags,LastModifiedDateUtc=GETUTCDATE(), LastEditLocationId=@LastEditLocationId WHERE [Reference]=@Reference"
                    Using command As New SqlCommand(sql, connection)
                        command.Parameters.Add("@itemFlags", SqlDbType.Int).Value = itemFlags
                        command.Parameters.Add("@Reference", SqlDbType.Int).Value = logReference
                        command.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                        Try
                            Dim recordsUpdated = DatabaseMethods.ExecuteNonQueryRetry(command, 5, 10)
                            ' Follow-up work happens only when a row actually changed. If the
                            ' reference does not exist, the method returns False without reporting
                            ' anything.
                            If recordsUpdated > 0 Then
                                ' The sequence is re-read by reference and used to recalculate
                                ' times for that item's hour. The item type is passed as Unknown
                                ' because it is not known here.
                                Dim itemSequence = ReadItemSequence(CInt(logReference))
                                ItemEditedUpdateTimes(itemSequence, MyriadItemTypes.Unknown, False, True, silentMode)
                                ' The event is raised only when RequestPosition is among the new
                                ' flags. Clearing that flag raises no event.
                                If itemFlags.HasFlag(LogItemFlagsEnum.RequestPosition) Then
                                    RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(itemSequence, ILog.ItemChangeTypeEnum.RequestPositionChanged, True))
                                End If
                            End If
                            Return recordsUpdated > 0
                        Catch ex As SqlException
                            BrReport(String.Format(My.Resources.DatabaseResources.SettingLogItem0FlagsTo1InSqlDatabaseText, logReference, itemFlags), ex, silentMode)
                            Return False
                        Catch ex As Exception
                            BrReport(String.Format(My.Resources.DatabaseResources.SettingLogItem0FlagsTo1InDatabaseText, logReference, itemFlags), ex, silentMode)
                            Return False
                        Finally
                            ' The connection is closed even when the Try returns early. The
                            ' enclosing Using also disposes it.
                            connection.Close()
                        End Try
                    End Using
                End Using
            Catch ex As Exception
                BrReport(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSetLogItem0FlagsTo1Text, logReference, itemFlags), ex, silentMode)
                Return False
            End Try
        End If
    End Function

    Public Function WriteSplitBreakLength(splitBreak As Splits.SplitBreak, silentMode As Boolean) As Boolean
        ' The update happens in two steps: find the SplitBreak row whose ReferenceDateUtc exactly
        ' equals the break time, then update that row by its reference.
        If splitBreak Is Nothing Then Return False
        BrTraceNotice(String.Format("breakDateUtc: {0}, longestLength: {1}", splitBreak.BreakDateTimeUtc.ToString, splitBreak.LongestLength.ToString))
        ' Comparing with Nothing compares against the default DateTime, so an unset break time is
        ' rejected.
        If splitBreak.BreakDateTimeUtc <= Nothing Then
            BrTrace("No breakDate")
            Return False
        End If
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Dim logReference As Integer = 0
                Try
                    Dim sqlSelectGetReference As String = "SELECT [Reference] from [" & _TableName & "] WHERE [ReferenceDateUtc]=@breakDate and ItemType=@ItemType"
                    Using command As New SqlCommand(sqlSelectGetReference, connection)
                        ' ToUniversalTime leaves a Utc-kind value unchanged but shifts a Local or
                        ' Unspecified one. The equality match therefore depends on the break
                        ' time's Kind.
                        command.Parameters.Add("@breakDate", SqlDbType.DateTime2).Value = splitBreak.BreakDateTimeUtc.ToUniversalTime
                        command.Parameters.Add("@ItemType", SqlDbType.Int).Value = MyriadItemTypes.SplitBreak
                        logReference = DatabaseMethods.ExecuteScalarRetry(command, 5, 250)
                    End Using
                    ' A zero result means no SplitBreak row exists at that exact time. The method
                    ' returns without updating anything.
                    If logReference = 0 Then
                        BrTrace("Not found in Log")
                        Return False
                    End If
                Catch ex As Exception
                    BrReport(String.Format(My.Resources.DatabaseResources.SettingSplitBreakLogItem0LengthTo1InDatabaseText, splitBreak.BreakDateTimeUtc.ToString, splitBreak.EffectiveLength.ToString), ex, True)
                    Return False
                End Try
                ' The WHERE clause skips rows whose length and status already match. Writing
                ' identical values therefore updates zero rows, returns False and raises no event.
                Dim updateSplitBreakLengthSql As String = "UPDATE [" & _TableName & "]  SET ActualLength=@actualLength,Information5=@information5,Information6=@information6, ItemStatus=@itemStatus, LastEditLocationId=@LastEditLocationId, LastModifiedDateUtc = GETUTCDATE() WHERE [Reference]=@logReference and (ActualLength<>@actualLength OR ItemStatus<>@ItemStatus)"
                Using command As New SqlCommand(updateSplitBreakLengthSql, connection)
                    command.Parameters.Add("@logReference", SqlDbType.Int).Value = logReference
                    ' All lengths are stored as seconds: effective in ActualLength, shortest in
                    ' Information5, longest in Information6.
                    command.Parameters.Add("@actualLength", SqlDbType.Float).Value = splitBreak.EffectiveLength.TotalSeconds
                    command.Parameters.Add("@information5", SqlDbType.Float).Value = splitBreak.ShortestLength.TotalSeconds
                    command.Parameters.Add("@information6", SqlDbType.Float).Value = splitBreak.LongestLength.TotalSeconds
                    ' The whole ItemStatus is replaced. It is Good when the effective length is
                    ' positive, so a 0 s break is marked Bad.
                    command.Parameters.Add("@itemStatus", SqlDbType.Int).Value = If(splitBreak.EffectiveLength.TotalSeconds > 0, LogItemStatusEnum.Good, LogItemStatusEnum.Bad)
                    command.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                    Try
                        Dim recordsUpdated = DatabaseMethods.ExecuteNonQueryRetry(command, 5, 10)
                        If recordsUpdated > 0 Then
                            ' The event's sequence is built from the break time's sequence base,
                            ' index 0 and the looked-up reference. It is not read back from the
                            ' row.
                            Dim itemSequence = New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(splitBreak.BreakDateTimeUtc), 0, logReference)
                            RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(itemSequence, ILog.ItemChangeTypeEnum.SplitBreakLengthUpdated, splitBreak))
                        End If
                        BrTrace(String.Format("recordsUpdated: {0}", recordsUpdated.ToString))
                        Return recordsUpdated > 0
                    Catch ex As SqlException
                        BrReport(String.Format(My.Resources.DatabaseResources.SettingSplitBreakLogItem0LengthTo1InSqlDatabaseText, splitBreak.BreakDateTimeUtc.ToString, splitBreak.EffectiveLength), ex, True)
                        BrTrace("")
                        Return False
                    Catch ex As Exception
                        BrReport(String.Format(My.Resources.DatabaseResources.SettingSplitBreakLogItem0LengthTo1InDatabaseText, splitBreak.BreakDateTimeUtc.ToString, splitBreak.EffectiveLength), ex, True)
                        BrTrace("")
                        Return False
                    Finally
                        connection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            BrReport(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSetSplitBreakLogItem0LengthTo1Text, splitBreak.BreakDateTimeUtc.ToString, splitBreak.EffectiveLength.ToString), ex, True)
            BrTrace("")
            Return False
        End Try
    End Function

    Public Function SetSplitGroupLength(itemSequence As LogItemSequence, splitGroup As Splits.SplitGroup, silentMode As Boolean) As Boolean
        ' The update applies to every SplitGroup row with this group id (stored in Information1)
        ' from itemSequence onwards. A group id of zero or less is rejected.
        If splitGroup Is Nothing Then Return False
        BrTraceNotice(String.Format("itemSequence: {0}, groupId: {1}, longestLength: {2}", itemSequence.ToString, splitGroup.GroupId.ToString, splitGroup.LongestLength.ToString))
        If splitGroup.GroupId <= 0 Then
            BrTrace("No groupId")
            Return False
        End If
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Dim sqlSelect As String = "UPDATE [" & _TableName & "]  SET ItemTitle=@itemTitle, ActualLength=@actualLength,Information5=@information5,Information6=@information6"
                ' T-SQL evaluates this as (ItemStatus & ~clear) | add, so only the Good and Bad
                ' bits change and all other status bits are kept. This differs from
                ' WriteSplitBreakLength, which replaces the whole status.
                sqlSelect &= ", ItemStatus=ItemStatus &~ @StatusFlagsToClear | @StatusFlagsToAdd"
                sqlSelect &= ", LastEditLocationId=@LastEditLocationId, LastModifiedDateUtc = GETUTCDATE() " &
                            "WHERE ItemType=@itemType And Information1=@groupId " &
                            " And ((([SequenceBase]=@sequenceBaseStart And [SequenceIndex]>=@sequenceIndexStart) Or [SequenceBase]>@sequenceBaseStart) And SequenceBase<=@sequenceBaseEnd)"
                Using command As New SqlCommand(sqlSelect, connection)
                    command.Parameters.Add("@itemTitle", SqlDbType.NVarChar).Value = splitGroup.GroupTitle
                    command.Parameters.Add("@itemType", SqlDbType.Int).Value = MyriadItemTypes.SplitGroup
                    command.Parameters.Add("@groupId", SqlDbType.Int).Value = splitGroup.GroupId
                    command.Parameters.Add("@actualLength", SqlDbType.Float).Value = splitGroup.EffectiveLength.TotalSeconds
                    command.Parameters.Add("@information5", SqlDbType.Float).Value = splitGroup.ShortestLength.TotalSeconds
                    command.Parameters.Add("@information6", SqlDbType.Float).Value = splitGroup.LongestLength.TotalSeconds
                    ' A positive effective length clears Bad and sets Good. A zero or negative
                    ' length does the reverse.
                    If splitGroup.EffectiveLength.TotalSeconds > 0 Then
                        command.Parameters.Add("@StatusFlagsToClear", SqlDbType.Int).Value = LogItemStatusEnum.Bad
                        command.Parameters.Add("@StatusFlagsToAdd", SqlDbType.Int).Value = LogItemStatusEnum.Good
                    Else
                        command.Parameters.Add("@StatusFlagsToClear", SqlDbType.Int).Value = LogItemStatusEnum.Good
                        command.Parameters.Add("@StatusFlagsToAdd", SqlDbType.Int).Value = LogItemStatusEnum.Bad
                    End If
                    command.Parameters.Add("@sequenceBaseStart", SqlDbType.Int).Value = itemSequence.SequenceBase
                    command.Parameters.Add("@sequenceIndexStart", SqlDbType.Int).Value = itemSequence.SequenceIndex
                    ' The end of the window is the starting hour's time moved on by the station's
                    ' NumberHoursToQuery setting, then turned back into a sequence base.
                    command.Parameters.Add("@sequenceBaseEnd", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(itemSequence.SequenceBaseDateTimeUtc().AddHours(StationSettings.Split.NumberHoursToQuery))
                    command.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                    Try
                        Dim recordsUpdated = DatabaseMethods.ExecuteNonQueryRetry(command, 5, 10)
                        ' Unlike the split break update, there is no changed-values filter, so
                        ' matching rows count as updated even when their values were already the
                        ' same.
                        If recordsUpdated > 0 Then
                            ' The event carries no item sequence because the update can touch
                            ' several rows across hours. Listeners identify the rows through the
                            ' split group instead.
                            RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(Nothing, ILog.ItemChangeTypeEnum.SplitGroupLengthUpdated, splitGroup))
                        End If
                        BrTrace(String.Format("recordsUpdated: {0}", recordsUpdated.ToString))
                        Return recordsUpdated > 0
                    Catch ex As SqlException
                        BrReport(String.Format(My.Resources.DatabaseResources.SettingSplitGroupLogItem0LengthTo1InSqlDatabaseText, splitGroup.GroupId.ToString, splitGroup.EffectiveLength), ex, True)
                        BrTrace("")
                        Return False
                    Catch ex As Exception
                        BrReport(String.Format(My.Resources.DatabaseResources.SettingSplitGroupLogItem0LengthTo1InDatabaseText, splitGroup.GroupId.ToString, splitGroup.EffectiveLength), ex, True)
                        BrTrace("")
                        Return False
                    Finally
                        connection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            BrReport(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSetSplitGroupLogItem0LengthTo1Text, splitGroup.GroupId.ToString, splitGroup.EffectiveLength.ToString), ex, True)
            BrTrace("")
            Return False
        End Try
    End Function

End Class
