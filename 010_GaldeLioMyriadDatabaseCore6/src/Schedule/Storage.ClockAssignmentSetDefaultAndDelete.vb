' Marks one clock assignment set as a station's default, and removes a set together with its items
' from the SQL database reached through _MyriadDatabase. Both methods open a new connection for
' each call, report failures through ReportError and return a failure value instead of throwing.
' Deletion runs inside a ReadCommitted transaction scope. When replication information is stored,
' the set row is soft-deleted by renaming it and changing its status; otherwise it is
' hard-deleted. Its item rows are removed only when the set statement affected rows. Listeners are
' then told through ScheduleElementChanged, whatever the outcome.
Imports System.ComponentModel
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.Progress
Imports GaldeLio.Common6.StringConversion
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources


Namespace Schedule

    Partial Public Class Storage
        Implements INotifyPropertyChanged

#Region "Save and Retrieve ClockAssignmentSet (ClockAssignments)"

        ''' <summary>
        ''' Returns True when any row of the station was updated, not only when the requested set
        ''' exists. If setReference matches no set of the station, every set of that station is
        ''' cleared to non-default and the result is still True. Example: station 3 owns sets 10 and
        ''' 11, and setReference is 11. Set 10 gets IsDefault 0 and set 11 gets 1, so the result is
        ''' 2 and the method returns True.
        ''' </summary>
        Public Async Function SetClockAssignmentSetAsDefaultAsync(stationId As Integer, setReference As Integer, silentMode As Boolean) As Task(Of Boolean)
            Call EnterMethod2(DebugMode.Database, $"StationId: {stationId}, setReference: {setReference}")
            If _MyriadDatabase Is Nothing Then
                Call ExitMethod2(DebugMode.Database, "No database object")
                Return False
            End If
            Try
                Using c As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                    ' A single UPDATE clears and sets the flag in one statement, so the station
                    ' never shows two defaults or none between separate statements.
                    Dim SqlString As String = "UPDATE [ClockAssignmentSets]
SET [IsDefault] = IIF([ClockAssignmentSets].[setReference]=@setReference,1,0) 
WHERE StationId=@StationId"
                    Call Append($"Trying to Set default ClockAssignmentSets for station {stationId} to {setReference}", DebugMode.Database, DebugIndent.None)
                    Using w As New SqlClient.SqlCommand(SqlString, c)
                        w.Parameters.Add("@setReference", SqlDbType.Int).Value = setReference
                        w.Parameters.Add("@StationId", SqlDbType.Int).Value = stationId
                        Try
                            Dim result As Integer = Await w.ExecuteNonQueryAsync
                            Return result > 0
                        Catch ex As Exception
                            ' silentMode is passed only to ReportError, so it controls how the
                            ' failure is reported, not whether it is.
                            Call ReportError(String.Format(My.Resources.DatabaseResources.SettingNewDefaultClockassignmentsetsForStation0Text, stationId), ex, silentMode, False)
                            Call ExitMethod2(DebugMode.Database, "Failed to write (with exception)")
                            Return False
                        End Try
                    End Using
                End Using
            Catch ex As Exception
                Call ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToSetNewDefaultClockAssignmentSetsForStation0Text, stationId), ex, silentMode, False)
                Call ExitMethod2(DebugMode.Database, "Failed to connect (with exception)")
                Return False
            End Try
        End Function
        ''' <summary>
        ''' stationId is used only for the history log entry; the SQL selects rows by SetReference
        ''' alone.
        ''' </summary>
        Public Async Function DeleteClockAssignmentSetAsync(stationId As Integer, setReference As Integer) As Task(Of BooleanResult)
            Call EnterMethod2(DebugMode.Database, $"setReference: {setReference}")
            If _MyriadDatabase Is Nothing Then
                Call ExitMethod2(DebugMode.Database, "No database object")
                Return New BooleanResult(False, My.Resources.DatabaseResources.NoDatabaseObjectText)
            End If
            Try
                Using ts As TransactionScope = CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted)
                    Using c As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                        Dim sqlstring As String
                        ' In replicating mode the row is kept so the change can travel. The name
                        ' gets " (Deleted " plus the server time in style 126 (ISO 8601) and ")",
                        ' and LastModifiedDateUtc is refreshed.
                        Dim replicating As Boolean = _MyriadDatabase.DatabaseSettings.Remote.StoreReplicationInformation
                        If replicating Then
                            sqlstring = "UPDATE [ClockAssignmentSets] SET SetName=SetName+' (Deleted '+ convert(varchar, getdate(), 126)+')', ItemStatus=@ItemStatus,LastModifiedDateUtc=GETUTCDATE()  WHERE SetReference=@SetReference"
                        Else
                            sqlstring = "DELETE FROM  [ClockAssignmentSets] WHERE [SetReference]=@SetReference"
                        End If
                        Using w As New SqlClient.SqlCommand(sqlstring, c)
                            w.Parameters.Add("@SetReference", SqlDbType.Int).Value = setReference
                            ' @ItemStatus is bound only when the UPDATE text refers to it.
                            If replicating Then
                                w.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = 32768
                            End If
                            Try
                                Dim i As Integer = Await ExecuteNonQueryRetryAsync(w, 5, 250)
                                ' The integer row count converts to Boolean, so any non-zero count
                                ' deletes the items. Items are hard-deleted even in replicating
                                ' mode.
                                If i Then
                                    sqlstring = "DELETE FROM [ClockAssignmentSetItems] WHERE SetReference=@SetReference"
                                    Using s As New SqlClient.SqlCommand(sqlstring, c)
                                        s.Parameters.Add("@SetReference", SqlDbType.Int).Value = setReference
                                        Try
                                            ' If this throws, the method returns before
                                            ' ts.Complete, so the scope does not commit the change
                                            ' to the set row.
                                            ExecuteNonQueryRetry(s, 5, 10)
                                        Catch ex As Exception
                                            Dim FailMessage As String = ReportError(String.Format(My.Resources.DatabaseResources.DeletingClockAssignmentSetsItems0FromDatabaseText, setReference), ex, True, False)
                                            Return New BooleanResult(ex) With {.FailMessage = FailMessage}
                                        End Try
                                    End Using
                                End If
                                ' The scope is completed and disposed here, before the history
                                ' entry is written, so logging happens after the commit.
                                ts.Complete()
                                ts.Dispose()
                                ' The event status is 1 when the set statement affected rows and 0
                                ' otherwise, cast to DirectoryEventStatusEnum.
                                MyriadDatabase.LogStationActionToHistory(SecurityLogging.AppAreaIdsEnum.SchedulingClockAssignmentEdit, LoggingActionType.Deleted, stationId, String.Format(My.Resources.DatabaseResources.SetReferenceColon0Text, setReference), CType(If(i > 0, 1, 0), DirectoryEventStatusEnum))
                                Return New BooleanResult(i > 0)
                            Catch ex As Exception
                                Dim br As New BooleanResult(False, ex) With {.FailMessage = ReportError($"deleting the ClockAssignmentSets ({setReference}) from the database", ex, True, False)}
                                Call ExitMethod2(DebugMode.Database, "Failed to write (with exception)")
                                Return br
                            End Try
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Dim br As New BooleanResult(False, ex) With {.FailMessage = ReportError($"getting a connection to the database to delete ClockAssignmentSets ({setReference}) from the database", ex, True, False)}
                Call ExitMethod2(DebugMode.Database, "Failed to connect (with exception)")
                Return br
            Finally
                ' Finally runs on every return path, including success and both failures, so
                ' listeners refresh their clock assignment sets each time.
                RaiseEvent ScheduleElementChanged(Me, ScheduleElementTypeEnum.ClockAssignmentSets, 0)
            End Try
        End Function
#End Region

    End Class
End Namespace
