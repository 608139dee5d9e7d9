' Runs an hourly database housekeeping pass that removes old records. DoHouseKeepingAsync decides
' whether a run is due, using the shared _IsHousekeeping flag and _LastHousekeepingUtc. It then
' purges orphaned edit history, followed by each story category and each bulletin category, in
' that order. Progress and failures are reported through the HouseKeeping events.
#Region " Imports "

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums

#End Region

Namespace MyriadNewsDatabaseCore6.Database
    Partial Public Class NewsDatabase
        Implements INotifyPropertyChanged, INewsDatabase

#Region " Methods "

        Public Async Function DoHouseKeepingAsync(silentMode As Boolean) As Task Implements INewsDatabase.DoHouseKeepingAsync
            If Me._IsHousekeeping Then Exit Function
            ' Skips a run already made this hour. For example, a last run at 14:20 with the time
            ' now 14:40 on the same day number exits, while 15:15 proceeds.
            If Me._LastHousekeepingUtc.HasValue AndAlso
                Me._LastHousekeepingUtc.Value.Day = DateTime.UtcNow.Day Then
                If Me._LastHousekeepingUtc.Value.TimeOfDay.Hours >= DateTime.UtcNow.TimeOfDay.Hours Then Exit Function
            End If

            'Do housekeeping between the hours of 10 minutes past the hour and 10 minutes to the hour.
            If DateTime.UtcNow.TimeOfDay.Minutes <= 10 Then Exit Function
            ' Together with the check above, this allows a start only at minutes 11 through 49 of
            ' the hour.
            If DateTime.UtcNow.TimeOfDay.Minutes >= 50 Then Exit Function

            ' The flag is set before the Try block and cleared in Finally, so it stops overlapping
            ' calls and is released even on failure.
            Me._IsHousekeeping = True

            Try
            RaiseEvent HouseKeepingStarted(Me, EventArgs.Empty)

            'Purge the edit history of old and deleted records.
            Await DoHouseKeepingEditHistoryAsync().ConfigureAwait(False)

            'Purge stories.
            For Each pCat As Category In Me.DatabaseSettings.StoryCategories
                ' Only the story purge receives silentMode; the bulletin purge below does not.
                Await DoHouseKeepingCategoryAsync(pCat, silentMode).ConfigureAwait(False)
            Next

            'Purge bulletin stories.
            For Each pCat As Category In Me.DatabaseSettings.BulletinCategories
                Await DoHouseKeepingBulletinCategoryAsync(pCat).ConfigureAwait(False)
            Next

            RaiseEvent HouseKeepingFinished(Me, EventArgs.Empty)

            ' The timestamp is written only after every step succeeds, so a failed pass can run
            ' again later in the same hour.
            Me._LastHousekeepingUtc = DateTime.UtcNow
            Catch pEx As Exception
                ' The exception is logged and not rethrown, so callers always see the task
                ' complete normally.
                AppendException2(pEx)
            Finally
                Me._IsHousekeeping = False
            End Try
        End Function

        Private Async Function DoHouseKeepingEditHistoryAsync() As Task
            'Delete history records over 1 year old that refer to a Story Item that is no longer in the database.
            'This is to eliminate orphaned histiory records.
            Dim pSQL As String
            Dim pRet As Integer
            Dim pTotalItems As Integer

            RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(NewsItemTypeEnum.Story, 0, "Purging Story edit history", Nothing))

            ' Deletes at most 50000 rows per statement, and the loop below repeats it until
            ' nothing is left.
            pSQL = "DELETE TOP (50000) e FROM EditHistory e LEFT OUTER JOIN"
            pSQL &= " Stories s ON e.ItemReference = s.Reference"
            pSQL &= " WHERE (e.ItemType = @ItemType) And (e.ActionDateUtc <= DATEADD(yy, -1, GETUTCDATE()))"
            ' The LEFT JOIN with a NULL reference selects only history rows whose story no longer
            ' exists.
            pSQL &= " AND s.Reference IS NULL"

            Try
                Using pConn As SqlConnection = Await Me.GetNewDbConnectionAsync
                    Do
                        ' Each batch gets a new command on the same open connection, so the
                        ' parameter is added again every time.
                        Using pCmd As New SqlCommand(pSQL, pConn)
                            pCmd.Parameters.AddWithValue("@ItemType", CInt(NewsItemTypeEnum.Story))
                            pRet = Await DatabaseMethods.ExecuteNonQueryRetryAsync(pCmd, 5, 250)
                        End Using
                        ' With 120000 orphans, the batches delete 50000, 50000 and 20000, then 0
                        ' ends the loop after four executions with a total of 120000.
                        If pRet <= 0 Then Exit Do
                        pTotalItems += pRet
                        RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(NewsItemTypeEnum.Story, 0, $"Purging edit history ({pTotalItems} {Pluralise("item", pTotalItems)})", Nothing))
                    Loop
                End Using

            Catch pEx As Exception
                ' A failure here ends only the story phase, because the bulletin phase below has
                ' its own Try block.
                AppendException2(pEx)
                RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(NewsItemTypeEnum.Story, 0, "Purging edit history", pEx))
            End Try

            'Purge bulletin history
            pTotalItems = 0

            ' The same statement runs again with the Bulletin item type, joined to the Bulletins
            ' table, and a fresh total.
            pSQL = pSQL.Replace(" Stories s ", " Bulletins s ")
            RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(NewsItemTypeEnum.Bulletin, 0, "Purging Bulletin edit history", Nothing))

            Try
                Using pConn As SqlConnection = Await Me.GetNewDbConnectionAsync
                    Do
                        Using pCmd As New SqlCommand(pSQL, pConn)
                            pCmd.Parameters.AddWithValue("@ItemType", CInt(NewsItemTypeEnum.Bulletin))
                            pRet = Await DatabaseMethods.ExecuteNonQueryRetryAsync(pCmd, 5, 250)
                        End Using
                        ' The same batching rule applies here: a batch that deletes no rows ends
                        ' the loop.
                        If pRet <= 0 Then Exit Do
                        pTotalItems += pRet
                        RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(NewsItemTypeEnum.Bulletin, 0, $"Purging Bulletin edit history ({pTotalItems} {Pluralise("item", pTotalItems)})", Nothing))
                    Loop
                End Using

            Catch pEx As Exception
                AppendException2(pEx)
                ' The event carries the exception so listeners can show which phase failed.
                RaiseEvent HouseKeepingCategory(Me, New HousekeepingEventArgs(NewsItemTypeEnum.Bulletin, 0, "Purging Bulletin edit history", pEx))
            End Try

        End Function

#End Region

    End Class

End Namespace
