' Reads and writes single log items in the SQL database for MyriadLog. The GetItemSqlReader
' overloads build parameterized SELECTs, either by sequence position or by Reference. Each runs on
' whichever connection or transaction the caller passes. The public WriteItem overloads fill in
' defaults, open their own connection and fall through to the connection/transaction overload.
' That overload validates the item, stamps timestamps and runs the update, then writes notes and
' rejected items, cascades timings and raises ItemChangedEvent, in that order. Failures go through
' ReportError and come back as False or Nothing rather than as exceptions.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Constants
Imports GaldeLio.Common6.ExtensionMethods
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadLog
    Implements ILog
    Implements INotifyPropertyChanged

#Region "Database Methods"

#Region "Generic"

''' <summary>Returns an SQL reader pointing to the exact location in the Log, or to the items before or after it</summary>
Private Function GetItemSqlReader(sequenceBase As Integer, sequenceIndex As Integer, connOrTrans As Object, fields As String, position As ItemReaderPositionEnum, sameHourOnly As Boolean, silentMode As Boolean) As SqlClient.SqlDataReader
    ' connOrTrans may be either a connection or a transaction; for a transaction the connection is
    ' taken from it so the command runs inside that transaction.
    Dim connection As SqlClient.SqlConnection
    Dim transaction As SqlClient.SqlTransaction
    If TypeOf connOrTrans Is SqlClient.SqlConnection Then
        connection = DirectCast(connOrTrans, SqlClient.SqlConnection)
        transaction = Nothing
    ElseIf TypeOf connOrTrans Is SqlClient.SqlTransaction Then
        transaction = DirectCast(connOrTrans, SqlClient.SqlTransaction)
        connection = transaction.Connection
    Else
        ' Any other type, including Nothing (TypeOf on Nothing is False), ends up here.
        ReportError(DatabaseResources.CallingGetitemsqlreaderAsPassedInObjectWasNeitherConnectionNorTransactionObjectText)
        Return Nothing
    End If

    ' A SequenceBase of 0 means there is no position to look from. Or evaluates all three tests,
    ' which is harmless because none of them can throw.
    If (sequenceBase.Equals(0) = True) Or (connection Is Nothing) Or (fields = "") Then Return Nothing
    Dim sql As String = ""
    ' Rows are ordered by SequenceBase then SequenceIndex, so TOP 1 gives the adjacent item. For
    ' example, from base 5 index 3, NextItem with sameHourOnly False matches (5, index>3) or (6 or
    ' later, any index) and returns the first of these. With sameHourOnly True only rows with base
    ' 5 qualify.
    Select Case position
        Case ItemReaderPositionEnum.ExactItem
            sql = "SELECT {0} FROM [Log] WHERE SequenceBase=@SequenceBase AND SequenceIndex=@SequenceIndex;"
        Case ItemReaderPositionEnum.NextItem
            sql = "SELECT TOP 1 {0} FROM [Log] WHERE (SequenceBase=@SequenceBase AND SequenceIndex>@SequenceIndex)"
            If (sameHourOnly = False) Then
                sql &= " OR (SequenceBase>@SequenceBase)"
            End If
            sql &= " ORDER BY SequenceBase,SequenceIndex;"
        Case ItemReaderPositionEnum.NextMany
            sql = "SELECT {0} FROM [Log] WHERE (SequenceBase=@SequenceBase AND SequenceIndex>@SequenceIndex)"
            If (sameHourOnly = False) Then
                sql &= " OR (SequenceBase>@SequenceBase)"
            End If
            sql &= " ORDER BY SequenceBase,SequenceIndex;"
        ' The Previous cases flip the comparisons and sort DESC, so TOP 1 is the nearest earlier
        ' row rather than the first row of the table.
        Case ItemReaderPositionEnum.PreviousItem
            sql = "SELECT TOP 1 {0} FROM [Log] WHERE (SequenceBase=@SequenceBase AND SequenceIndex<@SequenceIndex)"
            If (sameHourOnly = False) Then
                sql &= " OR (SequenceBase<@SequenceBase)"
            End If
            sql &= " ORDER BY SequenceBase DESC,SequenceIndex DESC;"
        Case ItemReaderPositionEnum.PreviousMany
            sql = "SELECT {0} FROM [Log] WHERE (SequenceBase=@SequenceBase AND SequenceIndex<@SequenceIndex)"
            If (sameHourOnly = False) Then
                sql &= " OR (SequenceBase<@SequenceBase)"
            End If
            sql &= " ORDER BY SequenceBase DESC,SequenceIndex DESC;"
    End Select
    ' ProcessSqlString runs on the template before String.Format, so it sees the {0} placeholder
    ' and not the caller's field list.
    sql = ProcessSqlString(sql)
    Dim cmd As SqlClient.SqlCommand
    If transaction Is Nothing Then
        ' fields is inserted into the SQL text in place of {0}; only the two sequence values are
        ' sent as parameters.
        cmd = New SqlClient.SqlCommand(String.Format(sql, fields), connection)
    Else
        cmd = New SqlClient.SqlCommand(String.Format(sql, fields), connection, transaction)
    End If
    cmd.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase
    cmd.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = sequenceIndex
    Try
        ' The returned reader is still open after the command is disposed; the caller owns it and
        ' must close it.
        Dim reader As SqlClient.SqlDataReader = DatabaseMethods.ExecuteReaderRetry(cmd, 5, 250)
        cmd.Dispose()
        Return reader
    Catch SqlEx As SqlClient.SqlException
        ReportError(DatabaseResources.GettingLogSqlDatabaseReaderText, SqlEx, silentMode)
        cmd.Dispose()
        Return Nothing
    Catch ex As Exception
        ReportError(DatabaseResources.GettingLogDatabaseReaderText, ex, silentMode)
        cmd.Dispose()
        Return Nothing
    End Try
End Function

''' <summary>
''' Fetches the single row whose Reference matches, from the table named by _TableName instead of
''' the fixed [Log]. This overload does not pass the SQL through ProcessSqlString.
''' </summary>
Private Function GetItemSqlReader(reference As Integer, connOrTrans As Object, fields As String, silentMode As Boolean) As SqlClient.SqlDataReader

    Dim connection As SqlClient.SqlConnection
    Dim transaction As SqlClient.SqlTransaction
    If TypeOf connOrTrans Is SqlClient.SqlConnection Then
        connection = DirectCast(connOrTrans, SqlClient.SqlConnection)
        transaction = Nothing
    ElseIf TypeOf connOrTrans Is SqlClient.SqlTransaction Then
        transaction = DirectCast(connOrTrans, SqlClient.SqlTransaction)
        connection = transaction.Connection
    Else
        ReportError(DatabaseResources.CallingGetitemsqlreaderAsPassedInObjectWasNeitherConnectionNorTransactionObjectText)
        Return Nothing
    End If

    ' Reference 0 is treated as "no item", just as SequenceBase 0 is in the positional overload.
    If (reference.Equals(0) = True) Or (connection Is Nothing) Or (fields = "") Then Return Nothing

    Dim sql As String = ""
    sql = "SELECT {0} FROM [" & _TableName & "] WHERE [Reference]=@reference;"
    Dim cmd As SqlClient.SqlCommand
    If transaction Is Nothing Then
        cmd = New SqlClient.SqlCommand(String.Format(sql, fields), connection)
    Else
        cmd = New SqlClient.SqlCommand(String.Format(sql, fields), connection, transaction)
    End If
    cmd.Parameters.Add("@reference", SqlDbType.Int).Value = reference
    Try
        Dim reader As SqlClient.SqlDataReader = DatabaseMethods.ExecuteReaderRetry(cmd, 5, 250)
        cmd.Dispose()
        Return reader
    Catch SqlEx As SqlClient.SqlException
        ReportError(DatabaseResources.GettingLogSqlDatabaseReaderText, SqlEx, silentMode)
        cmd.Dispose()
        Return Nothing
    Catch ex As Exception
        ReportError(DatabaseResources.GettingLogDatabaseReaderText, ex, silentMode)
        cmd.Dispose()
        Return Nothing
    End Try

End Function
#End Region

#Region "Log"
''' <summary>Writes <paramref name="item"/> to the database and (optionally) raises the ItemChanged event</summary>
Public Function WriteItem(item As LogItem, silentMode As Boolean) As Boolean Implements ILog.WriteItem
    ' Interface entry point; hour timings are cascaded by default.
    Return WriteItem(item, True, silentMode)
