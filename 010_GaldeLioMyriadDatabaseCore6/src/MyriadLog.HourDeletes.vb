' Removes whole hours of a station's log from the SQL database, one hour at a time.
' DeleteHoursAsync walks a UTC range hour by hour, reports percentage progress and calls
' DeleteHourAsync for each hour. DeleteHourAsync turns the hour into an integer sequence base and,
' inside one transaction scope on one connection, deletes that hour's notes, then optionally its
' rejected items in batches, and finally its log rows. Only after the last delete is completed
' does it raise HoursChangedEvent, write a history entry and trigger a notification chosen by the
' delete reason. Failures are reported through DebugMode and returned as False rather than thrown.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Configuration
Imports GaldeLio.Directory6
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Networks
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadPublicData.Core
Imports Quartz.Logging
Imports System.Data.Common
Imports Newtonsoft.Json
Partial Public Class MyriadLog
  Implements ILog, INotifyPropertyChanged

#Region "Non Code-Gen Functions and Methods"

  ''' <summary>
  ''' Deletes each hour from FirstHourUtc to LastHourUtc (see DeleteHourAsync); True when every hour was deleted
  ''' </summary>
  Public Async Function DeleteHoursAsync(params As DeleteHoursParams, reporting As ImportLogReportingEnum, progress As ProgressClass) As Task(Of Boolean)
    ' A missing params object deletes nothing and reports failure, without touching progress.
    If params Is Nothing Then Return False
    ' Truncates the start to its whole hour, e.g. 10:42:17 becomes 10:00:00. LastHourUtc is not
    ' truncated, so a start of 10:42 and an end of 12:30 deletes 10:00, 11:00 and 12:00.
    Dim firstHourUtc As Date = params.FirstHourUtc.Date.AddHours(params.FirstHourUtc.Hour)
    Dim allDeleted As Boolean = True
    Dim hourUtc As Date = firstHourUtc
    Do While hourUtc <= params.LastHourUtc
      ' Progress is the share of the span already passed, e.g. from 10:00 to 14:00 the 11:00 hour
      ' reports 25. The guard skips a single-hour range, whose zero-tick span would otherwise be
      ' divided by.
      If progress IsNot Nothing AndAlso params.LastHourUtc > firstHourUtc Then progress.CurrentActionProgress = 100 * (hourUtc - firstHourUtc).Ticks / (params.LastHourUtc - firstHourUtc).Ticks
      ' A failed hour does not stop the loop; later hours are still attempted and only the final
      ' result turns False. Error display is silent unless reporting is Messageboxes.
      If Not Await DeleteHourAsync(hourUtc, params.CurrentUser, params.Reason, reporting <> ImportLogReportingEnum.Messageboxes) Then allDeleted = False
      hourUtc = hourUtc.AddHours(1)
    Loop
    Return allDeleted
  End Function

  ''' <summary>
  ''' deletes an hour from the log, deleting all records with this sequencebase and notes
  ''' </summary>
  ''' <param name="hourBaseUtc">the starting hour to be deleted from the database in UTC time</param>
  ''' <returns>true if worked</returns>
  Public Async Function DeleteHourAsync(hourBaseUtc As Date, currentUser As MyriadUser, reason As DeleteHoursParams.DeleteHoursReasonEnum, silentmode As Boolean) As Task(Of Boolean)

    DebugMode.EnterMethod("stationid: {0}, hourBase:{1}", StationId, hourBaseUtc.ToString)

    ' Nothing for a Date is its default value (1 January of year 1, midnight), so only that exact
    ' value is rejected here.
    If hourBaseUtc = Nothing Then
      DebugMode.ExitMethod("Not a valid date")
      Return False
    End If

    ' Drops minutes and seconds so the hour maps to one sequence base, whatever time within the
    ' hour was passed in.
    hourBaseUtc = hourBaseUtc.Date.AddHours(hourBaseUtc.Hour)
    Dim hourBase As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(hourBaseUtc)

    Try
      ' All three deletes run inside this scope. Disposing it without Complete, as every failure
      ' path does, leaves the transaction uncommitted.
      Using cTs As TransactionScope = CreateTransactionScope(System.Transactions.IsolationLevel.ReadUncommitted)

        Try
          Dim myConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
          Dim deleteSQl As String

          Using (myConnection)
            Dim recordsUpdated As Integer
            Dim sqlStatement As SqlCommand

            'Delete any log Note records
            deleteSQl = "DELETE [LogNotes] FROM [Log] INNER JOIN [LogNotes] " &
                " ON [Log].Reference = [LogNotes].LogReference WHERE [Log].SequenceBase=@sequenceBase"

            ' Notes are removed before the log rows because they are found by joining to Log on
            ' SequenceBase; once the log rows are gone the join would match nothing.
            deleteSQl = ProcessSqlString(deleteSQl)

            sqlStatement = New SqlCommand(deleteSQl, myConnection)

            Using sqlStatement

              sqlStatement.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = hourBase

              Try
                recordsUpdated = Await ExecuteNonQueryRetryAsync(sqlStatement, 5, 10)

                DebugMode.Append($"Deleted {recordsUpdated} notes")

              Catch ex As Exception
                cTs.Dispose()
                LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogRemoved, hourBaseUtc, Nothing, String.Format(My.Resources.DatabaseResources.FailedWhileRemovingLogNotes0Text, ex.Message), DirectoryEventStatusEnum.Failed)
                ' SilentMode here is the silentmode parameter, because Visual Basic names are
                ' case-insensitive.
                DebugMode.ReportError(String.Format(My.Resources.DatabaseResources.DeletingLogNotesForHour0FromLogText, hourBaseUtc.ToLocalTime), ex, SilentMode, False)
                DebugMode.ExitMethod("failed")
                Return False
              End Try

            End Using

            ' Rejected items are only cleared when the station keeps a tested-items list, and they
            ' must go before the log rows for the same join reason as the notes.
            If StationSettings.Scheduling.KeepTestedItemsList = True Then
              'deleted any rejected items on this log
              Dim deleteTop As Integer = If(_MyriadDatabase.IsDatabaseInAzure, 5000, 15000)
              ' Deletes in capped batches of 5000 rows on Azure and 15000 elsewhere, with the cap
              ' built into the SQL text rather than passed as a parameter.
              deleteSQl = $"DELETE TOP ({deleteTop}) [ScheduledRejectedItems] FROM [Log] INNER JOIN [ScheduledRejectedItems] " &
                    " ON [Log].Reference = [ScheduledRejectedItems].LogReference WHERE [Log].SequenceBase=@sequenceBase"

              deleteSQl = ProcessSqlString(deleteSQl)

              sqlStatement = New SqlCommand(deleteSQl, myConnection)

              Using sqlStatement

                sqlStatement.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = hourBase

                Try
                  ' Repeats the batch until a pass deletes nothing. For example, 32000 matching
                  ' rows outside Azure take passes of 15000, 15000, 2000 and then 0, so four
                  ' executions.
                  Do
                    recordsUpdated = Await ExecuteNonQueryRetryAsync(sqlStatement, 5, 10)
                    DebugMode.Append($"Deleted {recordsUpdated} RejectedItems")
                  Loop While recordsUpdated > 0

                Catch ex As Exception
                  cTs.Dispose()
                  LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogRemoved, hourBaseUtc, Nothing, "failed while removing the Log RejectedItems - " & ex.Message, DirectoryEventStatusEnum.Failed)
                  DebugMode.ReportError(String.Format(My.Resources.DatabaseResources.DeletingLogRejecteditemsForHour0FromLogText, hourBaseUtc.ToLocalTime), ex, SilentMode, False)
                  DebugMode.ExitMethod("failed")
                  Return False
                End Try

              End Using
            End If

            'Then delete the hour from the database
            deleteSQl = "DELETE FROM [" & _TableName & "] WHERE SequenceBase=@sequenceBase"

            sqlStatement = New SqlCommand(deleteSQl, myConnection)

            Using sqlStatement

              sqlStatement.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = hourBase

              Try
                ' The log rows themselves are deleted last, from the table named by _TableName,
                ' keyed directly on SequenceBase.
                recordsUpdated = Await ExecuteNonQueryRetryAsync(sqlStatement, 5, 10)

                ' The scope is completed before any event or notification fires, so listeners are
                ' only told once the delete has committed.
                cTs.Complete()
                cTs.Dispose()

                ' The integer count converts to Boolean, so an hour with no rows skips the event,
                ' history and notification but still returns True.
                If recordsUpdated Then

                  RaiseEvent HoursChangedEvent(Me, New ILog.LogHoursChangedEventArgs(hourBaseUtc, hourBaseUtc,
                                                                                             ILog.HoursChangeTypeEnum.HourDeleted))

                  ' The boolean argument is True only when old entries are being removed
                  ' automatically.
                  LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogRemoved, hourBaseUtc, Nothing, "",
                                              reason = DeleteHoursParams.DeleteHoursReasonEnum.RemoveOldEntries,
                                              DirectoryEventStatusEnum.Ok)

                  Dim type As NotificationTypeEnum
                  ' Overwriting and RemoveOldEntries have their own notification types; every
                  ' other reason is reported as a user removal.
                  Select Case reason
                    Case DeleteHoursParams.DeleteHoursReasonEnum.Overwriting
                      type = NotificationTypeEnum.ScheduleOverwritingHours
                    Case DeleteHoursParams.DeleteHoursReasonEnum.RemoveOldEntries
                      type = NotificationTypeEnum.ScheduleAutoRemovedOldEntries
                    Case Else
                      type = NotificationTypeEnum.ScheduleUserRemovedHours
                  End Select

                  ' The station name falls back to StationId and the user name falls back to a
                  ' localised unknown text. The start and end passed are both the same hour in
                  ' local time.
                  Dim args As NotificationParams = Notifications.Manager.GetNotificationParams(type,
                                                                                               If(StationInfo IsNot Nothing, StationInfo.StationName, StationId),
                                                                                               If(currentUser Is Nothing, Localisation.My.Resources.GeneralResources.UnknownParenthesesText, currentUser.Name),
                                                                                               hourBaseUtc.ToLocalTime.ToString,
                                                                                               hourBaseUtc.ToLocalTime.ToString)

                  ' The notification call is not awaited, so the method returns without waiting
                  ' for it to finish.
                  MyriadDatabase.NotificationManager.TriggerNotificationAsync(type, If(StationInfo IsNot Nothing, StationInfo.FamilySettingsStationId, StationId),
                                                                         args)
                End If

                DebugMode.ExitMethod($"RecordsUpdated:{recordsUpdated}")

                Return True

              Catch ex As SqlException
                cTs.Dispose()
                LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogRemoved, hourBaseUtc, Nothing, String.Format(My.Resources.DatabaseResources.FailedWhileRemovingLogItems0Text, ex.Message), DirectoryEventStatusEnum.Failed)
                DebugMode.ReportError(String.Format(My.Resources.DatabaseResources.DeletingHour0FromLogInSqlDatabaseText, hourBaseUtc.ToLocalTime), ex, SilentMode, False)
                DebugMode.ExitMethod("failed")
                Return False
              Catch ex As Exception
                cTs.Dispose()
                LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.LogRemoved, hourBaseUtc, Nothing, String.Format(My.Resources.DatabaseResources.FailedWhileRemovingLogItems0Text, ex.Message), DirectoryEventStatusEnum.Failed)
                DebugMode.ReportError(String.Format(My.Resources.DatabaseResources.DeletingHour0FromLogInDatabaseText, hourBaseUtc.ToLocalTime), ex, SilentMode, False)
                DebugMode.ExitMethod("failed")
                Return False
              Finally
                ' The connection is closed on success and on failure of the final delete, because
                ' Finally runs even after a Return inside Try.
                myConnection.Close()
              End Try

            End Using
          End Using

        Catch ex As Exception
          ' Reached when getting the connection fails, or when anything else in the block throws
          ' outside the per-statement handlers.
          DebugMode.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToDeleteHour0FromLogText, hourBaseUtc.ToLocalTime), ex, SilentMode, False)
          DebugMode.ExitMethod("Failed")
          Return False
        End Try
      End Using
    Catch ex As Exception
      ' Outermost handler, reached when the transaction scope itself cannot be created.
      DebugMode.ReportError(String.Format(My.Resources.DatabaseResources.CreatingTransactionToDeleteHour0FromLogText, hourBaseUtc.ToLocalTime), ex, SilentMode)
      DebugMode.ExitMethod("Failed")
      Return False
    End Try

  End Function

#End Region

End Class
