' Searches the event log for a date range plus optional filters, and offers login validation entry
' points that forward to a five-argument ValidateLoginWithOTPAsync overload. ReadEventsAsync
' builds a parameterized WHERE clause one condition at a time, joins each event to its contact's
' login name, and reads the rows newest first into EventItem objects. Any exception is logged and
' swallowed, so the caller gets whatever rows were read before the failure. The two validation
' functions differ only in the flags they forward.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Read all events for the period of the search requested
    ''' </summary>
    ''' <param name="params"></param>
    ''' <returns></returns>
    Public Async Function ReadEventsAsync(params As EventsSearchParams, silentMode As Boolean) As _
        Task(Of List(Of EventItem))

        ' Paired with ExitMethod2 in the Finally block, so entry and exit are logged whether the
        ' read succeeds or fails.
        ___BRDebug.EnterMethod2(DebugMode.Information)
        ' Created outside the Try so the final Return always has a list. After an error it holds
        ' the rows read so far, or none.
        Dim items As New List(Of EventItem)

        Try

            ' The connection comes from the shared settings helper using silentMode, and the Using
            ' block disposes it.
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                ' LEFT JOIN keeps events that have no matching contact; their CONLOG is then null
                ' and is turned into an empty string when mapped.
                Const SQL As String = "SELECT [Events].*, [Contacts].[LoginName] AS CONLOG FROM [Events] " &
                                      "LEFT JOIN [Contacts] ON [Events].[ContactReference] = [Contacts].[Reference] "

                Using command As New SqlCommand
                    command.Connection = connection

                    ' Every condition is appended ending in " AND " so conditions chain freely;
                    ' the last " AND " is cut off before the clause is attached.
                    Dim whereClause As String = ""

                    whereClause &= "[EventDateTimeUtc] >= @StartDate AND "
                    ' The column holds UTC, so the bounds are converted; a Local or Unspecified
                    ' date is treated as local time, and a Utc date is left unchanged.
                    command.Parameters.AddWithValue("@StartDate", params.StartDate.ToUniversalTime)

                    whereClause &= "[EventDateTimeUtc] <= @EndDate AND "
                    command.Parameters.AddWithValue("@EndDate", params.EndDate.ToUniversalTime)

                    ' A Key of -1 or lower means no filter for this field, and so does a null
                    ' selection.
                    If params.ApplicationArea IsNot Nothing AndAlso
                       params.ApplicationArea.Key > -1 Then
                        whereClause &= "[ApplicationAreaId] = @ApplicationAreaID AND "
                        command.Parameters.AddWithValue("@ApplicationAreaId", params.ApplicationArea.Key)
                    End If

                    If params.LogEvent IsNot Nothing AndAlso
                       params.LogEvent.Key > -1 Then
                        whereClause &= "[EventId] = @EventId AND "
                        command.Parameters.AddWithValue("@EventId", params.LogEvent.Key)
                    End If

                    If params.EventType IsNot Nothing Then
                        ' Key 0 adds no condition (both kinds), 1 keeps only non-system events, 2
                        ' only system events; any other key also adds nothing.
                        Select Case params.EventType.Key
                            Case 0
                            Case 1
                                whereClause &= "[SystemEvent] = 0 AND "
                            Case 2
                                whereClause &= "[SystemEvent] = 1 AND "
                        End Select
                    End If

                    ' The enum value is sent as an Int parameter; Any skips the status condition
                    ' entirely.
                    If params.SuccessType <> EventsSearchParams.DirectoryEventStatusTypeEnum.Any Then
                        whereClause &= "[Events].[Status] = @Status AND "
                        command.Parameters.Add("@Status", SqlDbType.Int).Value = params.SuccessType
                    End If

                    If params.Computer IsNot Nothing AndAlso
                       params.Computer.Key > -1 Then
                        ' This filter matches on the selection's Value (the location name), while
                        ' the other lookups match on Key.
                        whereClause &= " [LocationName] = @LocationName AND "
                        command.Parameters.AddWithValue("@LocationName", params.Computer.Value)
                    End If

                    If params.Contact IsNot Nothing AndAlso
                       params.Contact.Key > -1 Then
                        whereClause &= " [ContactReference] = @ContactReference AND "
                        command.Parameters.AddWithValue("@ContactReference", params.Contact.Key)
                    End If

                    If Not String.IsNullOrWhiteSpace(params.Notes) Then
                        If params.NotesIsWholeWord Then

                            ' Whole-word search pads the stored notes with a space on each side
                            ' and looks for the term surrounded by spaces. Example: notes "disk
                            ' full" become " disk full ", which matches "% disk %", but "diskette
                            ' full" does not. A word followed directly by punctuation, such as
                            ' "disk,", is not matched either.
                            whereClause &= " ' '+[Events].[Notes]+' ' LIKE @Notes AND "
                            command.Parameters.AddWithValue("@Notes", "% " & params.Notes & " %")

                        Else

                            whereClause &= " [Events].[Notes] LIKE @Notes AND "
                            ' Plain search matches the text anywhere inside the notes.
                            command.Parameters.AddWithValue("@Notes", "%" & params.Notes & "%")

                        End If
                    End If

                    If Not String.IsNullOrWhiteSpace(params.DatabaseStation) Then
                        whereClause &= " [Events].[DatabaseStation] = @DatabaseStation AND "
                        command.Parameters.AddWithValue("@DatabaseStation", params.DatabaseStation)
                    End If

                    ' Prefix match on the station; it can be combined with the exact
                    ' DatabaseStation filter above, and then both must hold.
                    If Not String.IsNullOrWhiteSpace(params.DatabaseStationStartsWith) Then
                        whereClause &= " [Events].[DatabaseStation] LIKE @DatabaseStationStartsWith AND "
                        command.Parameters.AddWithValue("@DatabaseStationStartsWith",
                                                        params.DatabaseStationStartsWith & "%")
                    End If

                    If Not String.IsNullOrWhiteSpace(params.StationName) Then
                        whereClause &= " [Events].[StationName] LIKE @StationName AND "
                        command.Parameters.AddWithValue("@StationName", "%" & params.StationName & "%")
                    End If

                    If Not String.IsNullOrWhiteSpace(params.ItemReference) Then
                        ' One parameter serves both columns, so an event matches if either item
                        ' reference equals the value.
                        whereClause &= " ([Events].[ItemReference1] = @ItemReference OR [Events].[ItemReference2] = @ItemReference) AND "
                        command.Parameters.AddWithValue("@ItemReference", params.ItemReference)
                    End If

                    ' An event touches the hour in one of two ways. It may be a single point in
                    ' time, with DateTime2 null and DateTime1 inside the hour. Or it may be a
                    ' range whose DateTime1 starts at or before the hour and whose DateTime2 ends
                    ' at or after the hour's end bound. A range that only partly overlaps the hour
                    ' fails both tests.
                    If params.AffectedHourUtc IsNot Nothing Then

                        whereClause &= " ("
                        whereClause &= " ( [Events].[DateTime1Utc] >= @AffectedHourStartUtc AND [Events].[DateTime1Utc] <= @AffectedHourEndUtc AND [Events].[DateTime2Utc] IS NULL )  OR "
                        whereClause &= " ( [Events].[DateTime1Utc] <= @AffectedHourStartUtc AND [Events].[DateTime2Utc] >= @AffectedHourEndUtc ) "
                        whereClause &= " ) AND "

                        command.Parameters.AddWithValue("@AffectedHourStartUtc", RoundDownToHour(params.AffectedHourUtc.Value))
                        ' The end bound is one minute before the RoundUpToHour result, so the
                        ' comparisons use inclusive minute bounds within the hour.
                        command.Parameters.AddWithValue("@AffectedHourEndUtc", RoundUpToHour(params.AffectedHourUtc.Value).AddMinutes(-1))
                        command.Parameters.AddWithValue("@AffectedHourUtc", params.AffectedHourUtc.Value)

                    End If

                    If params.TaskId IsNot Nothing Then

                        whereClause &= " [Events].[TaskId] = @TaskId AND "
                        command.Parameters.AddWithValue("@TaskId", params.TaskId.Value)

                    End If

                    If params.RunId IsNot Nothing Then

                        whereClause &= " [Events].[RunId] = @RunId AND "
                        command.Parameters.AddWithValue("@RunId", params.RunId.Value)

                    End If

                    command.CommandText = SQL

                    If Not String.IsNullOrWhiteSpace(whereClause) Then
                        ' Removes exactly the five characters of the trailing " AND ". The date
                        ' conditions are always added, so there is always a clause to trim.
                        command.CommandText &= " WHERE " & whereClause.Substring(0, whereClause.Length - " AND ".Length)
                    End If

                    ' Newest events come first.
                    command.CommandText &= " ORDER BY [EventDateTimeUtc] DESC"

                    Using dr As SqlDataReader = Await command.ExecuteReaderAsync()
                        Do While Await dr.ReadAsync
                            Dim newItem As New EventItem
                            With newItem
                                .Reference = dr.Item("Reference")
                                ' Concatenating with "" turns a DBNull column into an empty string
                                ' instead of throwing.
                                .WindowsLogin = dr.Item("WindowsLogin") & ""
                                .EventId = dr.Item("EventId") & ""
                                .ApplicationAreaId = dr.Item("ApplicationAreaId")
                                .EventDateUtc = dr.Item("EventDateTimeUtc")

                                ' SpecifyKind labels the stored value as UTC without shifting its
                                ' ticks. Date.MinValue is left untouched.
                                If .EventDateUtc > Date.MinValue Then
                                    .EventDateUtc = DateTime.SpecifyKind(.EventDateUtc, DateTimeKind.Utc)
                                End If

                                .IsSystemEvent = dr.Item("SystemEvent")
                                .LocationName = dr.Item("LocationName") & ""
                                .DatabaseStation = dr.Item("DatabaseStation") & ""
                                .StationName = dr.Item("StationName") & ""

                                ' Date.MinValue is the fallback for a missing value, which the
                                ' checks below treat as "no date" and leave unmarked.
                                .DateTime1Utc = dr.SafeItem("DateTime1Utc", Date.MinValue)
                                .DateTime2Utc = dr.SafeItem("DateTime2Utc", Date.MinValue)

                                If .DateTime1Utc > Date.MinValue Then
                                    .DateTime1Utc = DateTime.SpecifyKind(.DateTime1Utc, DateTimeKind.Utc)
                                End If

                                If .DateTime2Utc > Date.MinValue Then
                                    .DateTime2Utc = DateTime.SpecifyKind(.DateTime2Utc, DateTimeKind.Utc)
                                End If

                                .ItemReference1 = dr.Item("ItemReference1") & ""
                                .ItemReference2 = dr.Item("ItemReference2") & ""
                                .ContactLoginName = dr.Item("CONLOG") & ""
                                .Notes = dr.Item("Notes") & ""
                                .WindowsLogin = dr.Item("WindowsLogin") & ""
                                .Status = dr.Item("Status")

                                ' TaskId is only assigned when the column yields a value;
                                ' otherwise the property keeps its default.
                                If dr.SafeItem("TaskId") IsNot Nothing Then
                                    .TaskId = dr.SafeItem("TaskId", 0)
                                End If

                                If dr.SafeItem("RunId") IsNot Nothing Then
                                    .RunId = dr.SafeItem("RunId", 0)
                                End If

                            End With

                            items.Add(newItem)

                        Loop
                    End Using
                End Using
            End Using
        Catch ex As Exception
            'Empty result
            ___BRDebug.Append($"Failed to read Directory log items : {ex.Message}", DebugMode.Information, DebugIndent.None)
        Finally
            ' Runs after both a successful read and a logged failure.
            ___BRDebug.ExitMethod2(DebugMode.Information)
        End Try

        ' A failed query therefore returns a list instead of throwing, and callers cannot tell a
        ' failure from an empty result.
        Return items

    End Function


    ''' <summary>
    ''' Deprecated method - redirects to validateLoginWithOTP
    ''' </summary>
    ''' <param name="username"></param>
    ''' <param name="passwordPlain">plain text password</param>
    ''' <returns></returns>
    <Obsolete("This method is deprecated, use ValidateLoginWithOTPAsync instead", True)>
    Public Async Function ValidateLoginAsync(username As String, passwordPlain As String, silentMode As Boolean) As Task(Of Contact)

        ' Marked Obsolete with the error flag set, so code that calls it will not compile. It
        ' forwards with user-code checking off, no user code, and True as the final argument. The
        ' Catch only rethrows, so exceptions reach the caller unchanged.
        Try
            Return Await ValidateLoginWithOTPAsync(username, passwordPlain, False, Nothing, True)
        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Check comparison of password and hash
    ''' </summary>
    ''' <param name="username"></param>
    ''' <param name="passwordPlain">plain text password</param>
    ''' <returns>nothing on fail</returns>
    Public Async Function ValidateLoginWithOTPAsync(username As String,
                                                    passwordPlain As String,
                                                    verifyUserCode As Boolean,
                                                    userCode As String) As Task(Of Contact)

        ' Forwards the caller's values to the five-argument overload with False as the final
        ' argument, where the obsolete wrapper passes True.
        Return Await ValidateLoginWithOTPAsync(username, passwordPlain, verifyUserCode, userCode, False)

    End Function

End Class
