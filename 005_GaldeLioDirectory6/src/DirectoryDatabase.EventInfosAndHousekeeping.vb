' Registers an application's event enum members as rows in ApplicationEventInfo, and purges old
' rows from the Events table before logging a housekeeping event.
' RegisterApplicationEventInfosAsync validates its inputs and then upserts each enum member with
' one reused parameterised command. It collects per-item failures and throws them together at the
' end. RunHouseKeepingAsync reads DirectorySettings to compute a cutoff, calls
' DeleteLogEntriesAsync, and calls AddEventAsync only when the deletion reports no failure. Each
' working method pairs EnterMethod with an ExitMethod in its Finally block, so the exit is logged
' on every path.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged


#Region "Event Info"

    ''' <summary>
    ''' Registers an event enum type for use by an application
    ''' </summary>
    Public Async Function RegisterApplicationEventInfosAsync(applicationAreaId As Integer, eventEnumType As Type, silentMode As Boolean) As Task
        EnterMethod()
        ' Despite its name, this holds the exceptions themselves, so one failing member does not
        ' stop the remaining members from being registered.
        Dim errorCount As New List(Of Exception)

        Try
            If applicationAreaId <= 0 Then
                Throw New ArgumentException(My.Resources.DirectoryStringResources.ApplicationAreaIdBoundsErrorText)
            End If

            If eventEnumType.IsEnum = False Then
                Throw New ArgumentException(My.Resources.DirectoryStringResources.EventEnumTypeNotEnumErrorText)
            End If

            ' Enum.GetValues yields one entry per member, so members sharing a value produce the
            ' same id twice; the upsert then simply rewrites that row's description.
            Dim enumItems = (From e As [Enum] In System.Enum.GetValues(eventEnumType) Select New With {.id = e, .description = EnumFunctions.EnumDescription(e)}).ToList()

            ' ToList never returns Nothing, so in practice this rejects an enum declared with no
            ' members.
            If enumItems Is Nothing OrElse enumItems.Count = 0 Then
                Throw New ArgumentException(My.Resources.DirectoryStringResources.EventTypeEnumNoMembersErrorText)
            End If

            'inserts each event item, or updates its description when it already exists
            Using sqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                ' One batch either inserts the row or rewrites its description, so registering the
                ' same enum again updates text instead of failing on an existing key.
                Dim commandText As String = "IF NOT EXISTS(SELECT eventId FROM [ApplicationEventInfo] WHERE applicationAreaId = @ApplicationAreaId And eventId = @EventId) "
                commandText &= "INSERT INTO [ApplicationEventInfo] (applicationAreaId, eventId, description) VALUES (@ApplicationAreaId, @EventId, @Description) "
                commandText &= "ELSE UPDATE [ApplicationEventInfo] SET [Description] = @Description WHERE applicationAreaId = @ApplicationAreaId AND eventId = @EventId"
                Using eventCommand As New SqlCommand(commandText, sqlConnection)

                    ' The parameters are created once and only their values change per item,
                    ' letting one command serve the whole loop.
                    Dim applicationAreaIdParameter = eventCommand.Parameters.Add("@ApplicationAreaId", SqlDbType.Int)
                    Dim eventIdParameter = eventCommand.Parameters.Add("@EventId", SqlDbType.Int)
                    Dim descriptionParameter = eventCommand.Parameters.Add("@Description", SqlDbType.NVarChar)

                    For Each item In enumItems
                        Try
                            applicationAreaIdParameter.Value = applicationAreaId
                            eventIdParameter.Value = item.id
                            descriptionParameter.Value = item.description
                            Await eventCommand.ExecuteNonQueryAsync()

                        Catch ex As Exception
                            ' Each failure is reported and recorded, and the loop moves on to the
                            ' next member.
                            ReportError(String.Format("Failed to register EventId {0} for ApplicationAreaId {1} : {2}", item.id, applicationAreaId, ex.Message))
                            errorCount.Add(ex)
                        End Try
                    Next
                End Using
            End Using
            ' This runs only after every member has been attempted; the outer Catch then reports
            ' the aggregate again and rethrows it unchanged.
            If errorCount.Count <> 0 Then
                Throw New AggregateException(My.Resources.DirectoryStringResources.MultipleErrorRegisterAppEventsErrorText, errorCount)
            End If

        Catch ex As Exception
            ReportError(String.Format("Failed to register application events : {0}", ex.Message))
            Throw
        Finally
            ExitMethod()
        End Try
    End Function
#End Region

#Region "Housekeeping"

    ''' <summary>
    ''' Removes old items from the event log
    ''' </summary>
    <Obsolete("Use new DeleteLogEntriesAsync overload that returns a BooleanResult", True)>
    Public Async Function DeleteLogEntriesAsync(startDateUtc As Date, endDateUtc As Date, silentMode As Boolean) As Task(Of Integer)
        ' Marked obsolete with the error flag set, so callers cannot compile against it; it does
        ' no work.
        Await Task.CompletedTask
        Return 0
    End Function

    ''' <summary>
    ''' Removes old items from the event log
    ''' </summary>
    Public Async Function DeleteLogEntriesAsync(startDateUtc As Date, endDateUtc As Date) As Task(Of IntegerResult)
        EnterMethod()

        Dim totalRowsDeleted As Integer = 0

        Try
            ' The connection is always opened in silent mode here, since this overload takes no
            ' silentMode argument.
            Using sqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                ' Both bounds are inclusive, and TOP (10000) caps each execution so that repeated
                ' runs delete the range in chunks.
                Using deleteCommand As New SqlCommand("DELETE TOP (10000) FROM [Events] WHERE [EventDateTimeUtc] >= @StartDate And [EventDateTimeUtc] <= @EndDate", sqlConnection)
                    'Delete the complete chain of records until nothing further is deleted
                    With deleteCommand.Parameters
                        .AddWithValue("@StartDate", startDateUtc)
                        .AddWithValue("@EndDate", endDateUtc)
                    End With

                    'delete within a loop to avoid ever-expanding transaction log file free-lock and avoid holding locks against the events table
                    Do
                        ' Each batch goes through the shared retry helper with the arguments 5 and
                        ' 10, so a transient error does not immediately end the purge.
                        Dim rowsDeleted As Integer = Await DatabaseMethods.ExecuteNonQueryRetryAsync(deleteCommand, 5, 10)
                        Append($"Deleted {rowsDeleted} tested items")
                        ' For example, 25,000 matching rows take four executions, deleting 10000,
                        ' 10000, 5000 and then 0, for a total of 25000.
                        totalRowsDeleted += rowsDeleted

                        'exit when nothing further was deleted
                        If rowsDeleted <= 0 Then Exit Do
                    Loop
                End Using
            End Using
            Return New IntegerResult(totalRowsDeleted)

        Catch ex As Exception
            Dim m = ReportError(My.Resources.DirectoryStringResources.RemovingOldLogEntriesErrorText, ex, True, False)
            ' Failures are returned inside the result rather than thrown; ExitMethod still logs
            ' how many rows were deleted before the error.
            Return New IntegerResult(m, ex)
        Finally
            ExitMethod($"Total Deleted: {totalRowsDeleted}")
        End Try
    End Function

    ''' <summary>
    ''' Performs housekeeping tasks in the directory database
    ''' </summary>
    <Obsolete("Use new RunHouseKeepingAsync overload that returns a BooleanResult", True)>
    Public Async Function RunHouseKeepingAsync(silentMode As Boolean) As Task(Of Boolean)
        ' Obsolete with the error flag set, so it cannot be called and always returns False.
        Await Task.CompletedTask
        Return False
    End Function

    ''' <summary>
    ''' Performs housekeeping tasks in the directory database
    ''' </summary>
    Public Async Function RunHouseKeepingAsync() As Task(Of BooleanResult)

        EnterMethod()

        Dim startDate As Date

        Try

            Append($"AutoRemoveLogEvents:{DirectorySettings.AutoRemoveLogEvents} after {DirectorySettings.AutoRemoveLogEventsAfterDays} days")
            If DirectorySettings.AutoRemoveLogEvents Then
                'delete old events
                startDate = Date.UtcNow.Date.Subtract(TimeSpan.FromDays(Max(DirectorySettings.AutoRemoveLogEventsAfterDays, 1)))
                ' The fixed early lower bound makes the range cover everything up to and including
                ' the cutoff instant.
                Dim deleteResult As IntegerResult = Await DeleteLogEntriesAsync(New Date(1900, 1, 1), startDate)
                ' A failed purge is passed straight back, and no housekeeping event is written.
                If deleteResult.FailOrExceptionMessage > "" Then
                    Return New BooleanResult(deleteResult)
                End If

                'add an event after running directory housekeeping tasks
                Dim houseEvent As EventItem = New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.Information) With {
                    .Status = DirectoryEventStatusEnum.Success,
                    .IsSystemEvent = True,
                    .Notes = String.Format(My.Resources.DirectoryStringResources.HousekeepingEventInfoText, startDate, deleteResult?.ToString())
                }
                ' The event is attributed to a contact only when a current user has been set.
                If _CurrentUser IsNot Nothing Then houseEvent.ContactReference = _CurrentUser.Reference

                Await AddEventAsync(houseEvent)
                Return BooleanResult.TrueResult()
            Else
                ' False here means auto-removal is switched off, not that anything failed.
                Return BooleanResult.FalseResult()
            End If

        Catch ex As Exception
            ' Exceptions from the purge or from AddEventAsync end up here and are returned as a
            ' failed result instead of being rethrown.
            Dim m = ReportError(My.Resources.DirectoryStringResources.RunningHouseKeepingErrorText, ex, True, False)
            Return New BooleanResult(m, ex)
        Finally
            ExitMethod()
        End Try
    End Function
#End Region

End Class
