' Deletes clocks, works out how long a nested clock runs, and looks up which clock is assigned to
' an hour. DeleteClockAsync works inside a single transaction scope. When replication information
' is stored, it only marks the clock row as deleted. Otherwise it removes the clock row, its
' schedule rules and its clock items. ReadClockInClockActualLengthAsync reads a clock and hands it
' to UpdateClockItemsStartTimesAsync with an iteration count one level deeper, then copies the
' advanced start time back to the caller. ReadClockAssignmentForHourAsync uses the assignment set
' on SchedulePlus stations and a direct table lookup on all others.
Imports System.Runtime.Caching

Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData
Imports GaldeLio.MyriadMediaEngineCore6.SelectItem.Filtering


Namespace Schedule
Partial Public Class Storage

#Region " Delete Clocks Functions "

    ''' <summary>
    ''' Delete a Clock from the database given its reference
    ''' </summary>
    ''' <param name="clockReference">The reference of the Clock to delete</param>
    ''' <returns>true in the case of success else false</returns>
    Public Async Function DeleteClockAsync(stationId As Integer, clockReference As Integer, silentMode As Boolean) As Task(Of Boolean)

        ' Read before any database work, this flag decides between marking the clock as deleted
        ' and removing its rows.
        Dim IsRemote = False
        Try
            ' Returning here happens outside the later Try, so no ScheduleElementChanged event is
            ' raised for a missing database or a non-positive reference.
            If _MyriadDatabase Is Nothing Then Return False
            IsRemote = _MyriadDatabase.DatabaseSettings.Remote.StoreReplicationInformation
            If clockReference <= 0 Then Return False

        Finally

        End Try
        Try

            ' The connection is opened inside the scope so every statement below joins one
            ' transaction. Any Return False leaves the scope without Complete, so the changes
            ' already made are rolled back.
            Using myTransaction = DatabaseMethods.CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)
                Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    ' noe suffix the clock name of the deleted entry
                    If IsRemote Then
                        ' The row is kept, not deleted. Its name gets a suffix with the current
                        ' server time in style 126, and its status and UTC modification time are
                        ' updated. Rules and clock items are left untouched on this path.
                        Dim DeletedStatusSql = "UPDATE [Clocks] SET ClockName=ClockName+' (Deleted '+ convert(varchar, getdate(), 126)+')', ItemStatus=@ItemStatus,LastModifiedDateUtc=GETUTCDATE() " &
                            " WHERE clockReference=@clockReference"

                        Using Command As New SqlClient.SqlCommand(DeletedStatusSql, connection)
                            Command.Parameters.Add("@clockReference", SqlDbType.Int).Value = clockReference
                            Command.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = 32768
                            Try
                                ' If zero rows are affected, this is only written to the debug log
                                ' and is not treated as a failure, so the method still commits and
                                ' returns True.
                                If DatabaseMethods.ExecuteNonQueryRetry(Command, 5, 10) = 0 Then
                                    Dim eMsg As String = "failed to mark Clock as deleted" & clockReference
                                    ___BRDebug.Append(eMsg)
                                End If
                            Catch ex As Exception
                                ' An exception after the retries are used up is reported, and the
                                ' method returns False without completing the transaction.
                                ReportError(String.Format(My.Resources.DatabaseResources.MarkingClock0AsDeletedInDatabaseText, clockReference), ex, silentMode, False)
                                Return False
                            End Try

                        End Using
                    Else

                        ' The clock row is deleted first, then its rules, then its items. All
                        ' three are in the same transaction, so no partial state is committed if a
                        ' later step throws.
                        Dim DeleteClockSql = "DELETE FROM [Clocks] WHERE clockReference=@clockReference"
                        Using Command As New SqlClient.SqlCommand(DeleteClockSql, connection)
                            Command.Parameters.Add("@clockReference", SqlDbType.Int).Value = clockReference
                            Try
                                ' As in the marking path, a missing row is only logged to debug.
                                If DatabaseMethods.ExecuteNonQueryRetry(Command, 5, 10) = 0 Then
                                    Dim eMsg As String = "failed to delete Clock " & clockReference
                                    ___BRDebug.Append(eMsg)
                                End If
                            Catch ex As Exception
                                ReportError(String.Format(My.Resources.DatabaseResources.DeletingClock0FromDatabaseText, clockReference), ex, silentMode, False)
                                Return False
                            End Try

                        End Using
                        'delete the rules
                        Using Command As New SqlClient.SqlCommand("DELETE FROM ScheduleRules WHERE StationId=@stationId AND SetType=@SetType AND SetReference=@SetReference", connection)
                            Command.Parameters.AddWithValue("@StationId", stationId)
                            Command.Parameters.AddWithValue("@ItemType", 0)
                            ' Rules are matched on the station, the clock-category set type and
                            ' this clock's reference as the set reference.
                            Command.Parameters.AddWithValue("@SetType", Rules.RuleSet.SetTypeEnum.ClockCategory)
                            Command.Parameters.AddWithValue("@SetReference", clockReference)
                            Try
                                Command.Parameters("@ItemType").Value = MyriadCore6.MyriadItemTypes.AudioLogItem
                                DatabaseMethods.ExecuteNonQueryRetry(Command, 5, 10)
                                Command.Parameters("@ItemType").Value = MyriadCore6.MyriadItemTypes.MyriadContainer
                                DatabaseMethods.ExecuteNonQueryRetry(Command, 5, 10)
                            Catch ex As Exception
                                ReportError(String.Format(My.Resources.RuleResources.DeletingRulesForClock0FromDatabaseText, clockReference), ex, silentMode, False)
                                Return False
                            End Try
                        End Using
                        'and now for the clock items
                        Dim DeleteClockItemsSql = "DELETE FROM [ClockItems] WHERE clockReference=@clockReference"
                        ' Clock items are removed by the same reference. The number of rows
                        ' affected is not checked, so a clock with no items deletes cleanly.
                        Using Command As New SqlClient.SqlCommand(DeleteClockItemsSql, connection)
                            Command.Parameters.Add("@clockReference", SqlDbType.Int).Value = clockReference
                            Try
                                DatabaseMethods.ExecuteNonQueryRetry(Command, 5, 10)
                            Catch ex As Exception
                                ReportError(String.Format(My.Resources.DatabaseResources.DeletingClock0FromDatabaseText, clockReference), ex, silentMode, False)
                                Return False
                            End Try
                        End Using
                    End If

                End Using

                ' Complete commits the transaction. The history entry below is only written once
                ' the commit has been requested.
                myTransaction.Complete()
                myTransaction.Dispose()
                Me.MyriadDatabase.LogStationActionToHistory(SecurityLogging.AppAreaIdsEnum.ScheduleManager, 16, stationId, String.Format(My.Resources.DatabaseResources.ClockReferenceColon0Text, clockReference), Directory6.DirectoryEventStatusEnum.Success)
                Return True
            End Using
        Catch ex As Exception
            ' This catches failures from opening the connection or the transaction, and from
            ' anything else not caught by the inner handlers.
            ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToDeleteClock0Text, clockReference), ex, silentMode, False)
            Return False
        Finally
            ' Whatever the outcome of the transactional part, listeners are told that clocks
            ' changed, even when the delete failed.
            RaiseEvent ScheduleElementChanged(Me, ScheduleElementTypeEnum.Clocks, 0)

        End Try
    End Function

#End Region

#Region "Read Clock Time Utility methods"

    ''' <summary>
    ''' the methods in this group endeavour to return clocks where chains and loops etc are charcterised by iteratively calling readCLockAsync.. 
    ''' until a leaf clock is read.
    ''' </summary>
    ''' <param name="clockReference"></param>
    ''' <param name="attributesStationId"></param>
    ''' <param name="runningInfo"></param>
    ''' <param name="defaultStationRulesCriteria"></param>
    ''' <returns></returns>

    Public Async Function ReadClockInClockActualLengthAsync(clockReference As Integer, attributesStationId As Integer, runningInfo As UpdateClockRunningInfo, defaultStationRulesCriteria As AllItemTypeCategoryCriteria) As Task(Of TimeSpan)
        ' The read task is waited on synchronously. A missing database, a missing storage or a
        ' missing clock all collapse to Nothing here and produce a zero length.
        Dim TheClock = _MyriadDatabase?.ScheduleStorage?.ReadClock(clockReference, Nothing, attributesStationId, False, True)?.Result
        If TheClock Is Nothing Then Return TimeSpan.Zero
        ' Log import clocks are not expanded into items. Their configured minimum duration is
        ' returned as their length.
        If TheClock.ClockType = ClockInfo.ClockTypeEnum.LogImportClock Then
            'WTF are we doing reading a log in a schedule??
            Return TheClock.Settings.MinimumDuration
        End If
        If TheClock.ClockItems.Count = 0 Then Return TimeSpan.Zero
        ' When the caller passes Nothing, a fresh info object is used. The start time written back
        ' below is then lost to the caller.
        If runningInfo Is Nothing Then runningInfo = New UpdateClockRunningInfo()
        ' The nested pass gets its own info, starting at the parent's running start time with the
        ' iteration number raised by one. For example, a parent at iteration 0 calls with 1, and a
        ' clock nested inside that one calls with 2.
        Dim localCriteria = New UpdateClockRunningInfo With {
            .RunningStartTime = runningInfo.RunningStartTime,
            .IterationNumber = runningInfo.IterationNumber + 1
        }

        Dim rr = Await UpdateClockItemsStartTimesAsync(TheClock, defaultStationRulesCriteria, localCriteria)
        ' Copying the advanced start time back lets a caller that reuses runningInfo see where
        ' this nested clock ended.
        runningInfo.RunningStartTime = localCriteria.RunningStartTime
        Return rr
    End Function

