' Adds station-rules storage to the partial Storage class: reading a station's rule sets, choosing
' one as the station default, and removing one. Each method returns early when no database object
' is set, opens its own connection, and catches errors through ReportError instead of letting them
' propagate. Delete chooses between renaming and flagging the row with status 32768 when
' replication information is stored, and hard-deleting it otherwise. The read method's filter
' hides rows carrying that same status. After a delete that touched rows, the method detaches
' Clocks, removes matching ScheduleRules rows and logs to station history. The
' ScheduleElementChanged event is raised once the delete's Try block is entered.
Imports System.ComponentModel
Imports System.ServiceModel.Security
Imports Azure.Messaging
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6.___BRDebug
Imports GaldeLio.MyriadDatabaseCore6.DatabaseSyncronizationCore6
Imports GaldeLio.MyriadDatabaseCore6.DatabaseSyncronizationCore6.SyncApp
Imports GaldeLio.MyriadDatabaseCore6.Pool
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.ScheduleHelpers
Imports GaldeLio.MyriadDatabaseCore6.Schedule.ScheduleRenderCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports System.Runtime.Caching
Imports System.Security.Cryptography
Imports System.Web.Http.Results
Imports System.Windows.Forms
Imports ___BRDebug = GaldeLio.Common6.___BRDebug


Namespace Schedule

    Partial Public Class Storage
        Implements INotifyPropertyChanged


#Region "Station Rules"

        ''' <summary>
        ''' Returns the station's rule sets sorted by RulesName, or an empty list when none match.
        ''' It returns Nothing when there is no database object or when connecting or querying
        ''' fails. Rows that FillStationRulesFromReader rejects are skipped rather than failing the
        ''' whole read.
        ''' </summary>
        Public Async Function ReadStationRulesInformationAsync(stationId As Integer, includeDeleted As Boolean, silentMode As Boolean) As Task(Of List(Of StationRulesInformation))
            If _MyriadDatabase Is Nothing Then
                Return Nothing
            End If

            Try
                Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                    Dim cmdText = "SELECT RulesReference,StationId,RulesName,IsDefault,Guid,ItemStatus,LastModifiedDateUtc FROM StationRules WHERE StationId=@stationId"
                    ' The explicit "is NULL" test is needed because "ItemStatus<>@NotItemStatus"
                    ' is unknown for NULL in SQL, which would drop rows that never had a status
                    ' set.
                    If Not includeDeleted Then cmdText += " AND (ItemStatus is NULL or ItemStatus<>@NotItemStatus)"
                    cmdText += " Order by RulesName"

                    Using commandSchedules As New SqlCommand(cmdText, connection)
                        commandSchedules.Parameters.AddWithValue("@stationid", stationId)
                        ' 32768 is the ItemStatus that DeleteStationRulesAsync writes for
                        ' soft-deleted rows, so excluding it hides those rows. The parameter is
                        ' only added when the clause above was appended.
                        If (Not includeDeleted) Then commandSchedules.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768

                        Dim rulesInformationList As New List(Of StationRulesInformation)()

                        Try

                            ' The Using block disposes the reader even if ReadAsync or the fill
                            ' step throws part way through.
                            Dim readerSchedules As SqlDataReader = Await ExecuteReaderRetryAsync(commandSchedules, 5, 250)
                            Using (readerSchedules)
                                While Await readerSchedules.ReadAsync()
                                    Dim rulesInformation = New StationRulesInformation

                                    If FillStationRulesFromReader(rulesInformation, readerSchedules) Then
                                        rulesInformationList.Add(rulesInformation)
                                    End If
                                End While

                            End Using

                            ' Returning inside the nested Using blocks still disposes the command
                            ' and connection.
                            Return rulesInformationList

                        Catch ex As Exception
                            ' A query failure is reported with the station id and then falls
                            ' through to the final Return Nothing, as does a connection failure
                            ' caught below.
                            ReportError(String.Format(RuleResources.ReadingAllStationRuleInformationForStationText, stationId), ex, silentMode)
                        End Try
                    End Using

                End Using
            Catch ex As Exception
                ReportError(RuleResources.GettingAnAsynchronousConnectionToDatabaseToReadAllStationRuleInformationForStationText, ex, silentMode)
            End Try

            Return Nothing
        End Function




        ''' <summary>
        ''' One UPDATE sets IsDefault to 1 on the chosen row and 0 on every other row of the
        ''' station, leaving at most one default. With rule sets 5, 7 and 9 and rulesReference 7,
        ''' three rows change and only 7 becomes default. With rulesReference 99, all three become 0
        ''' and the count is still 3.
        ''' </summary>
        Public Async Function SetStationRulesAsDefaultAsync(stationId As Integer, rulesReference As Integer, silentMode As Boolean) As Task(Of Boolean)
            '  this is the function that runs when the user wants to make the current station rules the default. 
            EnterMethod2(DebugMode.Normal, $"StationId: {stationId}, rulesReference: {rulesReference}")
            If _MyriadDatabase Is Nothing Then
                ExitMethod2(DebugMode.Normal, "No database object")
                Return False
            End If

            Try

                ' Uses the synchronous connection call inside this async method.
                Using connection = _MyriadDatabase.GetNewDbConnection(False)
                    Dim cmdText = "UPDATE [StationRules]