End Function

''' <summary>Writes <paramref name="item"/> to the database and (optionally) raises the ItemChanged event</summary>
Public Function WriteItem(item As LogItem, updateHourTimings As Boolean, silentMode As Boolean) As Boolean
    ' LastModifiedDateTime is refreshed by default.
    Return WriteItem(item, updateHourTimings, False, silentMode)
End Function

''' <summary>Writes <paramref name="item"/> to the database and (optionally) raises the ItemChanged event</summary>
Public Function WriteItem(item As LogItem, updateHourTimings As Boolean, inhibitAutoUpdateLastModified As Boolean, silentMode As Boolean) As Boolean
    ___BRDebug.EnterMethod(String.Format("item: {0}, silentMode:{1}", If(item Is Nothing, "nothing", item.ToString), silentMode))

    If item Is Nothing Then
        ___BRDebug.ExitMethod("no item supplied")
        Return False
    End If

    ' Only items that record a major edit get a location, and an existing location is never
    ' overwritten.
    If item.LastMajorEditAction.HasValue And (Not item.LastEditLocationId.HasValue) Then
        item.LastEditLocationId = _MyriadDatabase.LocationId
    End If

    Try
        ' The connection is used without a transaction and is disposed when the Using block exits,
        ' whether or not the write succeeds.
        Using connection As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
            Dim params As WriteItemParams = New WriteItemParams(item, updateHourTimings, silentMode) With {
                                           .InhibitAutoUpdateLastModified = inhibitAutoUpdateLastModified
                                          }
            Dim result As Boolean = WriteItem(connection, Nothing, params)
            ___BRDebug.ExitMethod(DebugMode.Enanched, $"Result {result.ToString()}")
            Return result
        End Using
    Catch ex As Exception
        ' Mostly connection-opening failures land here, because the inner overload catches its own
        ' errors.
        ReportError(String.Format(DatabaseResources.OpeningConnectionToDatabaseToWriteLogItem0Text, item.ToString), ex, silentMode)
        ___BRDebug.ExitMethod2(DebugMode.Enanched, "Failed to open connection")
        Return False
    End Try

