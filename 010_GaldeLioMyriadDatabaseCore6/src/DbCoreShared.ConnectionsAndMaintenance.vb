' Shared database routines that replace a station's stored connection list inside one transaction,
' run index maintenance driven by fragmentation statistics, and hand advert-line copying to the
' adverts storage. The connection writer deletes every existing row for the station, inserts one
' row per supplied item, commits, and only then raises a settings-changed notification. The
' maintenance routine first buffers all index statistics, then issues rebuild and reorganise
' statements per index, and folds the outcome into one summary string. Each routine reports errors
' through ReportError and turns them into a failed result instead of throwing.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6.Interfaces
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports System.Data.SqlClient

Partial Public Class DbCoreShared

    ''' <summary>
    ''' The connection must already be open, because BeginTransaction is called on it straight away.
    ''' An empty list is valid: all existing rows for the station are deleted and nothing is
    ''' inserted, yet the commit and the change notification still happen.
    ''' </summary>
    Public Shared Async Function WriteStationConnectionsAsync(database As MyriadDatabase, cn As SqlConnection, settingsStationId As Integer, connections As IList(Of SettingsBase)) As Task(Of BooleanResult)
        ' The delete and every insert share this transaction, so a failure anywhere leaves the
        ' station's original rows in place rather than a partial list.
        Using transaction As SqlTransaction = cn.BeginTransaction()
            '- To correct a failing table lock issue, just deleting all existing
            '- entries for this station and just adding them again
            Using cmdDelete As New SqlCommand("DELETE FROM StationConnections WHERE StationId=@StationId", cn, transaction)
                cmdDelete.Parameters.AddWithValue("@StationId", settingsStationId)
                Try
                    Await cmdDelete.ExecuteNonQueryAsync()

                    Dim sql = "INSERT INTO [StationConnections]
                                                           ([StationId]
                                                           ,[ConnectionType]
                                                           ,[ConnectionNumber]
                                                           ,[ComputerAddress]
                                                           ,[ComputerPort]
                                                           ,[Description]
                                                           ,[IsEnabled]
                                                           ,[Settings])
                                                     VALUES
                                                           (@StationId
                                                           ,@ConnectionType
                                                           ,@ConnectionNumber
                                                           ,@ComputerAddress
                                                           ,@ComputerPort
                                                           ,@Description
                                                           ,@IsEnabled
                                                           ,@Settings)"
                    Using cm As New SqlCommand(sql, cn, transaction)
                        cm.Parameters.AddWithValue("@StationId", settingsStationId)

                        ' Parameters are created once with fixed SQL types and placeholder values,
                        ' then only their Value is replaced for each item, so one command is
                        ' reused for every insert.
                        cm.Parameters.Add("@ConnectionType", SqlDbType.Int).Value = ConnectionTypeEnum.Undefined
                        cm.Parameters.Add("@ConnectionNumber", SqlDbType.Int).Value = 0
                        cm.Parameters.Add("@ComputerAddress", SqlDbType.NVarChar).Value = ""
                        cm.Parameters.Add("@ComputerPort", SqlDbType.Int).Value = 0
                        cm.Parameters.Add("@Description", SqlDbType.NVarChar).Value = ""
                        cm.Parameters.Add("@IsEnabled", SqlDbType.Bit).Value = False
                        cm.Parameters.Add("@Settings", SqlDbType.NVarChar).Value = ""

                        For Each item As SettingsBase In connections
                            ' A failing item rolls back the whole transaction, including the
                            ' delete, and returns at once, so the outer catch is not reached for
                            ' insert errors.
                            Try
                                cm.Parameters("@ConnectionType").Value = item.ConnectionType
                                cm.Parameters("@ConnectionNumber").Value = item.ConnectionNumber
                                cm.Parameters("@ComputerAddress").Value = item.ComputerAddress
                                cm.Parameters("@ComputerPort").Value = item.ComputerPort
                                cm.Parameters("@Description").Value = item.Description
                                cm.Parameters("@IsEnabled").Value = item.IsEnabled
                                cm.Parameters("@Settings").Value = item.GetSettingsString()
                                cm.ExecuteNonQuery()
                            Catch ex As Exception
                                transaction.Rollback()
                                Dim err = ReportError($"writing the connection to the Station Settings {item.Summary}", ex, True)
                                Return New BooleanResult(ex) With {.FailMessage = err}
                            End Try
                        Next
                    End Using

                    ' The commit happens only after every item has been inserted without error.
                    transaction.Commit()

                    ' Listeners are notified only after a successful commit, and they receive the
                    ' station id.
                    database.TriggerSettingsChanged(New MyriadDatabase.StationConnectionsChanged(settingsStationId))
                    Return BooleanResult.TrueResult()
                Catch ex As Exception
                    ' This catch covers failures of the delete and of the commit, since insert
                    ' failures have already returned.
                    Dim err = ReportError("clearing any existing Connections ready to save any new ones", ex, True)
                    transaction.Rollback()
                    Return New BooleanResult(ex) With {.FailMessage = err}
                End Try

            End Using
        End Using
    End Function



    ''' <summary>
    ''' A threshold left as Nothing switches that kind of maintenance off completely. The result is
    ''' always a success carrying a readable summary once the statistics have been read. Only a
    ''' failure to read them gives a failed result.
    ''' </summary>
    Public Shared Async Function RunDatabaseMaintenanceOnConnectionAsync(cn As SqlConnection, minPageCount As Integer?, rebuildThresholdPercentage As Integer?, reorganiseThresholdPercentage As Integer?) As Task(Of StringResult)
        ' When minPageCount is set, it is added to the join as a strict page_count greater-than
        ' test, so with 1000 an index of exactly 1000 pages is left out. Rows come back most
        ' fragmented first.
        Dim sqlStats = "SELECT dbtables.[name] as 'TableName', dbindexes.[name] as 'IndexName',indexstats.avg_fragmentation_in_percent as 'Fragmentation',indexstats.page_count as 'PageCount'
FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL, NULL, NULL) AS indexstats
INNER JOIN sys.tables dbtables on dbtables.[object_id] = indexstats.[object_id]
INNER JOIN sys.schemas dbschemas on dbtables.[schema_id] = dbschemas.[schema_id]
INNER JOIN sys.indexes AS dbindexes ON dbindexes.[object_id] = indexstats.[object_id]
AND indexstats.index_id = dbindexes.index_id " & If(minPageCount.HasValue, " AND indexstats.page_count>" & ModGeneral.ToInvariantString(minPageCount.Value) & " ", "") & "
WHERE indexstats.database_id = DB_ID()  
ORDER BY indexstats.avg_fragmentation_in_percent desc"

        ' All statistics are read into this list before any ALTER runs, so the reader is closed
        ' before other commands use the same connection.
        Dim tables As New List(Of (tableName As String, indexName As String, fragmentation As Double, pagecount As Integer))()

        Using cm As New SqlCommand(sqlStats, cn)
            cm.CommandTimeout = DbCoreMethods.GetSqlScriptTimeoutSeconds(False)

            Try
                Using rs = Await cm.ExecuteReaderRetryAsync(5, 250)
                    While Await rs.ReadAsync()
                        Dim table = rs.SafeItem("TableName", "")
                        Dim index = rs.SafeItem("IndexName", "")
                        Dim frag = rs.SafeItem("Fragmentation", 0.0)
                        ' The page count is read with a Double default and converted with CInt,
                        ' which rounds to the nearest whole number.
                        Dim pc = CInt(rs.SafeItem("PageCount", 0.0))
                        tables.Add((table, index, frag, pc))
                    End While
                End Using

            Catch ex As Exception
                ReportError("reading the statistics from the database - this may be because you do not have the correct permissions to read the information from the database", ex, True)
                Return New StringResult(Nothing, ex) With {.FailMessage = My.Resources.DatabaseResources.ReadingStatisticsFromDatabaseThisMayBeBecauseYouDoNotHavePermissionsToReadInfoFromDatabaseText}
            End Try
        End Using

        Dim noIndexNeedsDoing = ""

        Dim rebuildTally As Integer = 0
        Dim reorganiseTally As Integer = 0
        Dim rebuildDone As Integer = 0
        Dim reorganiseDone As Integer = 0
        Dim reorganiseErrors = ""

        For Each table In tables
            ' The loop variable is a copy of the tuple, so setting its fragmentation to 0 after a
            ' rebuild affects only the reorganise test below. Example with rebuild at 30 and
            ' reorganise at 10: an index at 45% is rebuilt and then skipped for reorganising if
            ' the rebuild reported a nonzero count. An index at 20% is only reorganised.
            If rebuildThresholdPercentage.HasValue AndAlso table.fragmentation >= rebuildThresholdPercentage.Value Then
                rebuildTally += 1
                ' Any ']' in the names is doubled so each name stays a single bracketed
                ' identifier.
                Dim sqlRebuild = $"ALTER INDEX [{table.indexName.Replace("]", "]]")}] ON [{table.tableName.Replace("]", "]]")}] REBUILD "

                ' ONLINE = ON is added only when AzureMethods.AzureStorage reports itself
                ' connected.
                If AzureMethods.AzureStorage.IsConnected Then
                    sqlRebuild &= "WITH (ONLINE = ON)"
                End If

                Append($"Rebuilding: '{sqlRebuild}'")

                Using cm As New SqlCommand(sqlRebuild, cn)
                    'Increase the command timeout
                    cm.CommandTimeout = DbCoreMethods.GetSqlScriptTimeoutSeconds(True)

                    Try
                        Dim doneIt = Await cm.ExecuteNonQueryRetryAsync(5, 250)

                        ' A nonzero count is taken as success. A zero count adds a failure line,
                        ' but the attempt is still counted in rebuildDone.
                        If doneIt <> 0 Then
                            table.fragmentation = 0
                        Else
                            noIndexNeedsDoing &= $"{String.Format(My.Resources.DatabaseResources.FailedToRebuildIndex0OnTable1Text, table.indexName, table.tableName)}" & vbNewLine
                        End If

                        rebuildDone += 1

                    Catch ex As Exception
                        ' A failed rebuild is reported and recorded, and the loop carries on with
                        ' the next index.
                        Dim err = ReportError($"{String.Format(My.Resources.DatabaseResources.RebuildingIndex0OnTable1Text, table.indexName, table.tableName)}", ex, True)
                        noIndexNeedsDoing &= $"{err}" & vbNewLine
                    End Try
                End Using
            End If

            If reorganiseThresholdPercentage.HasValue AndAlso table.fragmentation >= reorganiseThresholdPercentage.Value Then
                reorganiseTally += 1
                Dim sqlReorg = $"ALTER INDEX [{table.indexName.Replace("]", "]]")}] ON [{table.tableName.Replace("]", "]]")}] REORGANIZE "

                Append($"Reorganising: '{sqlReorg}'")

                Using cm As New SqlCommand(sqlReorg, cn)
                    'Increase the command timeout
                    cm.CommandTimeout = DbCoreMethods.GetSqlScriptTimeoutSeconds(True)

                    Try
                        Dim doneIt = Await cm.ExecuteNonQueryRetryAsync(5, 250)
                        If doneIt <> 0 Then
                            table.fragmentation = 0
                        Else
                            ' Reorganise failures are gathered separately from rebuild failures,
                            ' because the summary below handles the two differently.
                            reorganiseErrors &= $"{String.Format(My.Resources.DatabaseResources.FailedToReorganiseIndex0OnTable1Text, table.indexName, table.tableName)}" & vbNewLine
                        End If

                        reorganiseDone += 1

                    Catch ex As Exception
                        Dim err = ReportError($"{String.Format(My.Resources.DatabaseResources.ReorganisingIndex0OnTable1Text, table.indexName, table.tableName)}", ex, True)
                        reorganiseErrors &= $"{err}" & vbNewLine
                    End Try
                End Using
            End If
        Next

        ' Any completed rebuild replaces the gathered rebuild failure text with a count. The
        ' failure text survives only when rebuilds were due but none finished without an
        ' exception.
        If rebuildTally = 0 Then
            noIndexNeedsDoing = "No indexes needed to be rebuilt"
        ElseIf rebuildDone > 0 Then
            noIndexNeedsDoing = $"{rebuildDone} indexes were rebuilt"
        End If

        ' The comparison with "" is true for any non-empty string, so the separator is added only
        ' when a rebuild part exists.
        If noIndexNeedsDoing > "" Then noIndexNeedsDoing &= ", "
        ' Reorganise errors appear only when none finished. For example, 3 finished and 1 thrown
        ' gives just "3 indexes were reorganised".
        If reorganiseTally = 0 Then
            noIndexNeedsDoing &= $"No indexes needed to be reorganised"
        ElseIf reorganiseDone > 0 Then
            noIndexNeedsDoing &= $"{reorganiseDone} indexes were reorganised"
        Else
            noIndexNeedsDoing &= reorganiseErrors
        End If


        Return New StringResult(noIndexNeedsDoing)

    End Function

    Public Shared Async Function CopyAdvertLinesToStationAsync(database As MyriadDatabase, sourceStation As StationInfo, destStations As List(Of StationInfo), multiProgress As GaldeLio.Common6.ProgressClass, silentMode As Boolean) As Task(Of Boolean)

        Try
            ' The copy itself is done by AdvertsStorage. Any exception it raises is reported with
            ' the False flag and turned into a False return value.
            Return Await database.AdvertsStorage.CopyAdvertLinesToStationsAsync(database, sourceStation, destStations, multiProgress, silentMode)
        Catch ex As Exception
            ReportError($"{My.Resources.DatabaseResources.CopyingAdvertSchedulingInformationText}", ex, False)
            Return False
        End Try

    End Function

End Class
