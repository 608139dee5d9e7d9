' Refreshes the unplayed items of a station's shared playout log from their current media records,
' one hour at a time across a requested range. The constructor binds the refresher to a database,
' a station and the shared log. RefreshLogAsync then reads each hour's eligible items and compares
' each one with the media item fetched or cached for its MediaId. It writes back only items whose
' title, artists, notes, attributes, length or type differ, then recalculates the hour's start
' times. Progress, cancellation and a telemetry event are reported along the way, and failures
' inside the refresh come back as a BooleanResult rather than being thrown.
Namespace Scheduling
    Public Class LogRefresher
        ''' <summary>
        ''' Metrics watcher bound to this instance; used only to record the RefreshLog telemetry
        ''' event after an uncancelled run.
        ''' </summary>
        Private ReadOnly _ObjectWatcher As New GaldeLio.Common6.Metrics.ObjectWatcher(Me)

        Public ReadOnly MyriadDatabase As MyriadDatabase
        Public ReadOnly StationId As Integer
        ''' <summary>
        ''' Resolved on first use by asking the database for the station's attributes id, so runs
        ''' that touch no song, spot, jingle or voicetrack items never pay for the lookup; later
        ''' reads return the cached value.
        ''' </summary>
        Public ReadOnly Property AttributesStationId As Lazy(Of Integer)

        Public ReadOnly PlayoutLog As MyriadLog
        Public ReadOnly CurrentUser As MyriadUser

        ''' <summary>
        ''' Private parameterless constructor stops callers creating an instance without a database,
        ''' station and log.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Sub New(database As MyriadDatabase, stationId As Integer, currentUser As MyriadUser)
            Me.MyriadDatabase = database
            Me.StationId = stationId
            Me._AttributesStationId = New Lazy(Of Integer)(Function() Me.MyriadDatabase.GetStationAttributesId(Me.StationId))

            ' The shared playout log is obtained once here; every hour read, item write and
            ' start-time update in RefreshLogAsync goes through this one instance.
            Me.PlayoutLog = Me.MyriadDatabase.GetSharedPlayoutLog(Me.StationId, True)

            Me.CurrentUser = currentUser
        End Sub

        ''' <summary>
        ''' Returns a failed result for null params. Otherwise it loops from FirstHourUtc while the
        ''' current hour is not after LastHourUtc, so a LastHourUtc earlier than FirstHourUtc
        ''' processes nothing and still returns success. Exceptions, including the
        ''' OperationCanceledException raised by the token, are caught and returned as a failed
        ''' result carrying the exception.
        ''' </summary>
        Public Async Function RefreshLogAsync(params As LogRefreshParams, ct As Threading.CancellationToken) As Task(Of Common6.BooleanResult)
            ___BRDebug.EnterMethod2(DebugMode.Database, "", "RefreshLogAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\LogRefresher.vb", 47)
            ' Checked before the Try so the Finally block can read params.Progress without testing
            ' params for Nothing.
            If params Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Database, "No Params", "RefreshLogAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\LogRefresher.vb", 50)
                Return New Common6.BooleanResult(False, My.Resources.DatabaseResources.NoParametersSuppliedText)
            End If

            Dim result As Common6.BooleanResult = Nothing
            Dim sw As Stopwatch = Stopwatch.StartNew

            Try
                Dim itemsUpdatedCount As Integer = 0
                Dim hoursRefreshedCount As Integer = 0

                ' One connection is opened for the whole refresh and passed to every WriteItem; it
                ' is disposed when the loop ends or an exception escapes.
                Using cn = Await Me.MyriadDatabase.GetNewDbConnectionAsync(False)
                    ' Caps the media item cache at 200 entries; once full, further distinct media
                    ' items are still refreshed but fetched from the database every time they
                    ' appear.
                    Const BATCHSIZE As Integer = 200

                    ' Restricts reads to songs, spots, promos, jingles, voicetracks and images
                    ' that have not yet played, so played items keep their stored data. Type
                    ' values are formatted with the invariant culture so the SQL list is plain
                    ' integers separated by commas.
                    Dim logItemsClause = $" {Me.PlayoutLog.TableName}.[{NameOf(LogItem.ItemType)}] IN ({Join(Array.ConvertAll({MyriadItemTypes.Song, MyriadItemTypes.Spot, MyriadItemTypes.Promo, MyriadItemTypes.Jingle, MyriadItemTypes.Voicetrack, MyriadItemTypes.Image}, Function(v) v.ToInvariantString), ",")}) AND {Me.PlayoutLog.TableName}.[PlayedDateUtc] IS NULL"

                    Dim currentDateUtc As Date = params.FirstHourUtc
                    ' Clamped to at least one hour so the progress division never divides by zero;
                    ' for example First = Last = 10:00 gives 1, and the single hour reports 0% and
                    ' then item fractions up to just under 100%.
                    Dim durationHours As Double = Math.Max(1, (params.LastHourUtc - params.FirstHourUtc).TotalHours)
                    ' Starts at -1 because it is incremented at the top of each pass, making the
                    ' first hour 0.
                    Dim hourCount As Integer = -1

                    ' Created lazily with concurrency level 1 and initial capacity 50; it lives
                    ' for the whole call, so a media item repeated in later hours is also served
                    ' from it.
                    Dim mediaItemCache As New Lazy(Of Concurrent.ConcurrentDictionary(Of Integer, MyriadMediaEngineCore6.MediaItem))(Function() New Concurrent.ConcurrentDictionary(Of Integer, MyriadMediaEngineCore6.MediaItem)(1, 50))

                    While currentDateUtc <= params.LastHourUtc
                        ct.ThrowIfCancellationRequested()

                        hourCount += 1

                        If params.Progress IsNot Nothing Then
                            ' Hour-level progress: with First 10:00 and Last 13:00, durationHours
                            ' is 3 and the four passes report 0, 33.3, 66.7 and 100. Restricted
                            ' and empty hours still advance hourCount.
                            params.Progress.Progress = hourCount / durationHours * 100
                        End If

                        Dim logOurble As LogItems
                        ' The date must advance before Continue While, otherwise a restricted hour
                        ' would be retried forever.
                        If params.IsHourRestricted(currentDateUtc) Then
                            ___BRDebug.Append($"Skipping {currentDateUtc.ToLocalTime} due to DayHourRestrictions", DebugMode.Database, DebugIndent.None)
                            currentDateUtc = currentDateUtc.AddHours(1)
                            Continue While
                        End If

                        ' Sequence range covering the current hour; sequenceStart is reused after
                        ' the item loop as the base for recalculating start times.
                        Dim sequenceStart = MyriadLog.GetSequenceWithHourStartIndex(currentDateUtc)
                        Dim sequenceEnd = MyriadLog.GetSequenceWithLastIndex(currentDateUtc)

                        logOurble = Me.PlayoutLog.ReadItems(sequenceStart, sequenceEnd, LogItemAdditionalInfoEnum.AllInformation, logItemsClause, True)
                        ' Advanced straight after reading so that the empty-hour Continue below
                        ' cannot loop on the same hour.
                        currentDateUtc = currentDateUtc.AddHours(1)

                        ' Hours with no eligible items also skip the start-time update at the end
                        ' of the pass.
                        If Not HasItems(logOurble) Then
                            Continue While
                        End If

                        Dim currentLogItemIndex As Integer = -1
                        Dim logItemCount As Integer = logOurble.Count

                        For Each logItem As LogItem In logOurble
                            ct.ThrowIfCancellationRequested()

                            currentLogItemIndex += 1

                            If params.Progress IsNot Nothing Then
                                ' Spreads items evenly within the hour's share of the bar: in hour
                                ' 1 of 3 with 4 items, item index 2 reports 33.3 + (2/4 × 33.3) =
                                ' 50.
                                params.Progress.Progress = (hourCount / durationHours * 100) + ((currentLogItemIndex / logItemCount) * (100 / durationHours))
                            End If

                            Dim sendUpdates As Boolean = False

                            'Fetch a new copy of the linked media item
                            Dim itemInfo As MyriadMediaEngineCore6.MediaItem = Nothing

                            'If the cache contains the required Media item then grab that. Otherwise get from database.
                            'Use cache for multiple appearances of the same item in a log hour.
                            If mediaItemCache.IsValueCreated AndAlso mediaItemCache.Value.ContainsKey(logItem.MediaId) Then
                                ' Reached only when the dictionary already exists and holds this
                                ' MediaId; the IsValueCreated test avoids creating the dictionary
                                ' just to look in it.
                                itemInfo = mediaItemCache.Value(logItem.MediaId)
                            Else
                                Dim ar = Await Me.MyriadDatabase.Media.ReadEntireItemAsync(logItem.MediaId)

                                ' A missing or failed media read skips the log item without
                                ' writing it, leaving its stored data as it was; the reason is
                                ' logged.
                                If ar Is Nothing OrElse ar.Result Is Nothing Then
                                    ___BRDebug.Append2(DebugMode.Database, $"Log item reference {logItem.Reference} at {logItem.EstimatedStartDateTimeUtc} could not be refreshed from its Media Item: {ar?.FailOrExceptionMessage}")
                                    Continue For
                                End If

                                itemInfo = ar.Result
                                'Put the newly fetched item in the cache as long as size controls allow
                                If mediaItemCache.Value.Count < BATCHSIZE Then
                                    mediaItemCache.Value.TryAdd(logItem.MediaId, itemInfo)
                                End If
                            End If

                            'Update anything changed externally but leave persistent data like PlayedDateUtc and Flag values

                            'Always display ItemTitle as a priority
                            If Not String.IsNullOrWhiteSpace(itemInfo.DisplayAs) Then
                                ' The log title follows DisplayAs when that is non-blank,
                                ' otherwise the media item's own title.
                                If Not Equals(logItem.ItemTitle, itemInfo.DisplayAs) Then
                                    logItem.ItemTitle = itemInfo.DisplayAs
                                    sendUpdates = True
                                End If
                            ElseIf Not Equals(logItem.ItemTitle, itemInfo.ItemTitle) Then
                                logItem.ItemTitle = itemInfo.ItemTitle
                                sendUpdates = True
                            End If

                            Dim refreshArtists As Boolean = False
                            ' AddArtist changes the media item object itself, which is the cached
                            ' instance when it went into the cache, so a DisplayBy-only item gets
                            ' one artist with id 0 and later appearances see Count = 1 and skip
                            ' this step.
                            If itemInfo.Artists.Count = 0 AndAlso Not String.IsNullOrWhiteSpace(itemInfo.DisplayBy) Then
                                itemInfo.AddArtist(0, itemInfo.DisplayBy)
                            End If

                            ' Artist lists are compared first by count, then pairwise by id and
                            ' name in order; any difference replaces the whole list, e.g. log [A]
                            ' against media [A, B] replaces it, and so does [A, B] against [B, A].
                            If logItem.Artists.Count <> itemInfo.Artists.Count Then
                                refreshArtists = True
                            End If
                            If Not refreshArtists Then
                                'Currently, MediaEngine replaces the entire list on any artist change.
                                For i As Integer = 0 To logItem.Artists.Count - 1
                                    If Not (logItem.Artists(i).ArtistId = itemInfo.Artists(i).ArtistId AndAlso logItem.Artists(i).ArtistName = itemInfo.Artists(i).ArtistName) Then
                                        refreshArtists = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If refreshArtists Then
                                logItem.Artists = itemInfo.Artists
                                sendUpdates = True
                            End If
                            ' DisplayBy then overrides the first artist's name. The first artist's
                            ' id is aligned with the media item's first artist, or set to 0 when
                            ' the media item has none.
                            If Not String.IsNullOrWhiteSpace(itemInfo.DisplayBy) Then
                                If HasItems(logItem.Artists) Then
                                    If logItem.Artists(0).ArtistName <> itemInfo.DisplayBy Then
                                        logItem.Artists(0).ArtistName = itemInfo.DisplayBy
                                        sendUpdates = True
                                    End If
                                    If HasItems(itemInfo.Artists) Then
                                        If logItem.Artists(0).ArtistId <> itemInfo.Artists(0).ArtistId Then
                                            logItem.Artists(0).ArtistId = itemInfo.Artists(0).ArtistId
                                            sendUpdates = True
                                        End If
                                    ElseIf logItem.Artists(0).ArtistId <> 0 Then
                                        logItem.Artists(0).ArtistId = 0
                                        sendUpdates = True
                                    End If
                                Else
                                    ' FirstOrDefault yields 0 when the media item has no artists.
                                    Dim firstArtistId As Integer = (From a In itemInfo.Artists Select a.ArtistId).FirstOrDefault
                                    logItem.AddArtist(firstArtistId, itemInfo.DisplayBy)
                                    sendUpdates = True
                                End If
                            End If

                            ' This check and the subtitle and external reference checks below each
                            ' copy the media value only when it differs, so unchanged items cause
                            ' no write.
                            If Not Equals(logItem.ItemTitleId, itemInfo.ItemTitleId) Then
                                logItem.ItemTitleId = itemInfo.ItemTitleId
                                sendUpdates = True
                            End If

                            'Clear nulls from consideration
                            If Not Equals(If(logItem.ForceItemSubTitle, ""), If(itemInfo.ForceItemSubTitle, "")) Then
                                logItem.ForceItemSubTitle = itemInfo.ForceItemSubTitle
                                sendUpdates = True
                            End If

                            If Not Equals(If(logItem.MediaExternalReference, ""), If(itemInfo.ExternalReference, "")) Then
                                logItem.MediaExternalReference = itemInfo.ExternalReference
                                sendUpdates = True
                            End If

                            ' Empty or missing note collections are replaced by empty lists in the
                            ' comparison below, so null and empty on either side compare equal.
                            Dim logNotes As List(Of ItemNote) = Nothing
                            Dim itemNotes As ObjectModel.ObservableCollection(Of MediaNote) = Nothing
                            If HasItems(logItem.Notes) Then
                                logNotes = New List(Of ItemNote)(logItem.Notes)
                            End If
                            If HasItems(itemInfo.Notes) Then
                                itemNotes = itemInfo.Notes
                            End If

                            ' Notes are compared by type and text, which is what the log stores.
                            If Not If(logNotes, New List(Of ItemNote)).Select(Function(n) (n.NoteType, If(n.Notes, ""))).SequenceEqual(If(itemNotes, New ObjectModel.ObservableCollection(Of MediaNote)).Select(Function(n) (n.NoteType, If(n.Notes, "")))) Then
                                ' The comparison is ordered, so the same notes in a different
                                ' order also replace the log's notes with a collection built from
                                ' the media item's notes.
                                logItem.Notes = New ObjectModel.ObservableCollection(Of ItemNote)(itemInfo.Notes)
                                sendUpdates = True
                            End If

                            'Update all other attributes
                            Dim stationAttribute As StationAttribute = Nothing
                            Dim attributeValue As Integer
                            ' Both flags use the log item's stored type, before any type change
                            ' further down, so the attribute lookups follow the type the log
                            ' already has.
                            Dim isAudioItem As Boolean = {MyriadItemTypes.Song, MyriadItemTypes.Spot, MyriadItemTypes.Jingle, MyriadItemTypes.Voicetrack}.Contains(logItem.ItemType)
                            ' Spots and jingles also refresh the Gender, Language and
                            ' LocalInternational attributes into Information slots 3, 4 and 5.
                            ' Adult goes to slot 2 for songs, spots, jingles and voicetracks.
                            Dim isAudioOrImageItem As Boolean = {MyriadItemTypes.Spot, MyriadItemTypes.Jingle}.Contains(logItem.ItemType)

                            'Refresh CategoryNumbers, clearing down StationAttributes where the relevant Attribute has been cleared
                            If isAudioItem Then
                                ' The first read of AttributesStationId here triggers its one
                                ' database lookup. The station attribute is looked up only when
                                ' the stored number differs from the media value; if no station
                                ' attribute matches, slot 2 is left as it was.
                                attributeValue = itemInfo.GetAttribute(Me.AttributesStationId.Value, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Adult, 1)
                                If logItem.Information(2) <> attributeValue Then
                                    stationAttribute = Me.MyriadDatabase.GetStationAttribute(Me.AttributesStationId.Value, logItem.ItemType, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Adult, attributeValue)

                                    If stationAttribute IsNot Nothing Then
                                        If Not Equals(logItem.Information(2), stationAttribute.AttributeNumber) Then
                                            logItem.Information(2) = stationAttribute.AttributeNumber
                                            sendUpdates = True
                                        End If
                                        If Not Equals(logItem.InformationString(2), stationAttribute.Description) Then
                                            logItem.InformationString(2) = stationAttribute.Description
                                            sendUpdates = True
                                        End If
                                    End If
                                End If
                            End If

                            If isAudioOrImageItem Then
                                attributeValue = itemInfo.GetAttribute(Me.AttributesStationId.Value, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Gender, 1)
                                If logItem.Information(3) <> attributeValue Then
                                    stationAttribute = Me.MyriadDatabase.GetStationAttribute(Me.AttributesStationId.Value, logItem.ItemType, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Gender, attributeValue)

                                    If stationAttribute IsNot Nothing Then
                                        If Not Equals(logItem.Information(3), stationAttribute.AttributeNumber) Then
                                            logItem.Information(3) = stationAttribute.AttributeNumber
                                            sendUpdates = True
                                        End If
                                        If Not Equals(logItem.InformationString(3), stationAttribute.Description) Then
                                            logItem.InformationString(3) = stationAttribute.Description
                                            sendUpdates = True
                                        End If
                                    ElseIf Not String.IsNullOrWhiteSpace(logItem.InformationString(3)) Then
                                        ' Unlike the Adult slot, an unmatched value clears the
                                        ' slot to 0 with a blank description, but only when a
                                        ' description is currently stored.
                                        logItem.InformationString(3) = ""
                                        logItem.Information(3) = 0
                                        sendUpdates = True
                                    End If
                                End If

                                attributeValue = itemInfo.GetAttribute(Me.AttributesStationId.Value, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Language, 1)
                                If logItem.Information(4) <> attributeValue Then
                                    stationAttribute = Me.MyriadDatabase.GetStationAttribute(Me.AttributesStationId.Value, logItem.ItemType, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Language, attributeValue)

                                    If stationAttribute IsNot Nothing Then
                                        If Not Equals(logItem.Information(4), stationAttribute.AttributeNumber) Then
                                            logItem.Information(4) = stationAttribute.AttributeNumber
                                            sendUpdates = True
                                        End If
                                        If Not Equals(logItem.InformationString(4), stationAttribute.Description) Then
                                            logItem.InformationString(4) = stationAttribute.Description
                                            sendUpdates = True
                                        End If
                                    ElseIf Not String.IsNullOrWhiteSpace(logItem.InformationString(4)) Then
                                        logItem.InformationString(4) = ""
                                        logItem.Information(4) = 0
                                        sendUpdates = True
                                    End If
                                End If

                                attributeValue = itemInfo.GetAttribute(Me.AttributesStationId.Value, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.LocalInternational, 1)
                                If logItem.Information(5) <> attributeValue Then
                                    stationAttribute = Me.MyriadDatabase.GetStationAttribute(Me.AttributesStationId.Value, logItem.ItemType, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.LocalInternational, attributeValue)

                                    If stationAttribute IsNot Nothing Then
                                        If Not Equals(logItem.Information(5), stationAttribute.AttributeNumber) Then
                                            logItem.Information(5) = stationAttribute.AttributeNumber
                                            sendUpdates = True
                                        End If
                                        If Not Equals(logItem.InformationString(5), stationAttribute.Description) Then
                                            logItem.InformationString(5) = stationAttribute.Description
                                            sendUpdates = True
                                        End If
                                    ElseIf Not String.IsNullOrWhiteSpace(logItem.InformationString(5)) Then
                                        logItem.InformationString(5) = ""
                                        logItem.Information(5) = 0
                                        sendUpdates = True
                                    End If
                                End If
                            End If

                            If logItem.ActualLength <> itemInfo.Extro.Start Then
                                ' The log length is taken as the media item's extro start point.
                                logItem.ActualLength = itemInfo.Extro.Start
                                sendUpdates = True
                            End If

                            If logItem.ItemType <> itemInfo.ItemType Then
                                ' Updated last so the attribute steps above used the type already
                                ' in the log.
                                logItem.ItemType = itemInfo.ItemType
                                sendUpdates = True
                            End If


                            'Send the changes
                            If sendUpdates Then
                                ' Marks the item for a full write of all its information, flagged
                                ' as a write to an existing item rather than an insert.
                                logItem.InformationLevel = LogItemAdditionalInfoEnum.AllInformation ' Ensure all info is updated
                                logItem.SaveNeeded = True
                                Dim params3 = New MyriadLog.WriteItemParams(logItem, False, True) With {.WriteReason = ILog.ItemChangeTypeEnum.WriteExisting}

                                ' A failed write is logged and the loop carries on with the next
                                ' item; only successful writes add to itemsUpdatedCount.
                                If Not Me.PlayoutLog.WriteItem(cn, Nothing, params3) Then
                                    ___BRDebug.Append2(DebugMode.Database, $"Log item reference {logItem.Reference} at {logItem.EstimatedStartDateTimeUtc} could not be refreshed from its Media Item: WriteItem failed")
                                Else
                                    itemsUpdatedCount += 1
                                End If
                            End If
                        Next

                        'Update start times for current hour after changes
                        Dim [structure] As ILog.UpdateStartTimesStructure = Nothing
                        ' Filled field by field from its default value. It anchors the
                        ' recalculation at the hour's first sequence and writes timing changes for
                        ' the whole hour. This runs for every hour that had eligible items, even
                        ' when no item changed.
                        [structure].StartSequenceBase = sequenceStart.SequenceBase
                        [structure].BaseStartDateTimeUtc = sequenceStart.SequenceBaseDateTimeUtc
                        [structure].WriteTimingChanges = True
                        [structure].RecalculateEntireHourDuration = True

                        ' A failure here is logged but does not fail the refresh.
                        If Me.PlayoutLog.UpdateHourStartTimes([structure], True) Then
                            hoursRefreshedCount += 1
                        Else
                            ___BRDebug.Append2(DebugMode.Database, $"Failed to update hour start times for Station {Me.StationId}: Unknown reason")
                        End If

                    End While
                End Using

                Dim totalTime As TimeSpan = sw.Elapsed
                ' Telemetry is sent only for uncancelled runs. numberHoursAhead is now minus
                ' FirstHourUtc, so a first hour three hours in the future records -3.
                If Not ct.IsCancellationRequested Then
                    Me._ObjectWatcher.TrackEvent("RefreshLog", Nothing, New Dictionary(Of String, Double)(3) From {
                        {"hoursRefreshedCount", hoursRefreshedCount},
                        {"timeTakenDuration", totalTime.TotalMilliseconds},
                        {"numberHoursAhead", Math.Round((DateTime.UtcNow - params.FirstHourUtc).TotalHours)}
                    })
                End If

                ' Success is returned even when some items or hours failed to write, since those
                ' failures are only logged.
                result = Common6.BooleanResult.TrueResult()
            Catch ex As Exception
                ___BRDebug.ReportError("refreshing the Log", ex, True)
                result = New Common6.BooleanResult(False, ex)
            Finally
                ' Runs on success, failure and cancellation alike, so any bound progress display
                ' ends at 100.
                If params.Progress IsNot Nothing Then
                    params.Progress.Progress = 100
                End If

                ___BRDebug.ExitMethod2(DebugMode.Database, "", "RefreshLogAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\LogRefresher.vb", 440)
            End Try

            Return result

        End Function

    End Class

End Namespace