End Function

''' <summary>
''' Core write that all the other WriteItem overloads funnel into. Missing params, item, Reference,
''' SequenceBase or connection returns False without calling ReportError.
''' </summary>
Public Function WriteItem(connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction, params As WriteItemParams) As Boolean
    ___BRDebug.EnterMethod2(DebugMode.Enanched, "")
    If params Is Nothing Then
        ___BRDebug.ExitMethod2(DebugMode.Enanched, "no parameters supplied")
        Return False
    End If
    With params
        If params.LogItem Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Enanched, "No LogItem")
            Return False
        End If
        If params.LogItem.Reference = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Enanched, "No Reference Number")
            Return False
        End If
        ' SequenceBase must be positive, which is stricter than the zero check used by
        ' GetItemSqlReader.
        If params.LogItem.SequenceBase <= 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Enanched, "No Sequence")
            Return False
        End If
        If connection Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Enanched, "No Connection supplied")
            Return False
        End If
        Try
            ' GetUpdateCommand picks the UPDATE shape from IsDisplayItemOnly and IncludePlayInfo.
            Using cmd As SqlClient.SqlCommand = GetUpdateCommand(connection, transaction, .LogItem.IsDisplayItemOnly, params.IncludePlayInfo)
                ' set the update details
                With .LogItem
                    ' The timestamp is normally refreshed. When the refresh is inhibited, an unset
                    ' value (MinValue) is still replaced, so a stored item always carries a real
                    ' modified time.
                    If params.InhibitAutoUpdateLastModified = False Or .LastModifiedDateTime = DateTime.MinValue Then
                        .LastModifiedDateTime = DateTime.UtcNow
                    End If
                    ' CreatedDateTime is set only once, on the first write that finds it unset.
                    If .CreatedDateTime = DateTime.MinValue Then
                        .CreatedDateTime = DateTime.UtcNow
                    End If
                End With


                ' Values are copied into the command after the timestamps are stamped, so the new
                ' times are the ones saved.
                SetValuesIntoLogCommand(.LogItem, cmd, True)
                Try
                    ' Zero rows affected means no existing row was updated. In that case it is
                    ' reported as a failure, and notes, rejected items, timings and events are all
                    ' skipped.
                    If DatabaseMethods.ExecuteNonQueryRetry(cmd, 5, 10) = 0 Then
                        ReportError(String.Format(DatabaseResources.WritingLogItem0ToLogText, .LogItem.ToString), silentMode:= .SilentMode)
                        ___BRDebug.ExitMethod2(DebugMode.Enanched, "Failed to update any records")
                        Return False
                    End If
                    ' Deal with item notes
                    If ((.LogItem.InformationLevel And LogItemAdditionalInfoEnum.Notes) <> 0) OrElse (.LogItem.Notes.Any) Then
                        ' Notes are written when the item's InformationLevel includes Notes, even
                        ' if the Notes list is empty, or whenever the item has notes.
                        WriteItemNotes(.LogItem, connection, transaction, .SilentMode)
                    End If

                    ' Deal with rejected items
                    If .LogItem.RejectedItems IsNot Nothing Then
                        If .LogItem.RejectedItems.Count > 0 Then
                            ' Truncation applies only when the station setting does not ask to
                            ' keep the whole tested list.
                            If StationSettings.Scheduling.KeepEntireTestedItemsList = False Then
                                ' check if items need truncating (250 items or more)
                                CheckAndLimitRejectedItems(.LogItem)
                            End If

                            ' now write all items
                            WriteItemTestedRejectedItems(.LogItem, connection, transaction, .SilentMode)
                        End If
                    End If

                    ' Start times of this item and the items after it are recalculated from the
                    ' new duration.
                    If .UpdateHourTimings = True Then
                        ' Cascade the new Duration Start times for this and following items
                        ItemEditedUpdateTimes(.LogItem.ItemSequence, .LogItem.ItemType, False, True, .SilentMode)
                    End If

                    ' WriteReason defaults to WriteExisting; WriteNewItem sets WriteNew so
                    ' subscribers can tell an insert from an update.
                    If .RaiseNotifications = True Then
                        ' Notify subscribers if necessary
                        If params.WriteReason Is Nothing Then
                            params.WriteReason = ILog.ItemChangeTypeEnum.WriteExisting
                        End If

                        ___BRDebug.Append($"Raising ItemChangedEvent {params.WriteReason} for '{ .LogItem.ToString}'", DebugMode.Enanched, DebugIndent.None)

                        ' The event is raised only after a successful update and the follow-up
                        ' writes, so listeners see the saved state.
                        RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(.LogItem.ItemSequence, params.WriteReason.Value, .LogItem))
                    End If
                    ___BRDebug.ExitMethod2(DebugMode.Enanched, "Success")
                    Return True
                Catch SqlEx As SqlClient.SqlException
                    ReportError(String.Format(DatabaseResources.SavingLogItem0ToSqlDatabaseText, .LogItem.ToString), SqlEx, .SilentMode)
                    ___BRDebug.ExitMethod2(DebugMode.Enanched, "Failed SQL Exception")
                    Return False
                Catch ex As Exception
                    ReportError(String.Format(DatabaseResources.SavingLogItem0ToDatabaseText, .LogItem.ToString), ex, .SilentMode)
                    ___BRDebug.ExitMethod2(DebugMode.Enanched, "Failed Exception")
                    Return False
                End Try
            End Using
        Catch ex As Exception
            ' Catches failures that happen while building or disposing the update command, outside
            ' the inner Try.
            ReportError(String.Format(DatabaseResources.OpeningConnectionToDatabaseToSaveLogItem0Text, .LogItem.ToString), ex, .SilentMode)
            ___BRDebug.ExitMethod2(DebugMode.Enanched, "Failed to open connection")
            Return False
        End Try
    End With
