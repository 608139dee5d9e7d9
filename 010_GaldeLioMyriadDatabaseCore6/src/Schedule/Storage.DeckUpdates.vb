' Reorders category decks stored in the MediaDeck table and writes per-item scheduling data back
' to it. ShuffleDeckItemsAsync and SquashDeckAsync each read the media IDs of one deck. They build
' a list of (media ID, position) pairs spaced DECK_ITEM_SPACING apart and hand it to
' UpdateDeckPositionsInternalAsync, which updates every row inside one transaction on the caller's
' connection. CheckAndRebuildDeckIfNeededAsync reads a station setting to decide whether
' CheckDeckIntegrityAsync runs at all. WriteDeckItemSchedulingChangesAsync writes the full set of
' scheduling columns in its own transaction and clears each item's SaveNeeded flag only after the
' commit. Every public method returns a failure value when _MyriadDatabase is Nothing, and errors
' are reported through ReportError using silentMode.
Imports System.ComponentModel
Imports System.Data.SqlClient

Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Helpers

Imports GaldeLio.MyriadDatabaseCore6.Extensions
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.MediaCategories

Namespace Schedule

    Partial Public Class Storage
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Shuffles the items in a deck of media items by changing the order in which they will be cycled
        ''' </summary>
        ''' <param name="stationId">Unique ID of the station on which to shuffle the deck</param>
        ''' <param name="itemType">Type of items contained in the deck</param>
        ''' <param name="categoryNumber">Number of the deck items category (decks are divided by category)</param>
        ''' <param name="silentMode">True to show low error reporting via text to speech only, false to show full error reporting via dialog boxes</param>
        ''' <returns>The new deck order, or Nothing on failure</returns>
        Public Async Function ShuffleDeckItemsAsync(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer, silentMode As Boolean) As Task(Of List(Of Tuple(Of Integer, Integer)))

            DebugMode.EnterMethod()

            ' Without a database object the result is Nothing, which differs from the empty list
            ' returned when the deck has no rows or when saving the new positions fails.
            If _MyriadDatabase Is Nothing Then

                DebugMode.ExitMethod("No DB Object")

                Return Nothing

            End If

            Try

                ' The same connection is passed later to UpdateDeckPositionsInternalAsync; the
                ' reader's Using block closes it before that transaction starts on this
                ' connection.
                Using cn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                    ' No ORDER BY is needed because the IDs are put into random order before any
                    ' position is assigned.
                    Dim cmdText As String = "SELECT [MediaID] FROM [MediaDeck] WHERE StationId=@stationId AND ItemType=@itemType AND CategoryNumber=@categoryNumber"

                    Dim ids As New List(Of Integer)

                    Using cmd As New SqlCommand(cmdText, cn)

                        cmd.Parameters.AddWithValue("@stationid", stationId)
                        cmd.Parameters.AddWithValue("@itemType", CInt(itemType))
                        cmd.Parameters.AddWithValue("@categoryNumber", categoryNumber)

                        Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd)

                            Do While Await reader.ReadAsync()

                                ' The column is read as "MediaId" although the query selects
                                ' MediaID; SqlDataReader's name lookup falls back to a
                                ' case-insensitive match.
                                ids.Add(CInt(reader("MediaId")))

                            Loop

                        End Using

                    End Using

                    Dim newDeck As New List(Of Tuple(Of Integer, Integer))

                    ' An empty deck skips the update entirely and returns an empty list.
                    If ids.Count > 0 Then

                        ' The positions below follow the order ids has after RandomizeList, so
                        ' that order becomes the new cycling order.
                        RandomizeList(ids)

                        ' Positions start at one spacing step and grow by one step per item; with
                        ' a spacing of 10, three IDs get positions 10, 20 and 30.
                        Dim pos = DECK_ITEM_SPACING

                        For Each id In ids

                            newDeck.Add(New Tuple(Of Integer, Integer)(id, pos))

                            pos += DECK_ITEM_SPACING

                        Next

                        ' On a failed write the list is emptied, so the caller gets no order that
                        ' was not actually stored; the helper has already rolled back or failed to
                        ' commit.
                        If Await UpdateDeckPositionsInternalAsync(cn, stationId, itemType, categoryNumber, newDeck, silentMode) = False Then

                            newDeck.Clear()

                        End If

                    End If

                    ' The logged count is the number of rows read, even when saving failed.
                    DebugMode.ExitMethod("updated " & ids.Count)

                    Return newDeck

                End Using

            Catch ex As Exception

                ' Catches failures in opening the connection, in reading the deck, and any
                ' exception that escapes the update helper, such as BeginTransaction failing.
                ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToShuffleSchedulingDecksText, ex, silentMode)

                DebugMode.ExitMethod()

                Return Nothing

            End Try

        End Function

        ''' <summary>
        ''' Closes the gaps in a deck: keeps the current order and renumbers positions one spacing step apart
        ''' </summary>
        ''' <returns>True if successful</returns>
        Public Async Function SquashDeckAsync(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer, silentMode As Boolean) As Task(Of Boolean)

            If _MyriadDatabase Is Nothing Then Return False

            Try

                Using cn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                    Dim newDeck As New List(Of Tuple(Of Integer, Integer))

                    ' Ordering by the stored Position keeps the existing relative order, so only
                    ' the gaps between items change.
                    Using cmd As New SqlCommand("SELECT [MediaID] FROM [MediaDeck] WHERE StationId=@stationId AND ItemType=@itemType AND CategoryNumber=@categoryNumber ORDER BY Position", cn)

                        cmd.Parameters.AddWithValue("@stationid", stationId)
                        cmd.Parameters.AddWithValue("@itemType", CInt(itemType))
                        cmd.Parameters.AddWithValue("@categoryNumber", categoryNumber)

                        Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd)

                            Do While Await reader.ReadAsync()

                                ' The position is computed from Count before the Add, so the first
                                ' row gets one spacing step; with a spacing of 10, stored
                                ' positions 5, 40, 41 become 10, 20, 30.
                                newDeck.Add(New Tuple(Of Integer, Integer)(CInt(reader("MediaId")), (newDeck.Count + 1) * DECK_ITEM_SPACING))

                            Loop

                        End Using

                    End Using

                    ' OrElse short-circuits: an empty deck counts as success without opening a
                    ' transaction.
                    Return newDeck.Count = 0 OrElse Await UpdateDeckPositionsInternalAsync(cn, stationId, itemType, categoryNumber, newDeck, silentMode)

                End Using

            Catch ex As Exception

                ' The error text names the item type through its enum description.
                ReportError(String.Format(My.Resources.DatabaseResources.Squashing0DecksText, EnumDescription(itemType)), ex, silentMode)

                Return False

            End Try

        End Function

        ''' <summary>
        ''' Runs the deck integrity check when the station's "...CategoryDecks.RebuildNeeded" setting asks for it
        ''' (the check clears the setting once done)
        ''' </summary>
        Public Async Function CheckAndRebuildDeckIfNeededAsync(stationId As Integer, itemType As MediaItemTypes, silentMode As Boolean) As Task(Of Boolean)

            If _MyriadDatabase Is Nothing Then Return False

            ' If no shared playout log is available, the setting cannot be read and the integrity
            ' check runs unconditionally.
            Dim playoutLog As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(stationId, silentMode)

            ' The setting name is "SongCategoryDecks.RebuildNeeded" for songs and
            ' "LinkCategoryDecks.RebuildNeeded" for any other item type; a value of 0 means no
            ' rebuild is requested, so the method returns True without checking.
            If playoutLog IsNot Nothing AndAlso playoutLog.StationSettings.NumericSetting($"{If(itemType = MediaItemTypes.Song, "Song", "Link")}CategoryDecks.RebuildNeeded", UpdateSettingFlags.RetainLowestValue) = 0 Then Return True

            Return Await CheckDeckIntegrityAsync(stationId, itemType, silentMode)

        End Function

        ''' <summary>
        ''' Writes changes to the positions of deck items
        ''' </summary>
        ''' <param name="items">List of media IDs and their new positions to save</param>
        ''' <param name="silentMode">True to show low error reporting via text to speech only, false to show full error reporting via dialog boxes</param>
        ''' <returns>True if successful</returns>
        Private Async Function UpdateDeckPositionsInternalAsync(cn As SqlConnection, stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer, items As List(Of Tuple(Of Integer, Integer)), silentMode As Boolean) As Task(Of Boolean)

            ' The caller owns the connection and this method owns the transaction, which is
            ' disposed when the method leaves this block, whether by return or by exception.
            Using tx = cn.BeginTransaction

                ' One command is reused for every row; the station, type and category parameters
                ' are fixed, and only the media ID and position change per item.
                Using cmd As New SqlCommand("UPDATE [MediaDeck] SET Position=@position WHERE StationId=@stationId AND ItemType=@itemType AND CategoryNumber=@categoryNumber AND MediaId=@mediaId", cn, tx)

                    cmd.Parameters.AddWithValue("@stationid", stationId)
                    cmd.Parameters.AddWithValue("@itemType", CInt(itemType))
                    cmd.Parameters.AddWithValue("@categoryNumber", categoryNumber)
                    cmd.Parameters.Add("@mediaid", SqlDbType.Int)
                    cmd.Parameters.Add("@position", SqlDbType.Int)

                    For Each item In items

                        cmd.Parameters("@mediaId").Value = item.Item1
                        cmd.Parameters("@position").Value = item.Item2

                        Try

                            ' Only an exception counts as a failure here; the call's result is not
                            ' acted on, so a row that matches nothing does not stop the loop.
                            If Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd) Then

                                'Nothing to do

                            End If

                        Catch ex As Exception

                            ' The rollback has its own Try so that an error while rolling back
                            ' does not replace the original exception, which is the one reported.
                            Try

                                tx.Rollback()

                            Catch exInt As Exception

                            End Try

                            ReportError(My.Resources.DatabaseResources.ShufflingDeckText, ex, silentMode)

                            Return False

                        End Try

                    Next

                End Using

                ' The commit happens only after every row is written, so a failure on any row
                ' leaves none of the new positions stored.
                Try

                    tx.Commit()

                    Return True

                Catch ex As Exception

                    ReportError(My.Resources.DatabaseResources.SavingChangesToDeckOrderText, ex, silentMode)

                    Return False

                End Try

            End Using

        End Function

        ''' <summary>
        ''' Writes changes to the position and test counts for deck items
        ''' </summary>
        ''' <param name="items">List of deck items to save</param>
        ''' <param name="silentMode">True to show low error reporting via text to speech only, false to show full error reporting via dialog boxes</param>
        ''' <returns>True if successful</returns>
        Public Async Function WriteDeckItemSchedulingChangesAsync(items As List(Of MediaDeckItem), silentMode As Boolean) As Task(Of Boolean)

            DebugMode.EnterMethod()

            If _MyriadDatabase Is Nothing Then

                DebugMode.ExitMethod("No DB Object")

                Return False

            End If

            ' A Nothing list is treated as a failure, while an empty list is a success that needs
            ' no database work.
            If items Is Nothing Then

                DebugMode.ExitMethod("No items specified")

                Return False

            End If

            If items.Count = 0 Then

                DebugMode.ExitMethod("No items to write")

                Return True

            End If

            Try

                Using cn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                    ' All items are written in one transaction, so either every item's changes are
                    ' stored or none are.
                    Using tx = cn.BeginTransaction()

                        Using cmd As New SqlCommand("UPDATE [MediaDeck]
        SET [Position] = @Position
            ,[CurTimesTested] = @CurTimesTested
            ,[AvgTimesTestedBeforeSchedule] = @AvgTimesTestedBeforeSchedule
            ,[NumTimesInAverage] = @NumTimesInAverage
            ,[CurTimesPlayed] = @CurTimesPlayed
WHERE StationId=@stationId AND ItemType=@itemType AND CategoryNumber=@categoryNumber AND MediaId=@mediaId", cn, tx)

                            ' Every parameter, including the deck key columns, is declared once
                            ' without a value, because each item supplies its own key values.
                            cmd.Parameters.Add("@stationid", SqlDbType.Int)
                            cmd.Parameters.Add("@itemType", SqlDbType.Int)
                            cmd.Parameters.Add("@categoryNumber", SqlDbType.Int)
                            cmd.Parameters.Add("@mediaid", SqlDbType.Int)
                            cmd.Parameters.Add("@position", SqlDbType.Int)
                            cmd.Parameters.Add("@CurTimesTested", SqlDbType.Int)
                            cmd.Parameters.Add("@AvgTimesTestedBeforeSchedule", SqlDbType.Int)
                            cmd.Parameters.Add("@NumTimesInAverage", SqlDbType.Int)
                            cmd.Parameters.Add("@CurTimesPlayed", SqlDbType.Int)

                            For Each item In items

                                ' The station, type and category come from each item, so one call
                                ' may update rows from different decks.
                                cmd.Parameters("@stationid").Value = item.StationId
                                cmd.Parameters("@itemType").Value = CInt(item.ItemType)
                                cmd.Parameters("@categoryNumber").Value = item.CategoryNumber
                                cmd.Parameters("@mediaId").Value = item.MediaId
                                cmd.Parameters("@position").Value = item.Position
                                cmd.Parameters("@CurTimesTested").Value = item.CurTimesTested
                                cmd.Parameters("@AvgTimesTestedBeforeSchedule").Value = item.AvgTimesTestedBeforeSchedule
                                cmd.Parameters("@NumTimesInAverage").Value = item.NumTimesInAverage
                                cmd.Parameters("@CurTimesPlayed").Value = item.CurTimesPlayed

                                Try

                                    If Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd) Then

                                        'Nothing to do

                                    End If

                                Catch ex As Exception

                                    ' The rollback has its own Try so that an error while rolling
                                    ' back does not replace the exception that is reported; the
                                    ' method then returns False with every SaveNeeded flag
                                    ' unchanged.
                                    Try

                                        tx.Rollback()

                                    Catch exInt As Exception

                                    End Try

                                    ReportError(My.Resources.DatabaseResources.WritingDeckItemChangesToCategoryDeckText, ex, silentMode)

                                    Return False

                                End Try

                            Next

                        End Using

                        Try

                            tx.Commit()

                            ' SaveNeeded is cleared only after a successful commit; on any failure
                            ' the items keep their flag.
                            For Each item In items

                                item.SaveNeeded = False

                            Next

                            DebugMode.ExitMethod("result: true")

                            Return True

                        Catch ex As Exception

                            ' A commit failure leaves the SaveNeeded flags set and the rows
                            ' unchanged in the database.
                            ReportError(My.Resources.DatabaseResources.SavingChangesToCategoryDeckText, ex, silentMode)

                            DebugMode.ExitMethod("Failed")

                            Return False

                        End Try

                    End Using

                End Using

            Catch ex As Exception

                ' Catches failures in opening the connection or starting the transaction, which
                ' happen before any item is written.
                ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToWriteChangesToDecksText, ex, silentMode)

                DebugMode.ExitMethod()

                Return False

            End Try

        End Function

    End Class

End Namespace
