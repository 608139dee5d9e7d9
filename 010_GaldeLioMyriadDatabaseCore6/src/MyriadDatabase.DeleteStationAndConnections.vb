' Deletes a station with everything that belongs to it, and reads, writes and deletes the rows in
' [DatabaseConnections]. DeleteStationAsync turns off the recording of replication information for
' its whole run. It then removes the station's data in a fixed order: schedule data (only for
' stations without a parent), per-station table rows, connections, OCP outputs, log tables,
' per-station stored procedures and the enabler code, then the Stations row, and finally it
' refills the station list. Most failing steps return a BooleanResult with a message and skip
' everything after them. The three DatabaseConnections methods each open their own connection and
' key rows by connection type plus connection number, so a write replaces the row a read with the
' same type would return.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports GaldeLio.Common6
Imports GaldeLio.Common6.EventsEnum
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6.Action
Imports GaldeLio.MyriadDatabaseCore6.Callsigns
Imports GaldeLio.MyriadDatabaseCore6.Clocks.Processing
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.MediaDeck
Imports GaldeLio.MyriadDatabaseCore6.Media.MediaMetaData
Imports GaldeLio.MyriadDatabaseCore6.Media.MultiArtistHelpers
Imports GaldeLio.MyriadDatabaseCore6.Myriad
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.MCEGaps
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadDatabaseCore6.ScheduleV6.ScheduleExecutor
Imports GaldeLio.MyriadDatabaseCore6.SDK
Imports GaldeLio.MyriadDatabaseCore6.Stations.Connections
Imports GaldeLio.MyriadDatabaseCore6.Stations.Identification
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadDatabaseCore6.Utility.CSVProcessing
Imports GaldeLio.MyriadDatabaseCore6.Validation

Partial Public Class MyriadDatabase
  Inherits MyriadDatabaseBase

  ''' <summary>
  ''' Returns TrueResult only after the Stations row itself is deleted. The commands below are run
  ''' without a transaction, so a failure partway leaves the deletions already done in place, and
  ''' the station row survives.
  ''' </summary>
  Public Async Function DeleteStationAsync(stationId As Integer) As Task(Of BooleanResult)
    ___BRDebug.EnterMethod2(DebugMode.Enter_and_Exit, $"StationId:{stationId}", "DeleteStationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 4734)
    ' Zero and negative ids are both rejected before any database work, although the message only
    ' names Station 0.
    If stationId <= 0 Then
      Return New BooleanResult With {.FailMessage = ___BRDebug.ExitMethod2(DebugMode.Enter_and_Exit, "You cannot delete Station 0", "DeleteStationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 4737)}
    End If
    ' The station info serves as an existence check and supplies HasParentStation, which decides
    ' whether the schedule data is removed.
    Dim stationInfo = Await ReadStationInfoAsync(stationId, True)
    If stationInfo Is Nothing Then
      Return New BooleanResult With {
        .FailMessage = ___BRDebug.ExitMethod2(DebugMode.Enter_and_Exit,
                                              String.Format(My.Resources.DatabaseResources.Station0CouldNotBeFoundInDatabaseText, stationId),
                                              "DeleteStationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 4771)
      }
    End If

    ' The caller's setting is saved so the Finally block can restore it on every exit path,
    ' including the early returns inside the Using blocks.
    Dim storeReplicationInformation = DatabaseSettings.Remote.StoreReplicationInformation
    Try
      'first disable replication
      DatabaseSettings.Remote.StoreReplicationInformation = False
      ' This one connection is used by the raw SQL deletes, the table and procedure drops and the
      ' final Stations delete.
      Using connection = Await GetNewDbConnectionAsync(False)

        ' A station with a parent station skips all schedule data (scheduling, attributes, advert
        ' lines, clocks, assignment sets and station rules) and goes straight to the tables below.
        If Not stationInfo.HasParentStation Then
          'remove from schedule tables
          For Each DeleteTableName In {"MediaScheduling",
                                            "MediaAttributes",
                                            "AdvertLines"}

            Dim returnedValue As Integer
            ___BRDebug.Append($"Removing rows from '{DeleteTableName}'", DebugMode.Enter_and_Exit, DebugIndent.None)
            ' The table name comes from the fixed list above and the id is a parameter. A table
            ' with no rows for the station affects 0 rows, and that is not treated as a failure.
            Using com = New SqlCommand($"DELETE FROM {DeleteTableName} WHERE StationId=@StationId", connection)
              com.Parameters.AddWithValue("@StationId", stationId)
              Try
                returnedValue = Await com.ExecuteNonQueryAsync
                ___BRDebug.Append($"Removed {returnedValue} from '{DeleteTableName}'", DebugMode.Enter_and_Exit, DebugIndent.None)
              Catch ex As Exception
                Dim FailMessage = String.Format(My.Resources.DatabaseResources.FailedToRemove0ItemsFromDatabaseText, DeleteTableName)
                ___BRDebug.Append(FailMessage, DebugMode.Enter_and_Exit, DebugIndent.None)
                ' The first table that throws ends the whole delete, and the tables later in the
                ' list are left untouched.
                Return New BooleanResult(ex) With {.FailMessage = FailMessage}
              End Try
            End Using
          Next

          'remove clocks
          Dim clocks = Await ScheduleStorage.ReadClockInfosAsync(stationId, True, True)
          ' A Nothing clock list is treated as having no clocks to remove, not as a failure.
          If clocks IsNot Nothing Then
            For Each Clock In clocks
              ' DeleteClockAsync reports only True or False, so the failure message carries just
              ' the clock name, with no reason.
              Dim clockDeleted As Boolean = Await ScheduleStorage.DeleteClockAsync(stationId, Clock.ClockReference, True)
              If Not clockDeleted Then
                Dim failMessage As String = String.Format(My.Resources.DatabaseResources.FailedToDeleteClock0FromDatabaseText, Clock.ClockName)
                ___BRDebug.Append(failMessage, DebugMode.Enter_and_Exit, DebugIndent.None)
                Return New BooleanResult With {.FailMessage = failMessage}
              End If
            Next
          End If

          'remove clock assignment sets
          Dim sets = Await ScheduleStorage.ReadClockAssignmentSetInfosAsync(stationId, True, True)
          If sets IsNot Nothing Then
            For Each Item In sets
              Dim result = Await ScheduleStorage.DeleteClockAssignmentSetAsync(stationId, Item.SetReference)
              ' The null-conditional access lets the message be built even when no result object
              ' came back.
              If Not CommonMethods.IsSuccess(result) Then
                Dim FailMessage = String.Format(My.Resources.DatabaseResources.FailedToDeleteClockAssignmentSet0FromDatabaseText,
                                                Item.SetName,
                                                result?.FailOrExceptionMessage)
                ___BRDebug.Append(FailMessage, DebugMode.Enter_and_Exit, DebugIndent.None)

                Return New BooleanResult With {.FailMessage = FailMessage}
              End If
            Next
          End If

          'Station Rules
          Dim StationRules = Await ScheduleStorage.ReadScheduleElementsAsync(ScheduleElementTypeEnum.StationRules, stationId, True, Nothing, True)
          If StationRules IsNot Nothing Then
            For Each SR In StationRules
              ___BRDebug.Append($"Deleting Station Rules '{SR.ElementName}'", DebugMode.Enter_and_Exit, DebugIndent.None)

              ' Each rules element is deleted by its reference, and the first failure stops the
              ' loop and the whole station delete.
              Dim result = Await ScheduleStorage.DeleteStationRulesAsync(stationId, SR.ElementReference)
              If Not CommonMethods.IsSuccess(result) Then
                Return New BooleanResult With
                    {.FailMessage = String.Format(My.Resources.RuleResources.FailedToDeleteStationRule0FromDatabaseText,
                                                  SR.ElementName,
                                                  result?.FailOrExceptionMessage)}
              End If
            Next
          End If
        End If

        ' These tables are cleared for every station, child stations included, and they are
        ' cleared in this order.
        For Each DeleteTableName In {"MediaDeck",
                                     "MediaDeckShifts",
                                     "StationAttributes",
                                     "ScheduledRejectedItems",
                                     "AdvertBreaks",
                                     "SplitGroups",
                                     "MyriadTasks",
                                     "ScheduleRules",
                                     "StationSettings"}

          Dim returnedValue As Integer
          ___BRDebug.Append($"Removing rows from '{DeleteTableName}'", DebugMode.Enter_and_Exit, DebugIndent.None)
          Using com = New SqlCommand($"DELETE FROM {DeleteTableName} WHERE StationId=@StationId", connection)
            com.Parameters.AddWithValue("@StationId", stationId)
            Try
              returnedValue = Await com.ExecuteNonQueryAsync
              ___BRDebug.Append($"Removed {returnedValue} from '{DeleteTableName}'", DebugMode.Enter_and_Exit, DebugIndent.None)
            Catch ex As Exception
              Dim FailMessage = String.Format(My.Resources.DatabaseResources.FailedToRemove0ItemsFromDatabaseText, DeleteTableName)
              ___BRDebug.Append(FailMessage, DebugMode.Enter_and_Exit, DebugIndent.None)
              Return New BooleanResult(ex) With {.FailMessage = FailMessage}
            End Try
          End Using
        Next

        'remove the rows from station's connections
        Dim connectionsResult = Await DbCoreShared.WriteStationConnectionsAsync(Me, stationId, New List(Of SettingsBase))

        ' Writing an empty list as the station's connections is how its connection rows are
        ' removed.
        If Not CommonMethods.IsSuccess(connectionsResult) Then
          Return New BooleanResult With
              {.FailMessage = String.Format(My.Resources.DatabaseResources.FailedToDeleteStationConnections0Text,
                                            connectionsResult?.FailOrExceptionMessage)}
        End If

        ' If reading the outputs fails or returns no list, the outputs step is skipped rather than
        ' treated as a failure.
        Dim OCPOutputsResult = Await OcpStorage.ReadOutputInfosAsync(stationId)
        If OCPOutputsResult?.Result IsNot Nothing Then
          For Each OCPo In OCPOutputsResult.Result
            Try
              ' Only an exception from DeleteOutputAsync stops the delete. The failure message
              ' comes from ReportError.
              Await OcpStorage.DeleteOutputAsync(OCPo.Reference)
            Catch ex As Exception
              Dim FailMessage = ___BRDebug.ReportError($"deleting OCP Output {OCPo.Summary}", ex, True, False)
              ___BRDebug.Append(FailMessage, DebugMode.Enter_and_Exit, DebugIndent.None)
              Return New BooleanResult With {.FailMessage = FailMessage}
            End Try
          Next
        End If

        'drop log tables
        Dim LogName = MyriadLog.GetLogTableName(stationId)
        ' Both log table names are derived from the station id, and LogName is also used below to
        ' build the procedure names.
        Dim LogNotes = MyriadLog.GetLogNotesTableName(stationId)
        Dim tables = {LogName, LogNotes}
        For Each TableName In tables
          ' In Visual Basic, a string compared with "" in this way is true only for a non-empty
          ' value (Nothing compares as empty), so a blank name is never dropped.
          If TableName > "" Then
            ' IF EXISTS lets a table that is already gone succeed, and the brackets quote the
            ' derived name.
            Dim result = Await DatabaseMethods.ExecuteSqlScriptAsync(connection, $"DROP TABLE IF EXISTS [{TableName}]", 30)
            If Not CommonMethods.IsSuccess(result) Then
              Return New BooleanResult With {.FailMessage = String.Format(My.Resources.DatabaseResources.FailedToDelete01Text,
                                                                          TableName,
                                                                          result?.FailOrExceptionMessage)}
            End If
          End If
        Next


        'drop all of the stored procedures


        Dim SprocNames = GetPerStationStoredProcedureNames()

        For Each SprocName In SprocNames
          ' Every "Log" in a procedure name is replaced by the station's log table name. For
          ' example, with LogName "X", "Log_Insert" becomes "X_Insert". Names without "Log" are
          ' dropped as they are.
          SprocName = SprocName.Replace("Log", LogName)
          ' IF EXISTS makes a missing procedure a success, so deleting a station again does not
          ' fail at this step.
          Dim result = Await DatabaseMethods.ExecuteSqlScriptAsync(connection, $"DROP PROCEDURE IF EXISTS [{SprocName}]", 30)
          If Not CommonMethods.IsSuccess(result) Then
            Return New BooleanResult With {.FailMessage = $"Failed to delete Stored Procedure {SprocName} {result?.FailOrExceptionMessage}"}
          End If
        Next

        'Remove enabler code
        Using enabler As New Stations.StationEnablerCodeManager(Me, stationId)
          ' Only when this call returns True are the license uninstalled and the cached enabler
          ' code removed.
          Dim removed = Await enabler.GetEnablerCodeAsync(False, True)
          If removed Then
            Try
              ' If UninstallLicense throws, RemoveStationEnablerCodeFromCache is skipped, and the
              ' exception is swallowed below either way.
              enabler._AuthLicenseProvider.UninstallLicense()
              RemoveStationEnablerCodeFromCache(stationId)
            Catch ex As Exception
              'uninstal license failure to remove is not a failure at this point
            End Try
          End If
        End Using

        'remove the trailing config data
        Try
          ' The Stations row is deleted last, after all of its dependent data.
          Using _Com As New SqlCommand("DELETE FROM Stations WHERE StationId=@StationId", connection)
            _Com.Parameters.AddWithValue("@StationId", stationId)
            Dim returnedValue = Await _Com.ExecuteNonQueryAsync
            ' Comparing an Integer with Nothing tests for 0, so a delete that matched no row is
            ' reported as a failure even though every earlier step has already run.
            If returnedValue = Nothing Then
              Dim failMessage = My.Resources.DatabaseResources.FailedToDeleteStationFromDatabaseText
              ___BRDebug.Append(failMessage, DebugMode.Enter_and_Exit, DebugIndent.None)
              Return New BooleanResult With {.FailMessage = failMessage}
            End If
          End Using
        Catch ex As Exception
          Dim failOrExceptionMessage = ___BRDebug.ReportError("deleting the Station information from the database", ex, True, False)
          ' This path returns a message from ReportError together with the exception, and does not
          ' log it through Append.
          Return New BooleanResult(failOrExceptionMessage, ex)
        End Try

      End Using
      ' The station list is refilled only on the success path, after the connection is disposed.
      FillStations(True)

      Return BooleanResult.TrueResult

    Catch ex As Exception
      ' This catches exceptions that the inner handlers do not cover, for example from opening the
      ' connection or from reading clocks, assignment sets or rules.
      Return New BooleanResult(ex) With
      {.FailMessage = My.Resources.DatabaseResources.FailedToDeleteStationFromDatabaseText}
    Finally
      ' The Finally block runs for every return above, so the replication setting is always put
      ' back to the value saved before the Try.
      DatabaseSettings.Remote.StoreReplicationInformation = storeReplicationInformation
      ___BRDebug.ExitMethod2(DebugMode.Enter_and_Exit, "", "DeleteStationAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 5037)
    End Try
  End Function

  ''' <summary>
  ''' The database's own connections of one type (remote databases and the like), from
  ''' [DatabaseConnections], each made from its stored settings. isActive filters on IsEnabled;
  ''' Nothing reads all.
  ''' </summary>
  Public Async Function ReadDatabaseConnectionsAsync(Of T As {SettingsBase, New})(connectionType As MyriadCore6.Connections.ConnectionTypeEnum, isActive As Boolean?) As Task(Of ObjectResult(Of List(Of T)))
    Try
      Using cn = Await GetNewDbConnectionAsync(False)
        ' The IsEnabled filter is appended only when isActive has a value. The rows are always
        ' ordered by ConnectionNumber.
        Dim sql = "SELECT [ConnectionNumber],[ComputerAddress],[ComputerPort],[Description],[IsEnabled],[Settings] FROM [DatabaseConnections] WHERE [ConnectionType]=@ConnectionType" &
                  If(isActive.HasValue, " AND [IsEnabled]=@IsEnabled", "") & " ORDER BY [ConnectionNumber]"
        Using cm As New SqlCommand(sql, cn)
          cm.Parameters.Add("@ConnectionType", SqlDbType.Int).Value = CInt(connectionType)
          ' The @IsEnabled parameter is added only when the SQL text contains it, which keeps the
          ' command text and its parameters in step.
          If isActive.HasValue Then cm.Parameters.Add("@IsEnabled", SqlDbType.Bit).Value = isActive.Value
          Dim list As New List(Of T)
          Using reader = Await cm.ExecuteReaderAsync()
            While Await reader.ReadAsync()
              ' T must have a parameterless constructor so that one fresh settings object can be
              ' built for each row.
              Dim item As New T
              Dim settings = SafeItem(reader, "Settings", "")
              ' The settings string is applied first, so the column values set after it override
              ' any of the same fields from the string.
              If settings > "" Then item.SetFromSettingsString(settings)
              item.ConnectionNumber = SafeItem(Of Integer)(reader, "ConnectionNumber", 0)
              item.ComputerAddress = SafeItem(reader, "ComputerAddress", "")
              item.ComputerPort = SafeItem(Of Integer)(reader, "ComputerPort", 0)
              item.Description = SafeItem(reader, "Description", "")
              item.IsEnabled = SafeItem(Of Boolean)(reader, "IsEnabled", False)
              list.Add(item)
            End While
          End Using
          ' A type with no rows gives a successful result holding an empty list.
          Return New ObjectResult(Of List(Of T))(list)
        End Using
      End Using
    Catch ex As Exception
      ' On failure the result carries the exception and the ReportError message instead of a list.
      Return New ObjectResult(Of List(Of T))(ex) With {.FailMessage = ReportError($"reading the database connections of type {connectionType}", ex, True)}
    End Try
  End Function

  ''' <summary>
  ''' Writes one of the database's own connections to [DatabaseConnections]: the row with its type
  ''' and number is replaced, so a new connection is added and an existing one updated.
  ''' </summary>
  Public Async Function WriteDatabaseConnectionAsync(Of T As SettingsBase)(item As T) As Task(Of BooleanResult)
    Try
      Using cn = Await GetNewDbConnectionAsync(False)
        ' Delete followed by insert in one batch works whether or not the row exists, so the same
        ' call both adds and updates. Type plus number is the key.
        Dim sql = "DELETE FROM [DatabaseConnections] WHERE [ConnectionType]=@ConnectionType AND [ConnectionNumber]=@ConnectionNumber; " &
                  "INSERT INTO [DatabaseConnections] ([ConnectionType],[ConnectionNumber],[ComputerAddress],[ComputerPort],[Description],[IsEnabled],[Settings]) " &
                  "VALUES (@ConnectionType,@ConnectionNumber,@ComputerAddress,@ComputerPort,@Description,@IsEnabled,@Settings)"
        Using cm As New SqlCommand(sql, cn)
          cm.Parameters.Add("@ConnectionType", SqlDbType.Int).Value = CInt(item.ConnectionType)
          cm.Parameters.Add("@ConnectionNumber", SqlDbType.Int).Value = item.ConnectionNumber
          ' Nothing strings are stored as empty strings. A missing settings string is handled the
          ' same way below.
          cm.Parameters.Add("@ComputerAddress", SqlDbType.NVarChar).Value = If(item.ComputerAddress, "")
          cm.Parameters.Add("@ComputerPort", SqlDbType.Int).Value = item.ComputerPort
          cm.Parameters.Add("@Description", SqlDbType.NVarChar).Value = If(item.Description, "")
          cm.Parameters.Add("@IsEnabled", SqlDbType.Bit).Value = item.IsEnabled
          cm.Parameters.Add("@Settings", SqlDbType.NVarChar).Value = If(item.GetSettingsString(), "")
          Await cm.ExecuteNonQueryAsync()
        End Using
      End Using
      Return BooleanResult.TrueResult()
    Catch ex As Exception
      ' item?.Summary still builds a message when item is Nothing; in that case the exception came
      ' from reading item.ConnectionType above.
      Return New BooleanResult(ex) With {.FailMessage = ReportError($"writing the database connection {item?.Summary}", ex, True)}
    End Try
  End Function

  ''' <summary>
  ''' Removes one of the database's own connections from [DatabaseConnections].
  ''' </summary>
  Public Async Function DeleteDatabaseConnectionAsync(connectionType As MyriadCore6.Connections.ConnectionTypeEnum, connectionNumber As Integer) As Task(Of BooleanResult)
    Try
      Using cn = Await GetNewDbConnectionAsync(False)
        ' Deleting a connection that does not exist still returns TrueResult, because the count of
        ' affected rows is not checked.
        Using cm As New SqlCommand("DELETE FROM [DatabaseConnections] WHERE [ConnectionType]=@ConnectionType AND [ConnectionNumber]=@ConnectionNumber", cn)
          cm.Parameters.Add("@ConnectionType", SqlDbType.Int).Value = CInt(connectionType)
          cm.Parameters.Add("@ConnectionNumber", SqlDbType.Int).Value = connectionNumber
          Await cm.ExecuteNonQueryAsync()
        End Using
      End Using
      Return BooleanResult.TrueResult()
    Catch ex As Exception
      ' Both the connection number and the connection type are in the message, since together they
      ' identify the row.
      Return New BooleanResult(ex) With {.FailMessage = ReportError($"deleting the database connection {connectionNumber} of type {connectionType}", ex, True)}
    End Try
  End Function

End Class