End Function


''' <summary>
''' Caps the rejected list once it reaches 250 entries. A marker entry goes first, then each rule
''' group in turn takes an equal share of what is left of the budget. Because groups are sorted
''' smallest first, any unused share rolls over to the larger groups.
''' </summary>
Private Sub CheckAndLimitRejectedItems(item As LogItem)
    If item?.RejectedItems Is Nothing Then Exit Sub
    '1. group into rules numbers
    '2. Then, by number of items each rule has rejected
    '3. Take max 250 items from one rule, then the next largest
    '4. Until the 250 items are exhausted.

    Dim maxRejectedItems As Integer = 250

    With item.RejectedItems
        If .Count >= maxRejectedItems Then
            '1. group into rules numbers
            Dim groups As List(Of GroupedByRules) = GroupRejectedItems(.ToList)
            Dim newItems As New List(Of RejectedItem)
            ' The marker uses rule TooManyItemsRejected and copies the first rejected item's
            ' ItemType. It is added on top of the 250, so the list ends with up to 251 entries.
            newItems.Insert(0, New RejectedItem(StationId, item.RejectedItems.First.ItemType, 0, Rules.RuleBase.RuleNumberEnum.TooManyItemsRejected, 0))

            For i As Integer = 0 To groups.Count - 1
                ' The remaining budget is divided by the number of groups still to process; "/"
                ' yields a Double, which is rounded to Integer. For example, budget 250 with group
                ' sizes 10, 100 and 300 works out as follows. The first group gets 250/3→83 and
                ' takes 10, leaving 240. The second gets 120 and takes 100, leaving 140. The last
                ' takes 140.
                Dim maxItems As Integer = maxRejectedItems / (groups.Count - i)
                If maxItems > 0 Then
                    Dim takeItems As New List(Of RejectedItem)
                    takeItems = groups(i).RejectedItems.Take(maxItems).ToList
                    If takeItems.Any Then
                        newItems.AddRange(takeItems)
                        maxRejectedItems -= takeItems.Count
                    End If
                End If
            Next
            ' The original list is replaced only when truncation ran; shorter lists are left
            ' untouched.
            item.RejectedItems = newItems
        End If

    End With
End Sub


''' <summary>
''' Groups by RuleNumber and sorts by ascending count, which is the order CheckAndLimitRejectedItems
''' needs for its budget to roll over.
''' </summary>
Private Function GroupRejectedItems(items As List(Of RejectedItem)) As List(Of GroupedByRules)
    Return (From item In items
             Group By ruleNumber = item.RuleNumber
             Into groupedRules = Group
             Order By groupedRules.Count() Ascending
             Select New GroupedByRules() With {.RuleNumber = ruleNumber, .RejectedItems = groupedRules.ToList}).ToList
End Function

''' <summary>Writes a new item to the database and (optionally) raises the ItemChanged event</summary>
Public Function WriteNewItem(logItem As LogItem, silentMode As Boolean) As Boolean Implements ILog.WriteNewItem
    ' Interface entry point; hour timings are cascaded and history is written.
    Return WriteNewItem(logItem, True, False, silentMode)