SET [IsDefault] = IIF([StationRules].[RulesReference]=@RulesReference,1,0) 
WHERE StationId=@StationId"

                    Append($"Trying to Set default StationRules for station {stationId} to {rulesReference}", 5)
                    Using command As New SqlCommand(cmdText, connection)
                        With command.Parameters
                            .Add("@RulesReference", SqlDbType.Int).Value = rulesReference
                            .Add("@StationId", SqlDbType.Int).Value = stationId

                        End With
                        Try

                            Dim result = Await command.ExecuteNonQueryAsync()

                            ' The row count covers every rules row of the station, not only the
                            ' one made default, so any station with rules gives True.
                            Return result > 0
                        Catch ex As Exception
                            ReportError(String.Format(RuleResources.SettingNewDefaultStationrulesForStation0Text, stationId), ex, silentMode)
                            ExitMethod2(DebugMode.Normal, "Failed to write (with exception)")
                            Return False
                        End Try
                    End Using

                End Using

            Catch ex As Exception
                ReportError(String.Format(RuleResources.GettingConnectionToDatabaseToSetNewDefaultStationrulesForStation0Text, stationId), ex, silentMode)
                ExitMethod2(DebugMode.Normal, "Failed to connect (with exception)")
                Return False
            End Try
        End Function

        ' New reworked delete function
        Public Async Function DeleteStationRulesAsync(stationId As Integer, rulesReference As Integer) As Task(Of BooleanResult)
            'Clocks contain a reference to a StationRule so we can not delete unless we change the reference on all Clocks first
            ' This will stop a constraint error when we delete a rule contained in one (or more) Clocks

            EnterMethod2(DebugMode.Normal, $"rulesReference: {rulesReference}")
            ' This early return comes before the Try, so no ScheduleElementChanged event is raised
            ' in this case.
            If _MyriadDatabase Is Nothing Then
                ExitMethod2(DebugMode.Normal, "No database object")
                Return New BooleanResult(False, DatabaseResources.NoDatabaseObjectText)
            End If
            Try

                Using connection = _MyriadDatabase.GetNewDbConnection(False)
                    ' New StationRules schema includes a Rules Status field, so when sync is enabled we can change the status from Deleted
                    ' to Updated and write/upload to all main servers as needed. When not deleting the whole database.
                    ' When sync is disabled we just hard delete the record and rely on IDEL cloud recovery when needed. 
                    Dim storeInstanceActionRecord = _MyriadDatabase.DatabaseSettings.Remote.StoreReplicationInformation
                    Dim cmdText As String
                    ' A soft delete appends "(Deleted <timestamp>)" to the name, sets status 32768
                    ' and updates LastModifiedDateUtc so replication can carry the change. A hard
                    ' delete clears Clock references in the same batch before the DELETE to avoid
                    ' the constraint error.
                    If storeInstanceActionRecord Then
                        ' Keeps the current record for sync across instances but with changed Name and Flagged for Deletion
                        cmdText = "UPDATE [StationRules] SET RulesName=RulesName+' (Deleted '+ convert(varchar, getdate(), 126)+')', ItemStatus=@ItemStatus,LastModifiedDateUtc=GETUTCDATE()  WHERE RulesReference=@RulesReference"
                    Else
                        ' This needs to also delete ScheduleRules when done
                        ' Clock references are cleared first in the same batch; only the DELETE row count is returned
                        cmdText = "SET NOCOUNT ON; UPDATE Clocks SET StationRulesReference=0 WHERE StationRulesReference=@RulesReference; SET NOCOUNT OFF; DELETE FROM  [StationRules] WHERE [RulesReference]=@RulesReference"
                    End If

                    Using commandDeleteRulesReference As New SqlCommand(cmdText, connection)
                        commandDeleteRulesReference.Parameters.Add("@RulesReference", SqlDbType.Int).Value = rulesReference
                        ' Only the soft-delete text uses @ItemStatus, so the parameter is added
                        ' for that branch alone.
                        If storeInstanceActionRecord Then commandDeleteRulesReference.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = 32768

                        ' Delete the rule and clocks if needed
                        Dim rowsAffected As Integer
                        Try
                            ' In hard mode NOCOUNT suppresses the Clocks update count, so this is
                            ' the DELETE count only. A rule used by 4 clocks yields 1, not 5. In
                            ' soft mode it is the count of renamed StationRules rows.
                            rowsAffected = Await DatabaseMethods.ExecuteNonQueryRetryAsync(commandDeleteRulesReference, 5, 250)

                            ' Did we do something?
                            If rowsAffected = 0 Then
                                ' Nope
                            Else
                                ' Yep
                                Try
                                    ' Clocks are detached again here in both modes. For a soft
                                    ' delete this is the only step that moves clocks off the
                                    ' deleted rule set.
                                    Using command2 As New SqlCommand("UPDATE Clocks SET StationRulesReference=0 WHERE  StationRulesReference=@RulesReference", connection)
                                        command2.Parameters.Add("@RulesReference", SqlDbType.Int).Value = rulesReference
                                        Dim rowsAffectedClocks = Await DatabaseMethods.ExecuteNonQueryRetryAsync(command2, 5, 250)
                                    End Using

                                Catch ex As Exception
                                    ' The StationRules row has already been changed at this point,
                                    ' yet the caller receives a failed result.
                                    Dim clocksResult As New BooleanResult(False, ex)
                                    clocksResult.FailMessage = ReportError("updating clocks to use the default Station Rules", ex, True)
                                    ExitMethod2(DebugMode.Normal, "")
                                    Return clocksResult
                                End Try

                                ' remove clear from ScheduleRules
                                Using commandDeleteScheduleRules As New SqlCommand("DELETE FROM ScheduleRules WHERE StationId=@stationId AND SetType=@SetType AND SetReference=@SetReference", connection)
                                    ' The ScheduleRules rows removed are those of this station
                                    ' whose set is the StationRules type with this rule reference.
                                    commandDeleteScheduleRules.Parameters.AddWithValue("@StationId", stationId)
                                    commandDeleteScheduleRules.Parameters.AddWithValue("@ItemType", 0)
                                    commandDeleteScheduleRules.Parameters.AddWithValue("@SetType", RuleSet.SetTypeEnum.StationRules)
                                    commandDeleteScheduleRules.Parameters.AddWithValue("@SetReference", rulesReference)

                                    Try
                                        ' Delete the Rule from the Schedule cache and dates

                                        commandDeleteScheduleRules.Parameters("@ItemType").Value = MyriadItemTypes.ScheduleCacheItem
                                        ' The delete runs through the synchronous retry helper
                                        ' twice. @ItemType is changed between the two runs.
                                        Call ExecuteNonQueryRetry(commandDeleteScheduleRules, 5, 10)
                                        commandDeleteScheduleRules.Parameters("@ItemType").Value = MyriadItemTypes.ScheduleItem
                                        Call ExecuteNonQueryRetry(commandDeleteScheduleRules, 5, 10)

                                    Catch ex As Exception
                                        ' A failure is reported silently, and the result is built
                                        ' from ReportError's return value together with the
                                        ' exception.
                                        Dim resultScheduleRulesDelete = ReportError(String.Format(RuleResources.DeletingStationrulesForFromDatabaseText, rulesReference), ex, True)
                                        Return New BooleanResult(resultScheduleRulesDelete, ex)
                                    End Try
                                End Using
                            End If

                            ' Zero affected rows, for example an unknown rulesReference, produces
                            ' a failed result without any exception.
                            Dim deleteResult As New BooleanResult(rowsAffected > 0)

                            ' The history entry is written for both outcomes, with status Success
                            ' or Fail taken from the result.
                            If deleteResult IsNot Nothing Then MyriadDatabase.LogStationActionToHistory(2006, 56, stationId, String.Format(RuleResources.RulesReferenceColon0Text, rulesReference), If(deleteResult.Result, DirectoryEventStatusEnum.Success, DirectoryEventStatusEnum.Fail))
                            Return deleteResult
                        Catch ex As Exception
                            Dim failureResult As New BooleanResult(False, ex)
                            ' Covers failures of the main StationRules statement, which are
                            ' reported silently with the rule reference.
                            failureResult.FailMessage = ReportError($"deleting the StationRules ({rulesReference}) from the database", ex, True)
                            ExitMethod2(DebugMode.Normal, "Failed to write (with exception)")
                            Return failureResult
                        End Try
                    End Using

                End Using

            Catch ex As Exception
                ' Covers failures to obtain the connection.
                Dim result As New BooleanResult(False, ex)
                result.FailMessage = ReportError($"getting a connection to the database to delete StationRules ({rulesReference}) from the database", ex, True)
                ExitMethod2(DebugMode.Normal, "Failed to connect (with exception)")
                Return result
            Finally
                ' Runs on every path inside the Try, including failures, so listeners are told
                ' StationRules changed even when nothing was deleted.
                RaiseEvent ScheduleElementChanged(Me, ScheduleElementTypeEnum.StationRules, 0)
            End Try 'End finally
        End Function


#End Region


    End Class
End Namespace
