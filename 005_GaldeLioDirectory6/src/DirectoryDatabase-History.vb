' Stores directory events in the Events table and reads them back one at a time by their identity
' reference. AddEventAsync updates two shared counters with thread-safe operations, stamps a
' missing event date, adds details from the ambient task context to the notes, and inserts the
' row. The insert returns the new identity, which is then written to the item's Reference.
' ReadEventAsync maps one row back onto an EventItem and marks its dates as UTC. Both methods
' catch and log exceptions instead of throwing them.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Threading
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

  ''' <summary>
  ''' Returns quietly for a null item; Reference is only set when the insert returns an identity.
  ''' </summary>
  Public Async Function AddEventAsync(eventItem As EventItem) As Task
    ___BRDebug.EnterMethod2(DebugMode.History)

    If eventItem Is Nothing Then
      ___BRDebug.ExitMethod2(DebugMode.History, "eventItem is null")
      Exit Function
    End If

    ' Every non-null item is counted here, before any database work, so the count includes inserts
    ' that later fail.
    Interlocked.Increment(_EventItemsAddedCount)

    ' An unset Date equals the default value (01/01/0001), so such events get the current UTC
    ' time.
    If eventItem.EventDateUtc = Nothing Then
      eventItem.EventDateUtc = Date.UtcNow()
    End If

    ' The first event for an ApplicationAreaId starts its count at 1; later events add one to the
    ' stored value.
    _EventItemsAddedByTypeCount.AddOrUpdate(eventItem.ApplicationAreaId, 1, Function(k, v) v + 1)

    ' Add task info to notes
    Try
      ' With a context for task 'Sync', notes "abc" become "Task: 'Sync'", a "Started:" line with
      ' the local time, then "abc", followed by any history lines. Exceptions while building this
      ' are swallowed, so the event is still written without the context details.
      Dim ctx = EventHistoryContextAccessor.Current
      If ctx IsNot Nothing Then
        eventItem.Notes = "Task: '" & ctx.TaskName & "'" & Environment.NewLine & "Started: " & ctx.StartedUtc.ToLocalTime() & Environment.NewLine & eventItem.Notes
        Dim hist As String = String.Join(Environment.NewLine, ctx.History)
        If hist.Length > 0 Then
          ' Makes sure the history starts on its own line when the original notes did not end with
          ' a newline.
          If Not eventItem.Notes.EndsWith(Environment.NewLine) Then eventItem.Notes &= Environment.NewLine
          eventItem.Notes &= hist & Environment.NewLine
        End If
        eventItem.TaskId = ctx.TaskId
        eventItem.RunId = ctx.RunId
      End If
    Catch ex As Exception
    End Try

    ___BRDebug.Append($"Writing Directory Event : {eventItem.ToString}", DebugMode.History, DebugIndent.None)

    Try
      Using _SQLConnection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)

        Dim _SQLText As String = "INSERT INTO [Events] " & vbCrLf &
                                 "                                        (ApplicationAreaId, eventId, notes, status, contactReference, locationName, DatabaseStation, stationName, DateTime1Utc, DateTime2Utc, windowsLogin, systemEvent, eventDateTimeUtc, ItemReference1, ItemReference2, TaskId, RunId) " & vbCrLf &
                                 "                                    VALUES " & vbCrLf &
                                 "                                        (@ApplicationAreaId,@EventId,@Notes,@Status,@ContactReference,@LocationName,@DatabaseStation,@StationName,@DateTime1Utc,@DateTime2Utc,@WindowsLogin,@SystemEvent,@EventDateTimeUtc, @ItemReference1, @ItemReference2, @TaskId, @RunId)"

        ' Running the SELECT in the same batch as the INSERT lets the scalar call return the new
        ' row's identity.
        _SQLText &= "SELECT CAST(SCOPE_IDENTITY() AS int)"

        Using _SQLCommand As New SqlCommand(_SQLText, _SQLConnection)

          With _SQLCommand.Parameters
            .AddWithValue("@ApplicationAreaId", eventItem.ApplicationAreaId)
            .AddWithValue("@EventId", eventItem.EventId)
            ' In VB string comparison Nothing counts as "", so a null or empty value is stored as
            ' NULL.
            .AddWithValue("@Notes", If(eventItem.Notes <= "", DBNull.Value, eventItem.Notes))
            .AddWithValue("@ContactReference", eventItem.ContactReference)
            .AddWithValue("@Status", CInt(eventItem.Status))
            .AddWithValue("@LocationName", eventItem.LocationName)
            .Add("@DatabaseStation", SqlDbType.NVarChar).Value = If(eventItem.DatabaseStation <= "", DBNull.Value, eventItem.DatabaseStation)
            .Add("@StationName", SqlDbType.NVarChar).Value = If(eventItem.StationName <= "", DBNull.Value, eventItem.StationName)
            .AddWithValue("@WindowsLogin", eventItem.WindowsLogin)
            .AddWithValue("@SystemEvent", eventItem.IsSystemEvent)
            ' Only dates later than the default Date are stored; an unset date becomes NULL.
            .Add("@DateTime1Utc", SqlDbType.DateTime2).Value = If(eventItem.DateTime1Utc > Nothing, eventItem.DateTime1Utc, DBNull.Value)
            .Add("@DateTime2Utc", SqlDbType.DateTime2).Value = If(eventItem.DateTime2Utc > Nothing, eventItem.DateTime2Utc, DBNull.Value)
            .Add("@ItemReference1", SqlDbType.NVarChar).Value = If(eventItem.ItemReference1 <= "", DBNull.Value, eventItem.ItemReference1)
            .Add("@ItemReference2", SqlDbType.NVarChar).Value = If(eventItem.ItemReference2 <= "", DBNull.Value, eventItem.ItemReference2)
            ' Nullable integers with no value are sent as NULL.
            .Add("@TaskId", SqlDbType.Int).Value = If(eventItem.TaskId Is Nothing, DBNull.Value, eventItem.TaskId.Value)
            .Add("@RunId", SqlDbType.Int).Value = If(eventItem.RunId Is Nothing, DBNull.Value, eventItem.RunId.Value)
            If eventItem.EventDateUtc > Nothing Then
              .AddWithValue("@EventDateTimeUtc", eventItem.EventDateUtc)
            Else
              .AddWithValue("@EventDateTimeUtc", Date.UtcNow)
            End If
          End With

          Dim _Result = Await DatabaseMethods.ExecuteScalarRetryAsync(_SQLCommand, 5, 250) ' TryCount 5, Delay between tries 250ms
          ' The Object result is converted to Boolean, so a zero result leaves Reference
          ' unchanged.
          If _Result Then eventItem.Reference = CInt(_Result)

        End Using
      End Using
    Catch ex As Exception
      ' Errors are only logged, so a caller can only spot a failed insert by Reference staying
      ' unchanged.
      ___BRDebug.AppendException(___BRDebug.DebugMode, ex)
    Finally
      ___BRDebug.ExitMethod2(DebugMode.History)
    End Try

  End Function

  ''' <summary>
  ''' Returns Nothing both when no row matches and when an error occurs; silentMode is passed on to
  ''' the connection helper.
  ''' </summary>
  Public Async Function ReadEventAsync(reference As Integer, silentMode As Boolean) As Task(Of EventItem)
    ___BRDebug.EnterMethod2(DebugMode.History)

    Dim eventItem As EventItem = Nothing

    Try
      Using _SQLConnection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

        Using _SQLCommand As New SqlCommand("SELECT * FROM [Events] WHERE [Reference] = @Reference", _SQLConnection)
          _SQLCommand.Parameters.AddWithValue("@Reference", reference)

          Using _SQLDataReader As SqlDataReader = Await _SQLCommand.ExecuteReaderAsync
            If Await _SQLDataReader.ReadAsync Then
              eventItem = New EventItem
              With eventItem
                .Reference = _SQLDataReader("Reference")
                ' Appending "" turns a DBNull column into an empty string instead of failing the
                ' assignment.
                .WindowsLogin = _SQLDataReader("WindowsLogin") & ""
                .EventId = _SQLDataReader("EventId")
                .ApplicationAreaId = _SQLDataReader("ApplicationAreaId")
                .EventDateUtc = _SQLDataReader("EventDateTimeUtc")
                ' SQL datetime values come back with an Unspecified kind; SpecifyKind labels them
                ' as UTC without shifting the time.
                If .EventDateUtc > Nothing Then .EventDateUtc = Date.SpecifyKind(.EventDateUtc, DateTimeKind.Utc)
                .IsSystemEvent = _SQLDataReader("SystemEvent")
                .LocationName = _SQLDataReader("LocationName") & ""
                .DatabaseStation = _SQLDataReader("DatabaseStation") & ""
                .StationName = _SQLDataReader("StationName") & ""
                ' When a nullable column is NULL, the property keeps its default value.
                If Not IsDBNull(_SQLDataReader("DateTime1Utc")) Then .DateTime1Utc = _SQLDataReader("DateTime1Utc")
                If Not IsDBNull(_SQLDataReader("DateTime2Utc")) Then .DateTime2Utc = _SQLDataReader("DateTime2Utc")
                .Notes = _SQLDataReader("Notes") & ""
                .Status = CInt(_SQLDataReader("Status"))
                If Not IsDBNull(_SQLDataReader("ContactReference")) Then .ContactReference = _SQLDataReader("ContactReference")
                .ItemReference1 = _SQLDataReader("ItemReference1") & ""
                .ItemReference2 = _SQLDataReader("ItemReference2") & ""
                If Not IsDBNull(_SQLDataReader("TaskId")) Then .TaskId = CInt(_SQLDataReader("TaskId"))
                If Not IsDBNull(_SQLDataReader("RunId")) Then .RunId = CInt(_SQLDataReader("RunId"))
                ' Applied after the reads above, so only the dates that were actually read get the
                ' UTC kind.
                If .DateTime1Utc > Nothing Then .DateTime1Utc = Date.SpecifyKind(.DateTime1Utc, DateTimeKind.Utc)
                If .DateTime2Utc > Nothing Then .DateTime2Utc = Date.SpecifyKind(.DateTime2Utc, DateTimeKind.Utc)
              End With
            End If
          End Using
        End Using
      End Using
    Catch ex As Exception
      ___BRDebug.Append($"Failed to read Directory log item : {ex.Message}", DebugMode.History, DebugIndent.None)
      ' Clears any half-filled item so that a failure looks the same as a missing row.
      eventItem = Nothing
    Finally
      ___BRDebug.ExitMethod2(DebugMode.History)
    End Try

    Return eventItem

  End Function

End Class