#End Region
#Region "Clock assignnmnent methods"


    ''' <summary>
    ''' reads the assignment 
    ''' </summary>
    ''' <param name="setReference"></param>
    ''' <param name="stationId"></param>
    ''' <param name="hourDateTimeUtc"></param>
    ''' <returns></returns>
    Public Async Function ReadClockAssignmentForHourAsync(setReference As Integer, stationId As Integer, hourDateTimeUtc As DateTime, silentMode As Boolean) As Task(Of ClockAssignmentItem)
        If _MyriadDatabase Is Nothing Then Return Nothing
        ' Comparing a DateTime to Nothing tests for its default value, so an unset hour returns
        ' Nothing.
        If hourDateTimeUtc = Nothing Then Return Nothing

        ' SchedulePlus stations resolve the hour from the whole assignment set. Other stations
        ' fall through to the single-row table lookup.
        If Await _MyriadDatabase.IsStationFeatureEnabledAsync(stationId, Stations.EnablerCodeFeaturesFlags.SchedulePlus) Then
            Dim assignset = Await ReadClockAssignmentSetAsync(setReference, stationId, silentMode)
            Return assignset?.GetHourAssignment(hourDateTimeUtc, True)
        End If

        Dim myhourDateTimeUtc = hourDateTimeUtc
        ' The UTC hour is converted to local time and then mapped to the default base hour. The
        ' query matches on this converted value, not on the caller's hour.
        myhourDateTimeUtc = ConvertHourDateTimeToDefaultBaseHourDateTime(myhourDateTimeUtc.ToLocalTime)

        Try

            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Using command As New SqlClient.SqlCommand("SELECT * FROM ClockAssignmentSetItems WHERE SetReference=@setReference AND HourDateTimeUtc=@hourDateTimeUtc ", connection)
                    command.Parameters.AddWithValue("@setReference", setReference)
                    command.Parameters.AddWithValue("@hourDateTimeUtc", myhourDateTimeUtc)
                    Try
                        ' Only the first matching row is used. Any further rows for the same set
                        ' and hour are ignored.
                        Using reader = DatabaseMethods.ExecuteReaderRetry(command, 5, 250)
                            If reader.Read Then

                                Return FillClockAssignmentItemFromReader(reader)
                            End If
                        End Using
                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.ReadingClockAssignmentFor0Text, hourDateTimeUtc.ToLocalTime), ex, silentMode, False)
                    End Try
                    ' This point is reached when no row matches or the read failed, and both cases
                    ' return Nothing.
                    Return Nothing
                End Using
            End Using
        Catch ex As Exception
            ' Connection failures are reported with the caller's hour in local time, and return
            ' Nothing rather than throwing.
            ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToReadClockAssignmentFor0Text, hourDateTimeUtc.ToLocalTime), ex, silentMode, False)
            Return Nothing
        End Try
    End Function


#End Region

End Class
End Namespace
