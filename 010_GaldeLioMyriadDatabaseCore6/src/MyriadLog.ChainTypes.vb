Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports System.ComponentModel

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged


    Public Async Function SetItemChainTypeAsync(itemSequence As LogItemSequence, newChainType As LogItemChainTypeEnum, silentMode As Boolean) As Task(Of Boolean) Implements ILog.SetItemChainTypeAsync

        ' A Reference of zero stands for no stored item, so the call fails before any guard or
        ' database work is done.
        If itemSequence.Reference = 0 Then Return False

        ' The guard applies only to a Stop request whose item's sequence base maps to the hour
        ' held in _QaeState while that mode is not Off. The inner terms use And, not AndAlso, so
        ' all three are evaluated; only the null test short-circuits.
        If Me._QaeState IsNot Nothing AndAlso (Me._QaeState.CurrentHourDateTimeUtc.Equals(LogItemSequence.GetUtcDateTimeFromSequenceBase(itemSequence.sequenceBase)) And
       Me._QaeState.Mode <> DbCoreShared.QaeModeEnum.Off And newChainType = LogItemChainTypeEnum.Stop) Then

            ' Modes are compared by order. At or above QaeOnAirControls a Stop in the current hour
            ' is refused. Below it, the jump skips the stored per-hour check, so the update goes
            ' ahead.
            If Me._QaeState.Mode >= DbCoreShared.QaeModeEnum.QaeOnAirControls Then

                Return False

            Else
                'chain stop is ok
                GoTo ChainStopOk

            End If

        End If

        Dim hourMode As DbCoreShared.QaeModeEnum

        ' For other hours, or types other than Stop, the hour's stored mode is consulted. If
        ' ReadHourMode returns False, no check is made and the update still proceeds.
        If Me.ReadHourMode(itemSequence.sequenceBase, hourMode, silentMode) Then

            If hourMode >= DbCoreShared.QaeModeEnum.QaeOnAirControls And newChainType = LogItemChainTypeEnum.Stop Then

                Return False

            End If

        End If

