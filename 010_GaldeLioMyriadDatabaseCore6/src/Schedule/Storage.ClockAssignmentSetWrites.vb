' Saves a clock assignment set to the database inside one ReadCommitted transaction scope. It
' first writes the set's header row with a scalar command that returns the set's reference. For a
' full ClockAssignmentSet it then replaces the items, deleting every existing item row for that
' reference and inserting one row per assigned hour. Complete is called only after all writes
' succeed, so any return or exception before that point leaves the scope uncompleted and the
' writes roll back. After a commit the set is marked unedited and a history entry is logged; once
' past the null check, a ScheduleElementChanged event is raised whatever the outcome.
Imports System.Data.SqlClient
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadMediaEngine6
Imports GaldeLio.MyriadPublicData.Containers
Imports GaldeLio.MyriadPublicData.Containers.Logging
Imports GaldeLio.MyriadPublicData.Containers.Schedule
Imports SecurityLogging

Namespace Schedule
Partial Public Class Storage
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Reading/Writing to the Database"

#Region "Clock Assignments (Hour objects)"

#Region "Clock Assignment Sets"

    ''' <summary>
    ''' Returns a false result with no message when setInfo is Nothing.
    ''' InhibitAutoUpdateLastModified keeps the caller's timestamp, and WriteInfoOnly writes only
    ''' the header row even for a full set.
    ''' </summary>
    Public Async Function WriteClockAssignmentSetAsync(setInfo As ClockAssignmentSetInfo, Optional flags As WriteFlags = WriteFlags.None) As Task(Of BooleanResult)
        Dim thingToDo As String
        Dim setOfChanges As ClockAssignmentSet
        Dim item As ClockAssignmentItem
        BRDebug.EnterMethod(DebugMode.Function)
        ' This check sits outside the Try, so a Nothing argument returns without raising
        ' ScheduleElementChanged, whose Finally would otherwise dereference setInfo.
        If setInfo Is Nothing Then
            BRDebug.ExitMethod(DebugMode.Function, "No Hour assignments object")
            Return New BooleanResult(False)
        End If

        'TransactionScope is part of a Transaction. If any exception is thrown, the correct transaction action will be applied automatically  
        'when out of scope
        Try
            ' The scope is created before the connection is opened, so the connection is opened
            ' while the scope is the ambient transaction.
            Using currentTransaction As TransactionScope = DatabaseMethods.CreateTransactionScope(IsolationLevel.ReadCommitted)
                Try

                    Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                        ' ClockAssignmentSetInfo is a class, because it is type-tested against
                        ' ClockAssignmentSet, so this is the caller's own object. The name,
                        ' timestamp and reference changes below are visible to the caller even if
                        ' the write later fails.
                        Dim setToUpdate As ClockAssignmentSetInfo = setInfo

                        If String.IsNullOrWhiteSpace(setToUpdate.SetName) Then setToUpdate.SetName = My.Resources.DatabaseResources.UntitledSetText
                        thingToDo = $"Trying to update Clock Assignment Set'{setToUpdate.SetName}'"
                        BRDebug.Append(thingToDo, DebugMode.Function)
                        ' Bitwise test on the flags: if flags include
                        ' InhibitAutoUpdateLastModified, the And is nonzero and the existing
                        ' LastModifiedDateTimeUtc is written unchanged.
                        If (flags And WriteFlags.InhibitAutoUpdateLastModified) = 0 Then
                            setToUpdate.LastModifiedDateTimeUtc = DateTime.UtcNow
                        End If
                        Using insertCommand As New SqlCommand(WRITE_CLOCK_ASSIGNMENT_SQL, connection)

                            With insertCommand.Parameters
                                .Add("@SetReference", SqlDbType.Int).Value = setToUpdate.SetReference
                                .Add("@StationId", SqlDbType.Int).Value = setToUpdate.StationId
                                .Add("@SetName", SqlDbType.NVarChar).Value = setToUpdate.SetName
                                .Add("@IsDefault", SqlDbType.Bit).Value = setToUpdate.IsDefault
                                ' An empty Guid, and a start or end date equal to Date.MinValue,
                                ' are sent as DBNull so unset values are stored as NULL rather
                                ' than as those sentinel values.
                                .Add("@Guid", SqlDbType.UniqueIdentifier).Value = If(setToUpdate.Guid.Equals(Guid.Empty), Convert.DBNull, setToUpdate.Guid)
                                .Add("@ItemStatus", SqlDbType.Int).Value = setToUpdate.ItemStatus
                                .Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = setToUpdate.LastModifiedDateTimeUtc
                                .Add("@StartDateUtc", SqlDbType.DateTime).Value = If(setToUpdate.StartDateTimeUtc = Date.MinValue, Convert.DBNull, setToUpdate.StartDateTimeUtc)
                                .Add("@EndDateUtc", SqlDbType.DateTime).Value = If(setToUpdate.EndDateTimeUtc = Date.MinValue, Convert.DBNull, setToUpdate.EndDateTimeUtc)

                            End With

                            Try
                                Dim x = Await DatabaseMethods.ExecuteScalarRetryAsync(insertCommand, 5, 10)

                                ' CInt(Nothing) yields 0, so a query returning no row goes to the
                                ' zero-failure branch below. A DBNull result would instead throw a
                                ' cast exception caught by the Catch at the end of this block.
                                Dim setReference As Integer = CInt(x)
                                If setReference = 0 Then
                                    thingToDo = "failed to update/insert Clock assignment set somehow"
                                    BRDebug.Append(thingToDo, DebugMode.Function)
                                    Dim failMessage = BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.AddingNewClockAssignmentSet0ToDatabaseText, setToUpdate.SetName), Nothing, True)
                                    BRDebug.ExitMethod(DebugMode.Function, "Failed to write")
                                    Return New BooleanResult(False) With {.FailMessage = failMessage}
                                End If

                                ' Existing sets keep their reference. A set whose reference is 0,
                                ' where the query returns 42, takes 42, and the item rows below
                                ' are written under 42.
                                If setToUpdate.SetReference <= 0 Then 'This must be a new Set
                                    setToUpdate.SetReference = setReference
                                End If

                                ' Items are rewritten only for a full ClockAssignmentSet; a plain
                                ' info object, or the WriteInfoOnly flag, stops after the header.
                                If TypeOf setInfo Is ClockAssignmentSet AndAlso (flags And WriteFlags.WriteInfoOnly) = 0 Then
                                    setOfChanges = DirectCast(setInfo, ClockAssignmentSet)

                                    ' Items are replaced wholesale: delete all, then insert.
                                    ' Because both run in the same transaction, a failed insert
                                    ' also undoes this delete.
                                    Using deleteCmd = New SqlCommand("DELETE FROM [ClockAssignmentSetItems] WHERE SetReference=@SetReference", connection)
                                        deleteCmd.Parameters.AddWithValue("@SetReference", setOfChanges.SetReference)
                                        Try
                                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(deleteCmd, 5, 10)
                                        Catch ex As Exception
                                            Dim failMessage = BRDebug.ReportError($"deleting all old Clock Assignments from the database for the Set '{setOfChanges.SetName}", ex, True, False)
                                            Return New BooleanResult(ex) With {.FailMessage = failMessage}
                                        End Try
                                    End Using

                                    'Now write the new Clock Assignment items to the Database
                                    '----------------------------------------------------------

                                    Dim sqlString = "INSERT INTO [dbo].[ClockAssignmentSetItems]
                                                           ([SetReference],[HourDateTimeUtc],[ClockReference])
                                                        VALUES
                                                           (@SetReference, @HourDateTimeUtc, @ClockReference)"

                                    ' One command is reused for every item. The parameters are
                                    ' declared once, and only the hour and clock values are
                                    ' reassigned per row.
                                    Using command = New SqlCommand(sqlString, connection)

                                        With command.Parameters
                                            .Add("@SetReference", SqlDbType.Int).Value = setOfChanges.SetReference
                                            .Add("@HourDateTimeUtc", SqlDbType.DateTime)
                                            .Add("@ClockReference", SqlDbType.Int)
                                        End With

                                        ' The loop runs from 1 to Count and indexes with
                                        ' Item_index - 1, so an empty list inserts nothing and
                                        ' leaves the set with no items.
                                        For Item_index = 1 To setOfChanges.ClockAssignmentItems.Count

                                            item = setOfChanges.ClockAssignmentItems(Item_index - 1)

                                            ' The Integer is converted to Boolean, so only a
                                            ' nonzero ClockReference is true. Items with
                                            ' ClockReference 0 are treated as unassigned hours and
                                            ' get no row.
                                            If item.ClockReference Then

                                                command.Parameters("@HourDateTimeUtc").Value = item.HourDateTimeUtc
                                                command.Parameters("@ClockReference").Value = item.ClockReference
                                                ' An item that fails to insert is reported and the
                                                ' method returns before Complete, so the whole
                                                ' transaction rolls back.
                                                Try
                                                    ' The returned value is not used; only an exception
                                                    ' counts as a failed insert.
                                                    If Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250) Then

                                                    End If
                                                Catch ex As Exception
                                                    Dim failMessage = BRDebug.ReportError($"adding Assignment for {item.HourDateTimeUtc} to '{setInfo.SetName}'", ex, True, False)
                                                    BRDebug.ExitMethod(DebugMode.Function, "Failed to write (with exception)")
                                                    Return New BooleanResult(ex) With {.FailMessage = failMessage}
                                                End Try
                                            End If
                                        Next
                                    End Using
                                    setOfChanges = Nothing
                                End If

                                ' The commit happens here, before IsEdited is cleared and history
                                ' is logged, so those steps reflect data already committed.
                                currentTransaction.Complete()
                                currentTransaction.Dispose()
                                'the Clock set has been written to the Database
                                If TypeOf setInfo Is ClockAssignmentSet Then
                                    ' Only a full set carries an edited flag, and it is cleared
                                    ' only after a successful commit.
                                    DirectCast(setInfo, ClockAssignmentSet).IsEdited = False
                                End If

                                ' The history entry is written outside the committed transaction,
                                ' under the ClockAssignments staff function, and uses ElementName
                                ' in its text.
                                MyriadDatabase.LogStationActionToHistory(AppAreaIdsEnum.EditMode, StaffFunctions.ClockAssignments, setInfo.StationId, String.Format(My.Resources.DatabaseResources.ClockAssignmentSetReferenceColon0Text, setInfo.ElementName), DirectoryEventStatusEnum.Modified)

                                BRDebug.ExitMethod(DebugMode.Function, "Success")
                                Return New BooleanResult(True)

                            Catch ex As Exception
                                ' Catches exceptions from the header command, the reference
                                ' conversion, the item inserts not caught above, and the commit.
                                ' The scope is then disposed uncompleted, so nothing written here
                                ' is kept.
                                Dim failMessage = BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.AddingNewClockAssignmentSet0ToDatabaseText, setToUpdate.SetName), ex, True, False)

                                BRDebug.ExitMethod(DebugMode.Function, "Failed to write (with exception)")
                                Return New BooleanResult(ex) With {.FailMessage = failMessage}
                            End Try
                        End Using

                    End Using

                Catch ex As Exception
                    ' Catches failures opening the connection and anything else escaping the
                    ' command block, including exceptions from disposing the connection.
                    Dim failMessage = BRDebug.ReportError($"getting an Async connection to the database to write the Clock Assignment Set '{setInfo.SetName}'", ex, True, False)
                    BRDebug.ExitMethod(DebugMode.Function, "Failed")
                    Return New BooleanResult(ex) With {.FailMessage = failMessage}
                End Try
            End Using
        Catch ex As Exception
            ' Catches failures creating the transaction scope, and exceptions raised when the
            ' scope is disposed on leaving its Using block.
            Dim failMessage = BRDebug.ReportError($"creating a connection to the database to save the Clock Assignment Set '{setInfo.SetName}'", ex, True, False)
            BRDebug.ExitMethod(DebugMode.Function, "Failed")
            Return New BooleanResult(ex) With {.FailMessage = failMessage}
        Finally

            ' Raised after success and after every handled failure alike, so listeners cannot tell
            ' from the event whether the write was saved.
            RaiseEvent ScheduleElementChanged(Me, ScheduleElementTypeEnum.ClockAssignmentSets, setInfo.ElementReference)
        End Try
    End Function

#End Region

#End Region
#End Region

End Class
End Namespace
