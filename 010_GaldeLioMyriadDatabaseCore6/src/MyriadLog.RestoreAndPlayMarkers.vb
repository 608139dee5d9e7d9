' Restores a soft-deleted log item and clears play markers from a run of log items.
' RestoreItemAsync reads the item's fields and refuses locked items. It then clears the
' SoftDeleted status bit while holding the shared status-writing semaphore, refreshes edit times
' and raises ItemChangedEvent. The LogItemSequence overload of RemoveItemsPlayMarkersAsync checks
' its input and passes it to the integer overload, which runs a single UPDATE and raises
' HoursChangedEvent when any row changed. Errors go through ReportError: restore returns False,
' and marker removal returns a BooleanResult that carries the message.
Imports System.ComponentModel
Imports System.ServiceModel.Channels
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6.StateBasedImplementationRemarks
Imports GaldeLio.MyriadDatabaseCore6.LogItem
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6.RecurringEvent

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

    '=================================================================================================================
    ''' <summary>
    ''' Restore a Log item. This is used when something has gone wrong. This will restore an item that has been marked as deleted in the log.
    ''' </summary>
    ''' <param name="reference">The Reference of the log item to be restored</param>
    ''' <returns>True if it was able to restore it, otherwise false.</returns>
    Public Async Function RestoreItemAsync(reference As Integer, silentMode As Boolean) As Task(Of Boolean) Implements ILog.RestoreItemAsync

        Const Method As DebugMode = DebugMode.EntryExit
        Method.EnterMethod2($"reference={reference.ToString}")

        ' A reference of zero is treated as no item and fails before any connection is opened.
        If reference.Equals(0) Then
            Method.ExitMethod2("Log Reference was 0")
            Return False
        End If

        ' Only the reference is known at this point. SequenceBase and SequenceIndex are filled
        ' from the row below, and ItemEditedUpdateTimes and the event arguments both use them.
        Dim LogSequence As New LogItemSequence With {.Reference = reference}

        Dim MethodText As String
        Dim LogItemType As MyriadItemTypes
        Try
            Using SqlConn = Await _MyriadDatabase.GetNewDbConnectionAsync(True)

                Dim ItemSqlReader As SqlClient.SqlDataReader
                Dim LogItemFlags As LogItemFlagsEnum
                Dim PlayingLocation As Integer
                Dim PlayingState As LogItemPlayingStateEnum
                Dim MediaId As Integer
                Dim ItemStatus As LogItemStatusEnum

                Try
                    ' Only the listed columns are read, and a reader of Nothing means the item
                    ' could not be found.
                    ItemSqlReader = Me.GetItemSqlReader(reference, SqlConn, "SequenceBase,SequenceIndex,ItemType,ItemFlags,ItemStatus,PlayingLocation,playingState,MediaId", silentMode)
                    If ItemSqlReader Is Nothing Then
                        Method.ExitMethod2("Log Item not found")
                        Return False
                    End If
                    ' Only the first row is used, since the reference identifies a single item.
                    If ItemSqlReader.Read Then
                        LogSequence.SequenceBase = SafeItem(Of Integer)(ItemSqlReader, "SequenceBase")
                        LogSequence.SequenceIndex = SafeItem(Of Integer)(ItemSqlReader, "SequenceIndex")
                        LogItemType = SafeItem(Of MyriadItemTypes)(ItemSqlReader, "ItemType")
                        ItemStatus = SafeItem(Of LogItemStatusEnum)(ItemSqlReader, "ItemStatus")
                        LogItemFlags = SafeItem(Of LogItemFlagsEnum)(ItemSqlReader, "ItemFlags")
                        PlayingLocation = SafeItem(Of Integer)(ItemSqlReader, "PlayingLocation")
                        PlayingState = SafeItem(Of LogItemPlayingStateEnum)(ItemSqlReader, "PlayingState")
                        MediaId = SafeItem(Of Integer)(ItemSqlReader, "MediaId")

                        If DebugEnabled Then
                            MethodText = $"ReadItemFields: {NameOf(LogItemType)}={LogItemType.ToString},{NameOf(LogItemFlags)}={LogItemFlags.ToString},{NameOf(PlayingLocation)}={PlayingLocation.ToString},playingState={PlayingState.ToString},mediaID={MediaId}"
                            Append(MethodText, Method)
                        End If
                    Else
                        ' The reader is closed on every path out of this block, so the connection
                        ' is free for the UPDATE command below.
                        ItemSqlReader.Close()
                        Method.ExitMethod2("Reader was empty")
                        Return False
                    End If
                    ItemSqlReader.Close()
                Catch ex As Exception

                    ' Any failure while reading is reported and the restore fails without touching
                    ' the row.
                    ReportError(My.Resources.DatabaseResources.ReadingAnItemFromLogPriorToRestoringText, ex, silentMode)
                    Method.ExitMethod2()
                    Return False

                End Try

                ' The lock check uses the flags together with the playing location and state, so a
                ' locked item is not restored even when it is soft deleted.
                If IsItemLocked(LogItemFlags, PlayingLocation, PlayingState, False, silentMode) Then
                    Method.ExitMethod2("Item Locked")
                    Return False
                End If

                ' This is a bitwise test. If the SoftDeleted bit is already clear, the event is
                ' still raised so listeners refresh, and True is returned without writing or
                ' calling ItemEditedUpdateTimes.
                If (ItemStatus And LogItemStatusEnum.SoftDeleted) = 0 Then

                    MethodText = "Raising ItemChangedEvent"
                    Append(MethodText, Method)
                    RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(LogSequence, ILog.ItemChangeTypeEnum.Restored, Nothing))

                    Method.ExitMethod2("Item was not Soft Deleted, no work to do")
                    Return True
                End If

                'Mark item as not Deleted
                Dim SemaphoreAcquired As Boolean = False
                Try
                    ' The semaphore is shared with the class's other status writers and the wait
                    ' gives up after 3000 ms, so the status update never runs alongside them.
                    SemaphoreAcquired = Await _WritingItemStatusSemaphoreSlim.WaitAsync(3000)
                    If Not SemaphoreAcquired Then
                        ReportError(My.Resources.DatabaseResources.RequestingPermissionsToRestoreItemToStationDatabaseLogText, "Semaphore could not be requested", CStr(silentMode))
                        Method.ExitMethod2()
                        Return False
                    End If

                    Dim UpdateStatusSqlCommand As String = $"UPDATE [{_TableName}] SET Itemstatus=@ItemStatus, LastEditLocationId=@LastEditLocationId, LastMajorEditAction=@LastMajorEditAction,LastModifiedDateUtc=GETUTCDATE() WHERE [Reference]=@reference"

                    Using Cmd As New SqlClient.SqlCommand(UpdateStatusSqlCommand, SqlConn)

                        Cmd.Parameters.Add("@reference", SqlDbType.Int).Value = reference
                        ' Only the SoftDeleted bit is removed and every other status bit is kept:
                        ' a status of SoftDeleted plus one other flag is written back as that
                        ' other flag alone.
                        Cmd.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = ItemStatus And Not LogItemStatusEnum.SoftDeleted
                        Cmd.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                        ' The row records that it was restored and from which location, next to
                        ' the UTC modified time set in the SQL.
                        Cmd.Parameters.Add("@LastMajorEditAction", SqlDbType.Int).Value = LogItem.LastMajorEditActionEnum.Restored

                        Try
                            ' Retrying is left to ExecuteNonQueryRetryAsync. An exception that
                            ' still escapes is reported, and the method returns False before
                            ' ItemEditedUpdateTimes or the event run.
                            Await ExecuteNonQueryRetryAsync(Cmd, 5, 10)
                        Catch ex As Exception
                            ReportError(My.Resources.DatabaseResources.RestoringInformationInStationDatabaseLogText, ex, silentMode)
                            Method.ExitMethod2()
                            Return False
                        End Try
                    End Using
                Catch
                    'Just swallow the exception
                Finally
                    ' The semaphore is released only when the wait succeeded, so a timed-out wait
                    ' never adds an extra release.
                    If SemaphoreAcquired Then
                        _WritingItemStatusSemaphoreSlim.Release()
                    End If
                End Try
            End Using

        Catch ex As Exception

            ' This catch also covers a failure to open the connection. No exit trace is written on
            ' this path.
            ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToRestoreLogItem0Text, reference), ex, silentMode)
            Return False
        End Try

        ' This is reached only after a successful status update or a swallowed exception, and it
        ' runs after the connection has been disposed.
        ItemEditedUpdateTimes(LogSequence.SequenceBase, LogSequence.SequenceIndex, LogItemType, silentMode)

        MethodText = "Raising ItemChangedEvent"
        Append(MethodText, Method)
        RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(LogSequence, ILog.ItemChangeTypeEnum.Restored, Nothing))

        Method.ExitMethod2("Success")
        Return True

    End Function

    '=================================================================================================================
    ''' <returns>Boolean, true = success</returns>
    Public Async Function RemoveItemsPlayMarkersAsync(itemReference As LogItemSequence) As Task(Of BooleanResult)

        ' A SequenceBase of zero means no item was given, so a fail result is returned without
        ' calling the database.
        If itemReference.SequenceBase = 0 Then
            Return New BooleanResult() With {.FailMessage = My.Resources.DatabaseResources.NoLogSequenceBaseSuppliedText}
        End If

        Return Await RemoveItemsPlayMarkersAsync(itemReference.SequenceBase, itemReference.SequenceIndex)

    End Function

    '=================================================================================================================
    ''' <returns>Boolean, true = success</returns>
    Public Async Function RemoveItemsPlayMarkersAsync(sequenceBase As Integer, sequenceIndex As Integer) As Task(Of BooleanResult)

        Const Method As DebugMode = DebugMode.EntryExitVerbose
        Method.EnterMethod2()

        ' Zero and negative bases are both rejected here, which is stricter than the overload
        ' above.
        If sequenceBase <= 0 Then
            Return New BooleanResult With {.FailMessage = Method.ExitMethod2("No sequenceBase")}
        End If
        Try
            Using SqlConn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                ' The WHERE clause picks the given item and every later item with the same
                ' SequenceBase. Only rows with a played date, a nonzero playing location or a
                ' failure code are changed, so clean rows keep their modified time. For an index
                ' of 5, items 5, 6 and 7 are reset if marked, and item 4 is left alone.
                Dim SqlCmdText As String = $"UPDATE [{_TableName}]  " &
                    $"SET PlayedDateUtc=Null,PlayedLocation=Null,PlayedLength=Null, PlayingLocation=0,PlayingState=0,FailureCode=Null, LastEditLocationId=@LastEditLocationId,LastModifiedDateUtc=GETUTCDATE() " &
                    $"WHERE (([SequenceBase]=@SequenceBase AND [SequenceIndex]>=@SequenceIndex) AND (([PlayedDateUtc] IS NOT NULL) OR ([playinglocation]<>0) or ([FailureCode] IS NOT NULL)))"

                Using Cmd As New SqlClient.SqlCommand(SqlCmdText, SqlConn)
                    Cmd.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase
                    Cmd.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = sequenceIndex
                    Cmd.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                    Try
                        ' Result holds the number of rows the UPDATE changed.
                        Dim Result As Integer = Await ExecuteNonQueryRetryAsync(Cmd, 5, 25)
                        If Result > 0 Then
                            ' The start and end times both come from the same sequence base, so
                            ' listeners are told that exactly that period's play markers changed.
                            RaiseEvent HoursChangedEvent(Me, New ILog.LogHoursChangedEventArgs(LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase), LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase), ILog.HoursChangeTypeEnum.PlayMarkers))
                        End If
                        Method.ExitMethod2("Updated " & Result.ToString)
                        ' The call still succeeds when no rows needed clearing, but no event is
                        ' raised in that case.
                        Return BooleanResult.TrueResult
                    Catch ex As SqlClient.SqlException
                        ' SQL errors and other errors use different message resources. In both
                        ' cases the message returned by ReportError is carried in the result along
                        ' with the exception.
                        Dim Message As String = ReportError(String.Format(My.Resources.DatabaseResources.RemovingLogItemPlayMarkersFrom01InSqlDatabaseText, sequenceBase, sequenceIndex), ex, True)
                        Method.ExitMethod2("failed")
                        Return New BooleanResult(Message, ex)
                    Catch ex As Exception
                        Dim Message As String = ReportError(String.Format(My.Resources.DatabaseResources.RemovingLogItemPlayMarkersFrom01InDatabaseText, sequenceBase, sequenceIndex), ex, True)
                        Method.ExitMethod2("failed")
                        Return New BooleanResult(Message, ex)
                    Finally
                        ' The connection is closed whatever the outcome, before the Using blocks
                        ' dispose it.
                        SqlConn.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ' This catch handles failures to open the connection, which happen before any UPDATE
            ' is attempted.
            Dim Message As String = ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToRemoveLogItemPlayMarkersFrom01Text, sequenceBase, sequenceIndex), ex, True)
            Method.ExitMethod2("failed")
            Return New BooleanResult(Message, ex)
        End Try

    End Function
End Class