ChainStopOk:
        Try

            ' Each call opens its own connection. The inner Finally closes it and the Using
            ' disposes it, on every path out.
            Using sqlConnection As SqlClient.SqlConnection = Await Me._MyriadDatabase.GetNewDbConnectionAsync(False)

                ' Only the table name is spliced into the text. All values are parameters, and the
                ' modification time is stamped server-side in UTC.
                Dim sql As String = "UPDATE [" & _TableName & "] " &
          " SET [ChainType]=@ChainType, LastEditLocationId=@LastEditLocationId,LastModifiedDateUtc=GETUTCDATE()" &
          " WHERE [Reference]=@Reference"

                Using theCommand As New SqlClient.SqlCommand(sql, sqlConnection)

                    theCommand.Parameters.Add("@ChainType", SqlDbType.Int).Value = newChainType

                    theCommand.Parameters.Add("@Reference", SqlDbType.Int).Value = itemSequence.Reference

                    theCommand.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = Me._MyriadDatabase.LocationId

                    Try

                        ' The helper's result is taken as the affected row count.
                        Dim theResult As Integer = Await GaldeLio.Common6.DatabaseMethods.ExecuteNonQueryRetryAsync(theCommand, 5, 10)

                        ' Zero rows means no row has this Reference. The method returns False
                        ' without updating edit times or raising the event, and Finally still
                        ' closes the connection.
                        If theResult = 0 Then Return False

                    Catch ex As SqlClient.SqlException

                        ' SqlException is caught before the general Exception so the two get
                        ' different messages. Both pass silentMode through to ReportError.
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SettingLogItem0EndTypeTo1InSqlDatabaseText, itemSequence.ToString, newChainType), ex, silentMode, False)

                        Return False

                    Catch ex As Exception

                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SettingLogItem0EndTypeTo1InDatabaseText, itemSequence.ToString, newChainType), ex, silentMode, False)

                        Return False

                    Finally

                        sqlConnection.Close()

                    End Try

                End Using

            End Using

        Catch ex As Exception

            ' This outer handler covers failures in obtaining the connection or building the
            ' command, which the inner Try does not reach.
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSetLogItem0EndTypeTo1Text, itemSequence.ToString, newChainType), ex, silentMode, False)

            Return False

        End Try

        ' This is reached only after a non-zero update. Edit times are refreshed before listeners
        ' are told the item's chain type changed.
        Me.ItemEditedUpdateTimes(itemSequence, 0, False, True, silentMode)

        RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(itemSequence, ILog.ItemChangeTypeEnum.ChainType, newChainType))

        Return True

    End Function


    ''' <summary>
    ''' This applies one chain type to the start item and every later unplayed, non-sweeper item in
    ''' the same hour. It uses the same Stop guards as the single-item method, but keyed on
    ''' startSequence.
    ''' </summary>
    Public Async Function SetAllItemsInHourChainTypeAsync(startSequence As LogItemSequence, newChainType As LogItemChainTypeEnum, silentMode As Boolean) As Task(Of Boolean) Implements ILog.SetAllItemsInHourChainTypeAsync

        If startSequence.Reference = 0 Then Return False

        If Me._QaeState IsNot Nothing AndAlso (Me._QaeState.CurrentHourDateTimeUtc.Equals(LogItemSequence.GetUtcDateTimeFromSequenceBase(startSequence.sequenceBase)) And
       Me._QaeState.Mode <> DbCoreShared.QaeModeEnum.Off And newChainType = LogItemChainTypeEnum.Stop) Then

            If Me._QaeState.Mode >= DbCoreShared.QaeModeEnum.QaeOnAirControls Then

                Return False

            Else
                'chain stop is ok
                GoTo ChainStopOk

            End If

        End If

        Dim hourMode As DbCoreShared.QaeModeEnum

        If Me.ReadHourMode(startSequence.sequenceBase, hourMode, silentMode) Then

            If hourMode >= DbCoreShared.QaeModeEnum.QaeOnAirControls And newChainType = LogItemChainTypeEnum.Stop Then

                Return False

            End If

        End If

ChainStopOk:

        Try

            Using sqlConnection As SqlClient.SqlConnection = Await Me._MyriadDatabase.GetNewDbConnectionAsync(False)

                ' Rows must share the sequence base, have an index at or after the start, and have
                ' no played date and a null or zero played location. Sweep rows keep their type.
                ' For example, a start index of 5 in an hour holding indexes 3 to 8 touches only
                ' unplayed, non-sweep rows among 5 to 8.
                Dim sql As String = "UPDATE [" & _TableName & "] " &
                    " SET [ChainType]=@ChainType,LastModifiedDateUtc=GETUTCDATE(),LastEditLocationid=@locationId" &
                    " WHERE [SequenceBase]=@SequenceBase AND [SequenceIndex]>=@SequenceIndex" &
                        " AND (([PlayedDateUtc] IS NULL) AND (([playedlocation] IS NULL OR [playedlocation]=0)))" &
                        " AND [ChainType]<>@SweeperChainType"

                Using theCommand As New SqlClient.SqlCommand(sql, sqlConnection)

                    theCommand.Parameters.Add("@ChainType", SqlDbType.Int).Value = newChainType

                    ' The SQL's @locationId binds to this parameter, since SQL Server parameter
                    ' names are case-insensitive.
                    theCommand.Parameters.Add("@LocationId", SqlDbType.Int).Value = Me._MyriadDatabase.LocationId

                    theCommand.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = startSequence.sequenceBase

                    theCommand.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = startSequence.sequenceIndex

                    theCommand.Parameters.Add("@SweeperChainType", SqlDbType.Int).Value = LogItemChainTypeEnum.Sweep

                    theCommand.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = Me._MyriadDatabase.LocationId

                    Try

                        Dim theResult As Integer = Await GaldeLio.Common6.DatabaseMethods.ExecuteNonQueryRetryAsync(theCommand, 5, 10)

                        ' The count is zero when every remaining item is already played or a
                        ' sweeper. That is reported as False with no event raised.
                        If theResult = 0 Then Return False

                        ' The start and end of the change are both the one hour containing
                        ' startSequence. Unlike the single-item method, the event is raised inside
                        ' the Try, before Finally closes the connection.
                        RaiseEvent HoursChangedEvent(Me, New ILog.LogHoursChangedEventArgs(LogItemSequence.GetUtcDateTimeFromSequenceBase(startSequence.sequenceBase), LogItemSequence.GetUtcDateTimeFromSequenceBase(startSequence.sequenceBase), ILog.HoursChangeTypeEnum.AllChainType))

                    Catch ex As SqlClient.SqlException

                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SettingAllChainTypesForLogItemsInHourToInSqlDatabaseText, startSequence.SequenceBaseDateTimeUtc().ToLocalTime.ToString, newChainType), ex, silentMode, False)

                        Return False

                    Catch ex As Exception

                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SettingAllChainTypesForLogItemsInHour0To1InDatabaseText, startSequence.SequenceBaseDateTimeUtc().ToLocalTime.ToString, newChainType), ex, silentMode, False)

                        Return False

                    Finally

                        sqlConnection.Close()

                    End Try

                End Using

            End Using

        Catch ex As Exception

            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSetAllChainTypesForLogItemsInHour0To1InSqlDatabaseText, startSequence.SequenceBaseDateTimeUtc().ToLocalTime.ToString, newChainType), ex, silentMode, False)

            Return False

        End Try

        ' Edit times are refreshed only for startSequence, not for each row the update touched.
        Me.ItemEditedUpdateTimes(startSequence, 0, False, True, silentMode)

        Return True

    End Function

End Class
