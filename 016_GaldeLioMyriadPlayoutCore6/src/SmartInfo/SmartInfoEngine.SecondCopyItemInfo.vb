' Fills in missing details on a SmartInfoItem in two stages, both parts of the partial
' SmartInfoEngine. FillBasicDatabaseInfoAsync opens at most one SQL connection, and only when a
' lookup needs it. It reuses that connection to find an artist id by name, the first ISRC for a
' media id, and a stored Wikipedia page for the selected artist. ReadInfoFromInternetAsync runs
' only when item downloading is enabled. For music items with a media id it first runs OneMusic
' lookups in parallel, then reads Wikipedia info, refreshes the display and sends timing telemetry
' through MetricsWatcher. Individual query failures are swallowed so later steps still run, and
' only cancellation escapes as an exception.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabaseBase
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace SmartInfo

    Partial Public Class SmartInfoEngine
        Implements INotifyPropertyChanged, IDisposable

        ''' <summary>
        ''' Returns False only when the item or the full database is missing, and True otherwise,
        ''' whether or not any lookup found anything; cancellation instead throws after the shared
        ''' connection is disposed.
        ''' </summary>
        Private Async Function FillBasicDatabaseInfoAsync(info As SmartInfoItem, ct As CancellationToken) As Task(Of Boolean)
            ' Basic DB maintenance of items (artists, Isrc, etc)
            If info Is Nothing Then Return False
            If _MyriadDatabaseFull Is Nothing Then Return False

            Dim softInfo As SmartInfoItem = info

            ' The lookups are gated on MyriadDatabaseBasic being set, but every connection is
            ' opened from _MyriadDatabaseFull.
            If MyriadDatabaseBasic IsNot Nothing Then
                ' Starts as Nothing and is opened by whichever block first needs it; later blocks
                ' reuse it, so one call opens at most one connection.
                Dim basicDatabaseConnection As SqlConnection = Nothing
                ' The name test is true for any non-empty string, since every non-empty string
                ' compares greater than "", and a Nothing name compares equal to "".
                If softInfo.SelectedArtistId = 0 And softInfo.SelectedArtistName > "" Then
                    ' No Existing or updated ArtistId, but artistname has been specified
                    If basicDatabaseConnection Is Nothing Then
                        Try
                            ' If opening fails, the connection stays Nothing and the block below
                            ' is silently skipped.
                            basicDatabaseConnection = Await _MyriadDatabaseFull.GetNewDbConnectionAsync(False).ConfigureAwait(False)
                        Catch ex As Exception
                        End Try
                    End If
                    If basicDatabaseConnection IsNot Nothing Then
                        Try
                            Dim sb1 As New StringBuilder("SELECT ArtistId FROM Artists")
                            sb1.Append(" WHERE ArtistName=@ArtistName")
                            Using cmd As New SqlCommand(sb1.ToString, basicDatabaseConnection)
                                cmd.Parameters.Add("@ArtistName", SqlDbType.NVarChar).Value = softInfo.SelectedArtistName
                                Try
                                    ' The id is written to the entry at SelectedArtistIndex; when
                                    ' no artist row matches, ExecuteScalarAsync yields Nothing and
                                    ' CInt turns that into 0, while a bad index or a DBNull value
                                    ' is caught and ignored.
                                    Dim art As ArtistInfo = softInfo.Artists(softInfo.SelectedArtistIndex)
                                    art.ArtistId = CInt(Await cmd.ExecuteScalarAsync(ct).ConfigureAwait(False))
                                Catch ex As Exception
                                End Try
                            End Using
                        Catch ex As Exception
                        End Try
                    End If
                End If
                ' Runs only for items that exist in the database (MediaId above zero) and still
                ' lack an ISRC.
                If softInfo.MediaId > 0 And String.IsNullOrWhiteSpace(softInfo.ISRC) Then
                    ' Ensure that we have isrc for item present in database
                    If basicDatabaseConnection Is Nothing Then
                        Try
                            basicDatabaseConnection = Await _MyriadDatabaseFull.GetNewDbConnectionAsync(False).ConfigureAwait(False)
                        Catch ex As Exception
                        End Try
                    End If
                    If basicDatabaseConnection IsNot Nothing Then
                        Try
                            Dim sb3 As New StringBuilder("SELECT TOP (1) [ISRC] FROM [MediaCopyright] WHERE MediaId=@MediaId ORDER BY StartOffset Asc;")
                            Using cmd As New SqlCommand(sb3.ToString, basicDatabaseConnection)
                                cmd.Parameters.AddWithValue("@MediaId", softInfo.MediaId)
                                Try
                                    Dim selInfo As SmartInfoItem = softInfo
                                    selInfo.ISRC = Convert.ToString(Await cmd.ExecuteScalarAsync(ct).ConfigureAwait(False))
                                Catch ex As Exception
                                End Try
                            End Using
                        Catch ex As Exception
                        End Try
                    End If
                End If
                ' Checked between phases so the connection is disposed before the cancellation
                ' exception leaves the method.
                If ct.IsCancellationRequested Then
                    If basicDatabaseConnection IsNot Nothing Then basicDatabaseConnection.Dispose()
                    ct.ThrowIfCancellationRequested()
                End If
                ' Read info for artists from external info database
                If softInfo.SelectedArtistId > 0 AndAlso softInfo.WikipediaPage = "" Then
                    ' Do this call only if we have valid selected artistId and we have no current wikipage
                    If basicDatabaseConnection Is Nothing Then
                        Try
                            basicDatabaseConnection = Await _MyriadDatabaseFull.GetNewDbConnectionAsync(False).ConfigureAwait(False)
                        Catch ex As Exception
                        End Try
                    End If
                    If basicDatabaseConnection IsNot Nothing Then
                        Try
                            Dim sb1 As New StringBuilder("SELECT ExternalInfoType,Information FROM ArtistsExternalInfo")
                            sb1.Append(" WHERE ArtistId=@ArtistId")
                            Using cmd As New SqlCommand(sb1.ToString, basicDatabaseConnection)
                                cmd.Parameters.Add("@ArtistId", SqlDbType.Int).Value = softInfo.SelectedArtistId
                                Try
                                    ' The reader comes from a retry helper, so a transient failure
                                    ' here does not at once skip the artist's external info.
                                    Using rdr As SqlDataReader = Await ExecuteReaderRetryAsync(cmd, ct, 5, 250).ConfigureAwait(False)
                                    While Await rdr.ReadAsync(ct).ConfigureAwait(False)
                                        ' Rows of type OneMusic and ArtistData are read but
                                        ' ignored; only Wikipedia rows change the item.
                                        Dim ty As ExternalInfoTypesEnum = SafeItem(Of ExternalInfoTypesEnum)(rdr, "ExternalInfoType", 0)
                                        Select Case ty
                                            Case ExternalInfoTypesEnum.OneMusic
                                            Case ExternalInfoTypesEnum.ArtistData
                                            Case ExternalInfoTypesEnum.Wikipedia
                                                ' Artist wiki info from quick Query to DB (eg on selected artist change)
                                                ' NOT last wiki info from last music queued
                                                If softInfo.WikipediaPage = "" Then
                                                    ' Because of the empty-page guard, the first
                                                    ' Wikipedia row with non-empty information wins and
                                                    ' later rows are skipped.
                                                    softInfo.WikipediaPage = SafeItem(rdr, "information", "")
                                                    ' Marks that the page came from the database rather
                                                    ' than from a download.
                                                    If softInfo.WikipediaPage > "" Then softInfo.WikipediaPageSavedInDatabase = True
                                                End If
                                        End Select
                                    End While
                                    End Using
                                Catch ex As Exception
                                End Try
                            End Using
                        Catch ex As Exception
                        End Try
                        ' A second cancellation check after the external-info read, again
                        ' disposing the connection before throwing.
                        If ct.IsCancellationRequested Then
                            basicDatabaseConnection.Dispose()
                            ct.ThrowIfCancellationRequested()
                        End If
                    End If
                End If
                ' Normal exit path; the connection is closed and disposed here whether or not any
                ' block used it successfully.
                If basicDatabaseConnection IsNot Nothing Then
                    basicDatabaseConnection.Close()
                    basicDatabaseConnection.Dispose()
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Returns False when downloading is off, when cancellation is already requested or when
        ''' the item is Nothing; otherwise returns True after the lookups finish or cancellation
        ''' stops the wait.
        ''' </summary>
        Private Async Function ReadInfoFromInternetAsync(info As SmartInfoItem, ct As CancellationToken, silentMode As Boolean) As Task(Of Boolean)
            ' Downloading needs both a settings object and _DownloadItemInformation; when it is
            ' off, an item left in the Updating state is set to Disabled so its progress indicator
            ' stops.
            If Not (_Settings IsNot Nothing AndAlso _DownloadItemInformation) Then
                If info.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Updating Then
                    ' One Music is switched off, and we were in the process of updating - stop spinning
                    info.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Disabled
                End If
                Return False
            End If

            If ct.IsCancellationRequested Then Return False

            Dim downloadStopwatch As Stopwatch = Stopwatch.StartNew

            If info Is Nothing Then Return False

            Dim sendTelemetryEvents As Boolean = False

            Dim telemetryProperties As New Dictionary(Of String, String)
            ' Telemetry properties are gathered as strings and sent once at the end, only if some
            ' lookup actually ran.
            telemetryProperties.Add("itemType", info.ItemType.EnumName)

            ' We don't immediately check for Music type, as we might want to access wikipages later for other types

            If info.ItemType = MyriadItemTypes.Music And info.MediaId > 0 Then
                ' Also needed for OneMusic - Check for ISRC, wiki and image
                sendTelemetryEvents = True

                ' The OneMusic wiki lookup is started only when the item has no Wikipedia page
                ' yet.
                Dim wikipediaPageNeeded As Boolean = String.IsNullOrWhiteSpace(info.WikipediaPage)
                Dim imagesNeeded As Boolean
                Dim yearNeeded As Boolean
                Dim isrcNeeded As Boolean


                Dim wikipediaTask As Task(Of Boolean) = Nothing
                Dim getImagesFromOneMusicTask As Task(Of Boolean) = Nothing
                Dim tasks As New List(Of Task)()

                Dim stopwatch2 As Stopwatch = Stopwatch.StartNew()

                If wikipediaPageNeeded Then
                    telemetryProperties.Add("wikipediaPageNeeded", wikipediaPageNeeded.ToString)
                    ' Task.Run puts the wiki lookup on the thread pool so it runs in parallel with
                    ' the OneMusic database lookup; both work on the same item.
                    wikipediaTask = Task.Run(Function() GetWikiInfoFromOneMusicAsync(info, True, ct))
                    tasks.Add(wikipediaTask)
                End If

                ' Images are wanted only when auto-download is enabled and the item has no image
                ' locations, whether the list is Nothing or empty.
                imagesNeeded = (_Settings.AutoDownloadImages And
                    (info.ImageLocations Is Nothing OrElse info.ImageLocations.Count = 0))
                yearNeeded = (info.Year = 0)
                isrcNeeded = String.IsNullOrWhiteSpace(info.ISRC)
                ' One database lookup covers year, images and ISRC; for example, an item with a
                ' known year, an ISRC and existing images starts no task.
                If yearNeeded Or imagesNeeded Or isrcNeeded Then

                    telemetryProperties.Add("imagesNeeded", imagesNeeded.ToString)
                    telemetryProperties.Add("yearNeeded", yearNeeded.ToString)
                    getImagesFromOneMusicTask = Task.Run(Function() GetInfoFromOneMusicDatabaseAsync(info, ct))
                    tasks.Add(getImagesFromOneMusicTask)
                End If
                If tasks.Count > 0 Then
                    ' Both OneMusic lookups must finish before the Wikipedia read, which can then
                    ' use a page the wiki lookup just found.
                    Await Task.WhenAll(tasks)
                End If
                stopwatch2.Stop()
                ' The elapsed milliseconds are stored in the string dictionary through an implicit
                ' conversion to text.
                telemetryProperties("ReadInfoFromOneMusicDuration") = stopwatch2.ElapsedMilliseconds

            End If

            Dim readWikipageTasks As New List(Of Task)

            ' Wikipedia is read for every music item, and for other item types only when they
            ' already carry a page; all other items are set to level None.
            If info.ItemType = MyriadItemTypes.Music Or info.WikipediaPage > "" Then
                sendTelemetryEvents = True
                telemetryProperties.Add("ReadWikipediaPageNeeded", True.ToString)
                ' Called directly rather than through Task.Run, so the call runs on the current
                ' context until its first await.
                Dim readWikipageTask As Task(Of Boolean) = ReadWikipediaInfoAsync(info, ct, silentMode)
                readWikipageTasks.Add(readWikipageTask)
            Else
                info.WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.None
            End If


            ' Each completed read is removed and triggers a display refresh; cancellation ends the
            ' wait without awaiting any task still running.
            Do Until readWikipageTasks.Count = 0 Or ct.IsCancellationRequested
                Try
                    Dim waitTask As Task = Await Task.WhenAny(readWikipageTasks)
                    If ct.IsCancellationRequested Then Exit Do
                    If waitTask.IsCompleted Then
                        ' One task has completed
                        ' Refresh Display as needed
                        readWikipageTasks.Remove(waitTask)
                        TriggerSmartInfoUpdated()
                    End If
                Catch ex As Exception
                End Try
                ' Leaves the loop once every remaining task has completed, even if it was not the
                ' one WhenAny returned.
                If readWikipageTasks.Where(Function(t) Not t.IsCompleted).Count = 0 Then
                    Exit Do
                End If
            Loop
            downloadStopwatch.Stop()
            ' The total time covers the OneMusic phase and the Wikipedia phase together.
            telemetryProperties("timeTaken") = downloadStopwatch.ElapsedMilliseconds
            ' Events are sent only when a music-item lookup or a Wikipedia read took place.
            If sendTelemetryEvents Then
                MetricsWatcher.TrackEvent("ReadInfoFromInternet", telemetryProperties, Nothing)
            End If
            Return True
        End Function

    End Class

End Namespace
