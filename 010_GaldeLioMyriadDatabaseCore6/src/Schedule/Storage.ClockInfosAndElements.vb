' Reads clock records, counts clocks or station rules that are not marked deleted, and restores
' soft-deleted clocks, clock assignment sets and station rules. Each read method opens its own
' connection through _MyriadDatabase.GetNewDbConnectionAsync and builds parameterised SQL piece by
' piece. Nested Try blocks separate connection, command-building and execution failures, so each
' is reported through ReportError with its own message. A deleted item carries the
' ItemStatusFlags.Deleted bit and may have a "(Deleted" marker in its name; the queries filter on
' that status, and a restore clears the bit and rewrites the name before writing the item back.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPublicData.Schedule
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Text
Imports System.Threading.Tasks
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadPublicData.Rules
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.MediaEngine
Imports GaldeLio.MyriadPublicData.Billing
Imports GaldeLio.MyriadPublicData.Campaign
Imports GaldeLio.MyriadPublicData.Locations
Imports GaldeLio.MyriadPublicData.Schedule.Audit
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports System.Transactions

Namespace Schedule
Partial Public Class Storage
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Read all the clocks for the specified station asynchronously
    ''' </summary>
    Public Async Function ReadClockInfosAsync(stationId As Integer, includeDeleted As Boolean, silentMode As Boolean) As Task(Of List(Of ClockInfo))
        ' The outermost Try catches failures to open the connection, which are reported with their
        ' own message.
        Try

            Using dbConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                ' A missing connection returns Nothing, as every failure here does, so an empty
                ' list always means that no rows matched and never that the read failed.
                If dbConnection Is Nothing Then
                    Return Nothing
                End If
                Dim clockInfos As New List(Of ClockInfo)
                Try
                    ' The condition ClockReference>0 is always present, so the optional filters
                    ' below can each be appended with AND.
                    Dim sqlText As New StringBuilder("SELECT * FROM Clocks WHERE ClockReference>0")
                    ' A NULL ItemStatus counts as not deleted, so rows that never had a status set
                    ' are still returned.
                    If includeDeleted = False Then
                        sqlText.Append(" AND (ItemStatus is NULL or ItemStatus<>@NotItemStatus)")
                    End If
                    ' A stationId of -1 reads clocks for every station, and the StationId ordering
                    ' then groups the rows by station.
                    If stationId <> -1 Then
                        sqlText.Append(" And StationId=@stationId")
                    End If
                    sqlText.Append(" ORDER BY StationId,ClockName")
                    Using cmd As New SqlCommand(sqlText.ToString, dbConnection)
                        If stationId <> -1 Then
                            cmd.Parameters.AddWithValue("@stationid", stationId)
                        End If
                        If includeDeleted = False Then
                            ' The Deleted flag is bound as an Int parameter rather than written
                            ' into the SQL text.
                            cmd.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = ItemStatusFlags.Deleted
                        End If
                        Try
                            Using reader = Await cmd.ExecuteReaderAsync
                                Do While Await reader.ReadAsync
                                    Dim clockInfo As New ClockInfo
                                    ' FillClockInfoFromReader maps the columns returned by SELECT
                                    ' *, so any column it needs must exist in the Clocks table.
                                    FillClockInfoFromReader(clockInfo, reader)
                                    clockInfos.Add(clockInfo)
                                Loop
                            End Using

                        Catch ex As Exception
                            ' A failure while reading is reported and Nothing is returned, so a
                            ' partial list is never passed back as a complete one.
                            ReportError(DatabaseResources.ReadingClockInfosFromDatabaseText, ex, silentMode, False)
                            Return Nothing
                        End Try
                    End Using
                    ' When no row matches, the result is an empty list rather than Nothing.
                    Return clockInfos
                Catch ex As Exception
                    ' This catch covers failures in building or configuring the command, which
                    ' happen before any row is read.
                    ReportError(DatabaseResources.CreatingSqlCommandToReadClockInfosFromDatabaseText, ex, silentMode)
                    Return Nothing
                End Try

            End Using

        Catch ex As Exception
            ReportError(DatabaseResources.OpeningConnectionToDatabaseToReadClockInfosText, ex, silentMode, False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Counts clocks or station rules not marked deleted, for one station or for all of them when
    ''' stationId is -1. A failure is returned as a count of 0 that carries the exception and a
    ''' message.
    ''' </summary>
    Public Async Function ReadNumberEnabledScheduledElementsAsync(scheduleElementType As ScheduleElementTypeEnum, stationId As Integer) As Task(Of IntegerResult)
        Try
            Using dbConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                If dbConnection Is Nothing Then Return Nothing
                Try
                    ' Only StationRules and Clocks have a query here, so no valid query is built
                    ' for any other element type.
                    Dim sqlText As String = ""
                    Select Case scheduleElementType
                        Case ScheduleElementTypeEnum.StationRules
                            sqlText &= "SELECT Count(RulesReference) FROM StationRules WHERE RulesReference>0 AND (ItemStatus is NULL or ItemStatus<>@NotItemStatus)"
                        Case ScheduleElementTypeEnum.Clocks
                            sqlText &= "SELECT Count(ClockReference) FROM Clocks WHERE ClockReference>0 AND (ItemStatus is NULL or ItemStatus<>@NotItemStatus)"
                    End Select
                    If stationId <> -1 Then
                        sqlText &= " AND StationId=@StationId"
                    End If
                    Using cmd As New SqlCommand(sqlText, dbConnection)
                        If stationId <> -1 Then
                            cmd.Parameters.AddWithValue("@Stationid", stationId)
                        End If
                        ' Unlike ReadClockInfosAsync, this count always excludes deleted items.
                        cmd.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = ItemStatusFlags.Deleted
                        Try
                            ' Count returns a single integer, and CInt converts the boxed scalar
                            ' to it.
                            Dim count As Integer = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
                            Return New IntegerResult(count)
                        Catch ex As Exception
                            ' Errors are reported in silent mode, and the returned 0 carries the
                            ' exception, so callers must check the result before treating 0 as a
                            ' real count.
                            Dim failMessage = ReportError($"reading the number of {scheduleElementType} items in the database", ex, True, False)
                            Return New IntegerResult(0, ex) With {.FailMessage = failMessage}
                        End Try
                    End Using
                Catch ex As Exception
                    Dim failMessage = ReportError($"creating a SQL command to read the number of {scheduleElementType} items from the database", ex, True)
                    Return New IntegerResult(0, ex) With {.FailMessage = failMessage}
                End Try
            End Using
        Catch ex As Exception
            Dim failMessage = ReportError($"opening a connection to the database to read the number of {scheduleElementType} items", ex, True, False)
            Return New IntegerResult(0, ex) With {.FailMessage = failMessage}
        End Try
    End Function

    ''' <summary>
    ''' Undeletes one schedule element, chosen by type and reference, by reading it, stripping the
    ''' deleted marker from its name, clearing the Deleted status bit and writing it back.
    ''' </summary>
    Public Async Function RestoreScheduleElementAsync(stationId As Integer, elementType As ScheduleElementTypeEnum, elementReference As Integer) As Task(Of BooleanResult)
        EnterMethod2(DebugMode.Database, $"{NameOf(stationId)}: {stationId}, {NameOf(elementType)}: {elementType}, {NameOf(elementReference)} {elementReference}")
        If _MyriadDatabase Is Nothing Then
            ExitMethod2(DebugMode.Database, "No database object")
            Return New BooleanResult(False, DatabaseResources.NoDatabaseObjectText)
        End If
        Select Case elementType
            Case ScheduleElementTypeEnum.Clocks, ScheduleElementTypeEnum.ClocksWithRules
                ' The clock is read with the station's attributes id, which is looked up from
                ' stationId.
                Dim clock = Await _MyriadDatabase.ScheduleStorage.ReadClockAsync(elementReference, Nothing, _MyriadDatabase.GetStationAttributesId(stationId), False, False)
                If clock Is Nothing Then
                    ExitMethod2(DebugMode.Database, "Clock not found")
                    Return New BooleanResult(False) With {.FailMessage = DatabaseResources.ClockCouldNotBeFoundText}
                End If
                ' The name is only rewritten when the marker appears, compared without regard to
                ' case, so names that were never marked are left as they are.
                If clock.ClockName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                    clock.ClockName = ParseLine(clock.ClockName, 0, "(Deleted", 0, True, True)
                End If
                ' And Not clears only the Deleted bit; any other status flags the clock had stay
                ' set.
                clock.ItemStatus = clock.ItemStatus And Not ItemStatusFlags.Deleted
                ' The clock and station rules are written by synchronous methods, while the
                ' assignment set below is written by an awaited one. Each write's result is
                ' returned to the caller unchanged.
                Dim result = WriteClock(clock, WriteFlags.None)
                ExitMethod2(DebugMode.Database, $"{result}")
                Return result
            Case ScheduleElementTypeEnum.ClockAssignmentSets
                ' Assignment sets are read by reference and stationId directly, not through the
                ' station attributes id.
                Dim clockAssignmentSet = Await _MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(elementReference, stationId, False)
                If clockAssignmentSet Is Nothing Then
                    ExitMethod2(DebugMode.Database, "Clock Assignment Set not found")
                    Return New BooleanResult(False) With {.FailMessage = DatabaseResources.ClockAssignmentSetCouldNotBeFoundText}
                End If
                If clockAssignmentSet.SetName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                    clockAssignmentSet.SetName = ParseLine(clockAssignmentSet.SetName, 0, "(Deleted", 0, True, True)
                End If
                ' As with clocks, only the Deleted bit is cleared.
                clockAssignmentSet.ItemStatus = clockAssignmentSet.ItemStatus And Not ItemStatusFlags.Deleted
                Dim result = Await WriteClockAssignmentSetAsync(clockAssignmentSet, WriteFlags.None)
                ExitMethod2(DebugMode.Database, $"{result}")
                Return result
            Case ScheduleElementTypeEnum.StationRules
                ' Station rules are looked up by reference alone, so stationId has no effect on
                ' this branch.
                Dim rules = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesAsync(elementReference, False)
                If rules Is Nothing Then
                    ExitMethod2(DebugMode.Database, "Rules not found")
                    Return New BooleanResult(False) With {.FailMessage = RuleResources.StationRulesCouldNotBeFoundText}
                End If
                If rules.RulesName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                    rules.RulesName = ParseLine(rules.RulesName, 0, "(Deleted", 0, True, True)
                End If
                rules.ItemStatus = rules.ItemStatus And Not ItemStatusFlags.Deleted
                Dim result = WriteStationRules(rules, WriteFlags.None)
                ExitMethod2(DebugMode.Database, $"{result}")
                Return result
            Case Else
                ExitMethod2(DebugMode.Database, "Invalid ElementType")
                ' A type that has no restore branch gives a failed result whose message names that
                ' type.
                Return New BooleanResult() With {.FailMessage = String.Format(DatabaseResources.ValueIsNotRecognisedScheduleElementTypeText, elementType)}
        End Select
    End Function

End Class
End Namespace