End Function

''' <summary>Writes a new item to the database and (optionally) raises the ItemChanged event</summary>
Public Function WriteNewItem(newLogItem As LogItem, updateHourTimings As Boolean, inhibitWriteHistory As Boolean, silentMode As Boolean) As Boolean
    ___BRDebug.EnterMethod2(DebugMode.Enanched, "")
    If newLogItem Is Nothing Then
        ___BRDebug.ExitMethod2(DebugMode.Enanched, "No LogItem")
        Return False
    End If
    ' As in WriteItem, SequenceBase must be positive before any connection is opened.
    If newLogItem.SequenceBase <= 0 Then
        ___BRDebug.ExitMethod2(DebugMode.Enanched, "No Sequence")
        Return False
    End If

    ' An item with no location is treated as freshly added. The location is stamped and
    ' LastMajorEditAction is set to Added, overwriting any previous action.
    If newLogItem.LastEditLocationId Is Nothing Then
        newLogItem.LastEditLocationId = _MyriadDatabase.LocationId
        newLogItem.LastMajorEditAction = LogItem.LastMajorEditActionEnum.Added
    End If


    Try
        Using connection As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
            ' The connection-based WriteNewItem overload receives a WriteReason of WriteNew and
            ' the inhibitWriteHistory flag through params.
            Dim result As Boolean = WriteNewItem(connection, Nothing, New WriteItemParams(newLogItem, updateHourTimings, silentMode) With {.InhibitWriteHistory = inhibitWriteHistory, .WriteReason = ILog.ItemChangeTypeEnum.WriteNew})
            ' The explicit Close happens before the Using block disposes the connection; dispose
            ' would close it in any case.
            connection.Close()
            ___BRDebug.ExitMethod2(DebugMode.Enanched, "Result:" & result)
            Return result
        End Using
    Catch ex As Exception
        ReportError(String.Format(DatabaseResources.OpeningConnectionToDatabaseToSaveNewLogItem0Text, newLogItem.ToString), ex, silentMode)
        ___BRDebug.ExitMethod2(DebugMode.Enanched, "Failed to open connection")
        Return False
    End Try
End Function

#End Region

#End Region

End Class
