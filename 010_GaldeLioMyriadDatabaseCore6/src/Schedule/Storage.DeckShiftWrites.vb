' Replaces the stored deck shift rows for one station, item type, category number and shift type
' with the rows held in a CategoryDeckShifts object. WriteDeckShiftsAsync opens its own connection
' and transaction, deletes the existing rows that match those four keys, then inserts one row for
' each day and hour with a positive count. It commits only if every statement succeeded. Failures
' are reported through ReportError, which is given silentMode, and the method returns False
' instead of throwing, so True means the commit went through.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Media

Namespace Schedule

    Partial Public Class Storage
        Implements INotifyPropertyChanged

#Region "Deck Shifts"

        ''' <summary>
        ''' Asynchronously writes entire deck item shift collections to the database.
        ''' </summary>
        ''' <param name="shifts">The deck item shift collection to be written.</param>
        ''' <param name="silentMode">Whether or not to show error messages to the user.</param>
        Public Async Function WriteDeckShiftsAsync(
                                                    shifts As CategoryDeckShifts,
                                                    silentMode As Boolean) As Task(Of Boolean)

            EnterMethod2(DebugMode.Media, "")

            ' Without a database object no connection can be opened, so the method returns False
            ' without reporting anything to the user.
            If _MyriadDatabase Is Nothing Then
                ExitMethod2(DebugMode.Media, "No DB Object")
                Return False
            End If

            If shifts Is Nothing Then
                ExitMethod2(DebugMode.Media, "No items specified")
                Return False
            End If

            ' This outer handler catches failures in opening the connection or starting the
            ' transaction, plus anything the inner handlers let escape, such as a rollback that
            ' throws in the delete step.
            Try

                Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                    Using dbTransaction As SqlTransaction = connection.BeginTransaction
                        'Step 1:  Delete all of the existing deck shift entries for the station and category/lib number:

                        Try
                            ' All four key columns scope the delete, so rows for other shift types
                            ' or categories of the same station stay untouched. Because it runs
                            ' inside the transaction, the old rows come back if a later insert
                            ' fails.
                            Dim commandText = "DELETE FROM MediaDeckShifts WHERE StationId=@StationId AND ItemType=@itemType AND CategoryNumber=@categoryNumber AND ShiftType=@shiftType"

                            Dim deleteCommand As New SqlCommand(commandText, connection, dbTransaction)

                            deleteCommand.Parameters.Add("@StationId", SqlDbType.Int).Value = shifts.StationId
                            deleteCommand.Parameters.Add("@itemType", SqlDbType.Int).Value = shifts.ItemType
                            deleteCommand.Parameters.Add("@categoryNumber", SqlDbType.Int).Value = shifts.CategoryNumber
                            deleteCommand.Parameters.Add("@shiftType", SqlDbType.Int).Value = shifts.ShiftType

                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(deleteCommand, 5, 250)

                        Catch ex As Exception
                            ReportError(My.Resources.DatabaseResources.RemovingOldDeckShiftsFromDatabaseText, ex, silentMode, False)
                            ' Rolling back here means nothing from this call is kept.
                            dbTransaction.Rollback()
                            ExitMethod2(DebugMode.Media, "")
                            Return False
                        End Try

                        'Step 2:  Write the items schedule to the database:

                        Dim writeCommand As New SqlCommand(
                            "INSERT INTO [dbo].[MediaDeckShifts]
           ([StationId],[ItemType],[CategoryNumber],[ShiftType],[DayNumber],[HourNumber],[ShiftValue])
VALUES
           (@StationId, @ItemType, @CategoryNumber, @ShiftType, @DayNumber, @HourNumber, @ShiftValue)
", connection, dbTransaction)

                        ' The key parameters are bound once, and only the day, hour and value
                        ' change between rows, so one command serves every insert.
                        writeCommand.Parameters.Add("@StationId", SqlDbType.Int).Value = shifts.StationId
                        writeCommand.Parameters.Add("@itemType", SqlDbType.Int).Value = shifts.ItemType
                        writeCommand.Parameters.Add("@categoryNumber", SqlDbType.Int).Value = shifts.CategoryNumber
                        writeCommand.Parameters.Add("@ShiftType", SqlDbType.Int).Value = shifts.ShiftType

                        ' These are added without values and are filled in inside the loop before
                        ' each execution.
                        writeCommand.Parameters.Add("@DayNumber", SqlDbType.Int)
                        writeCommand.Parameters.Add("@HourNumber", SqlDbType.Int)
                        writeCommand.Parameters.Add("@ShiftValue", SqlDbType.Int)

                        For Each dayShift As DeckShiftPerDaySettings In shifts.DayShifts

                            For hourOfDay = 0 To 23

                                ' An hour is written only if the ItemCount list reaches it and its
                                ' count is positive. For example, a list of 10 entries can yield
                                ' rows for hours 0–9 at most, and a count of 0 produces no row, so
                                ' after the delete that hour has no stored entry. An empty
                                ' DayShifts just deletes, commits and returns True.
                                If dayShift.ItemCount.Count > hourOfDay AndAlso
                                    dayShift.ItemCount(hourOfDay) > 0 Then

                                    writeCommand.Parameters("@DayNumber").Value = dayShift.DayOfWeek
                                    writeCommand.Parameters("@HourNumber").Value = hourOfDay
                                    writeCommand.Parameters("@ShiftValue").Value = dayShift.ItemCount(hourOfDay)

                                    Try
                                        Await DatabaseMethods.ExecuteNonQueryRetryAsync(writeCommand, 5, 250)

                                    Catch ex As Exception
                                        ' The rollback is wrapped so that a failure in it cannot
                                        ' hide the insert error reported next.
                                        Try
                                            dbTransaction.Rollback()
                                        Catch ex2 As Exception
                                        End Try
                                        ReportError(My.Resources.DatabaseResources.WritingDeckItemShiftsToCategoryDeckText, ex, silentMode, False)
                                        Return False
                                    End Try

                                End If

                            Next

                        Next

                        'Step 3:  Commit all changes:
                        Try
                            ' The delete and all inserts become visible together here.
                            dbTransaction.Commit()
                            ExitMethod2(DebugMode.Media, "result: true")
                            Return True
                        Catch ex As Exception
                            ' If the commit throws, nothing is committed, and disposing the
                            ' SqlTransaction at the end of its Using block rolls back whatever is
                            ' still pending.
                            ReportError(My.Resources.DatabaseResources.SavingChangesToCategoryDeckShiftsText, ex, silentMode, False)
                            ExitMethod2(DebugMode.Media, "Failed")
                            Return False
                        End Try

                    End Using

                End Using

            Catch ex As Exception
                ' Reached when the connection or transaction could not be created, or when an
                ' unhandled error escaped the inner steps.
                ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToWriteChangesToDecksText, ex, silentMode, False)
                ExitMethod2(DebugMode.Media, "")
                Return False
            End Try

        End Function

#End Region

    End Class

End Namespace
