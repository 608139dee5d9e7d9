' The partial class updates one row of the log table named by _TableName, matched by the item's
' Reference: its failure code, its live playing state and position, or its finished play details.
' Each method turns away a zero Reference, opens a fresh connection from _MyriadDatabase, runs a
' parameterised UPDATE through DatabaseMethods.ExecuteNonQueryRetryAsync, and raises
' ItemChangedEvent only when a row changed. Errors are reported through ___BRDebug and returned as
' a false result instead of being thrown. SetItemPlayedAsync sets PlayingLocation and PlayingState
' back to 0 in the same UPDATE that stores the play details.
Imports GaldeLio.Multimedia6
Imports System.Data
Imports System.Data.SqlClient
Imports Prism.Regions
Imports System.Threading.Tasks
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadPublicData
Imports System.Collections.Concurrent
Imports System.ComponentModel

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

#Region "Public Methods - Log change item"


    ''' <summary>
    ''' Returns a BooleanResult rather than a Boolean, so on failure the caller gets the reported
    ''' message and the exception as well as false.
    ''' </summary>
    Public Async Function SetItemFailureCodeAsync(itemSequence As LogItemSequence,
                                                  failureCode As LogItemFailureCodeFlags) As Task(Of BooleanResult)

        ' A Reference of 0 marks an item not yet stored in the table, so no UPDATE is tried and a
        ' plain FalseResult with no message is returned.
        If itemSequence.Reference.Equals(0) Then
            Return BooleanResult.FalseResult
        End If
        Try
            Using db As SqlConnection = Await Me._MyriadDatabase.GetNewDbConnectionAsync(False)
                ' The table name is joined into the SQL text because identifiers cannot be
                ' parameters, while every value goes in as a parameter; GETUTCDATE() stamps
                ' LastModifiedDateUtc from the database server's clock.
                Dim cmdText = "UPDATE [" & Me._TableName &
                                          "]  Set FailureCode=@FailureCode,LastModifiedDateUtc=GETUTCDATE() WHERE [Reference]=@Reference"

                Using cmd As New SqlClient.SqlCommand(cmdText, db)
                    Try
                        ' The flags value is stored as its whole integer, so any combination of
                        ' flags is saved in one column and read back together.
                        cmd.Parameters.Add("@FailureCode", SqlDbType.Int).Value = failureCode
                        cmd.Parameters.Add("@Reference", SqlDbType.Int).Value = itemSequence.Reference

                        ' The result is the count of rows the UPDATE touched; 0 means no row had
                        ' this Reference, which gives a false result with no error.
                        Dim updated = Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 10)
                        If updated > 0 Then
                            ' The new failure code travels with the event as its change value.
                            RaiseEvent ItemChangedEvent(Me, (New ILog.LogItemChangedEventArgs(itemSequence, ILog.ItemChangeTypeEnum.FailureCodeChanged, failureCode)))
                        End If
                        Return New BooleanResult(updated > 0)
                    Catch sqlExc As SqlException
                        ' SQL errors and other errors use different resource texts, but both
                        ' return a BooleanResult that carries the reported message and the
                        ' exception.
                        Dim msg = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SettingLogItem0FailurecodeTo1InSqlDatabaseText, itemSequence, failureCode), sqlExc, True, False)
                        Return New BooleanResult(msg, sqlExc)
                    Catch ex As Exception
                        Dim msg = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SettingLogItem0FailurecodeTo1InDatabaseText, itemSequence, failureCode), ex, True, False)
                        Return New BooleanResult(msg, ex)
                    Finally
                        ' Runs on every exit from the inner Try, including the Return statements,
                        ' so the connection is closed before the Using blocks dispose it.
                        db.Close()
                    End Try
                End Using
            End Using

        Catch ex As Exception
            ' Catches failures from opening the connection or building the command, which happen
            ' outside the inner Try.
            Dim msg = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSetLogItem0FailurecodeToText, itemSequence, failureCode), ex, True, False)
            Return New BooleanResult(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes the state and playingLocation, and stamps LastEditLocationId with this database's
    ''' LocationId; callers get only True or False, with error details going to ___BRDebug.
    ''' </summary>
    Public Async Function SetItemPlayingStateAsync(itemSequence As LogItemSequence,
                                                   state As LogItemPlayingStateEnum,
                                                   playingLocation As Integer) As Task(Of Boolean)

        ___BRDebug.EnterMethod2(DEBUG_MODE, $"item:{itemSequence},playingLocation:{playingLocation}")

        ' Check to see if this check will prevent updating items that have a reference of 0 which are new to the database
        If itemSequence.Reference.Equals(0) Then
            ___BRDebug.ExitMethod2(DEBUG_MODE, "No LogReference")
            Return False
        End If
        ' Without this check a missing database object would still give False, but only after the
        ' outer Catch reported an error.
        If Me._MyriadDatabase Is Nothing Then
            ___BRDebug.ExitMethod2(DEBUG_MODE, "No _MyriadDatabase object")
            Return False
        End If
        Try
            ' ConfigureAwait(False) lets the rest of the method resume on a thread-pool thread, so
            ' ItemChangedEvent handlers may run off the UI thread here, unlike in
            ' SetItemFailureCodeAsync.
            Using db As SqlConnection = Await Me._MyriadDatabase.GetNewDbConnectionAsync(False).ConfigureAwait(False)
                Dim cmdText = "UPDATE [" & Me._TableName & "]  SET PlayingLocation=@playingLocation,PlayingState=@playingState,LastModifiedDateUtc=GETUTCDATE(), LastEditLocationId=@LastEditLocationId WHERE [Reference]=@Reference"

                Using cmd As New SqlClient.SqlCommand(cmdText, db)
                    Try
                        cmd.Parameters.Add("@playingLocation", SqlDbType.Int).Value = playingLocation
                        cmd.Parameters.Add("@playingState", SqlDbType.Int).Value = state
                        cmd.Parameters.Add("@Reference", SqlDbType.Int).Value = itemSequence.Reference
                        cmd.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = Me._MyriadDatabase.LocationId

                        Dim updated = Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 10).ConfigureAwait(False)
                        ' The row count is converted to Boolean, so any nonzero count raises the
                        ' event.
                        If updated Then
                            RaiseEvent ItemChangedEvent(Me, (New ILog.LogItemChangedEventArgs(itemSequence, ILog.ItemChangeTypeEnum.PlayingStateChanged, state)))
                        End If
                        ___BRDebug.ExitMethod2(DEBUG_MODE, $"RecordsUpdated:{updated}")

                        Return updated > 0
                    Catch sqlExc As SqlException
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.MarkingLogItem0AsPlayingText, itemSequence), sqlExc, True, False)
                        ___BRDebug.ExitMethod2(DEBUG_MODE, "failed")
                        Return False
                    Catch ex As Exception
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.MarkingLogItem0AsPlayingText, itemSequence), ex, True, False)
                        ___BRDebug.ExitMethod2(DEBUG_MODE, "failed")
                        Return False
                    Finally
                        db.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToMarkLogItemAsPlayingText), ex, True, False)
            ___BRDebug.ExitMethod2(DEBUG_MODE, $"Failed to open connection to DB:{ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes the whole LogItem and reads PlayedDateTime, PlayedLength and PlayedLocation from it;
    ''' silentMode is not read in this method.
    ''' </summary>
    Public Async Function SetItemPlayedAsync(item As LogItem, silentMode As Boolean) As Task(Of Boolean)

        ___BRDebug.EnterMethod2(DEBUG_MODE, "")
        If item Is Nothing Then
            ___BRDebug.ExitMethod2(DEBUG_MODE, "No item supplied")
            Return False
        End If
        ' The null-conditional makes a missing _MyriadDatabase and a missing DatabaseDescription
        ' both exit with False.
        If Me._MyriadDatabase?.DatabaseDescription Is Nothing Then
            ___BRDebug.ExitMethod2(DEBUG_MODE, "No database connection")
            Return False
        End If
        Dim logItem = item
        ___BRDebug.Append($"Reference:{logItem.Reference},PlayedAt:{logItem.PlayedDateTime},PlayedLength:{logItem.PlayedLength},PlayedLocation:{logItem.PlayedLocation}", DEBUG_MODE, DebugIndent.None)
        ' Check if this is an update for an existing item or a creation of a new one
        If logItem.Reference.Equals(0) Then
            ___BRDebug.ExitMethod2(DEBUG_MODE, "No Log Reference")
            Return False
        End If

        Try
            Using db As SqlConnection = Await Me._MyriadDatabase.GetNewDbConnectionAsync(False).ConfigureAwait(False)
                Dim cmdText = "UPDATE [" & Me._TableName & "]  SET PlayingLocation=0,PlayingState=0,PlayedDateUtc=@PlayedDateUtc,PlayedLength=@PlayedLength,PlayedLocation=@PlayedLocation,LastModifiedDateUtc=GETUTCDATE(), LastEditLocationId=@LastEditLocationId  WHERE [Reference]=@Reference"

                Using cmd As New SqlClient.SqlCommand(cmdText, db)
                    Try
                        ' ToUniversalTime turns a Local or Unspecified DateTime into UTC and
                        ' leaves a Utc value unchanged, so the column always holds UTC.
                        cmd.Parameters.Add("@PlayedDateUtc", SqlDbType.DateTime2).Value = logItem.PlayedDateTime.ToUniversalTime()
                        ' The TimeSpan is stored as seconds in a float column; 3 minutes 30.5
                        ' seconds is stored as 210.5.
                        cmd.Parameters.Add("@PlayedLength", SqlDbType.Float).Value = logItem.PlayedLength.TotalSeconds
                        cmd.Parameters.Add("@PlayedLocation", SqlDbType.Int).Value = logItem.PlayedLocation
                        cmd.Parameters.Add("@Reference", SqlDbType.Int).Value = logItem.Reference
                        cmd.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = Me._MyriadDatabase.LocationId

                        Dim updated = Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 50).ConfigureAwait(False)
                        ___BRDebug.ExitMethod2(DEBUG_MODE, $"RecordsUpdated:{updated}")

                        If updated <> 0 Then
                            ' Two events are raised in order: first the playing state reported as
                            ' None to match the UPDATE that cleared it, then the played change
                            ' carrying the whole item.
                            RaiseEvent ItemChangedEvent(Me, (New ILog.LogItemChangedEventArgs(logItem.ItemSequence, ILog.ItemChangeTypeEnum.PlayingStateChanged, LogItemPlayingStateEnum.None)))
                            RaiseEvent ItemChangedEvent(Me, (New ILog.LogItemChangedEventArgs(logItem.ItemSequence, ILog.ItemChangeTypeEnum.PlayedStateChanged, item)))
                        End If
                        Return updated > 0
                    Catch sqlExc As SqlException
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.MarkingLogItem0AsPlayedInSqlDatabaseText, logItem.Reference), sqlExc, True, False)
                        ___BRDebug.ExitMethod2(DEBUG_MODE, "failed")
                        Return False
                    Catch ex As Exception
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.MarkingLogItem0AsPlayedInDatabaseText, logItem.Reference), ex, True, False)
                        ___BRDebug.ExitMethod2(DEBUG_MODE, "failed")
                        Return False
                    Finally
                        db.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ' logItem is assigned before the Try, so its Reference is always there for this
            ' message even when the connection fails.
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToMarkLogItem0AsPlayedText, logItem.Reference), ex, True, False)
            ___BRDebug.ExitMethod2(DEBUG_MODE, "Failed")
            Return False
        End Try

    End Function

#End Region

End Class
