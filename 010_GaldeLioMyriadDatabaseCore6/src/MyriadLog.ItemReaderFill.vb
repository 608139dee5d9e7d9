' Reads log items from the database into LogItem objects and reads the mode recorded at the start
' of an hour. PrvReadItems builds one SELECT for a sequence range, runs it with retry, and passes
' each row to FillLogItemFromSqlReader. That method maps the row's columns onto a LogItem and,
' depending on the requested additional-info flags, also loads the media item, the notes and
' media-based titling. UpdateLogItemTitlingFromMediaItem is the titling step. ReadHourMode reads a
' single row for an hour. The database-reading methods each open their own connection through
' _MyriadDatabase.GetNewDbConnection, and the notes read opens another connection for each item
' while the outer reader is still open.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Public Class MyriadLog
    Implements ILog, System.ComponentModel.INotifyPropertyChanged

#Region "Private Variables"

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Supports three range shapes: start to end inclusive, numberItems forward from start, and
    ''' numberItems backward ending at end. Returns Nothing when the arguments fit no shape or the
    ''' connection fails. Otherwise it returns a list in ascending sequence order, which holds only
    ''' the rows read so far if a read error occurs. retEndReached is assigned only on the path that
    ''' returns a list.
    ''' </summary>
    Private Function PrvReadItems(startSequence As LogItemSequence, endSequence As LogItemSequence, numberItems As Integer, additionalInfo As LogItemAdditionalInfoEnum,
                                  addionalWhereSQL As String, ByRef retEndReached As Boolean, silentMode As Boolean) As LogItems

        ' Requires a start base plus either an end base or a count. For example, start base 0 with
        ' end base 0 returns here. Start base 0 with an end base and a count passes this check and
        ' takes the backward branch.
        If (startSequence.SequenceBase = 0) And ((endSequence.SequenceBase = 0) Or (numberItems = 0)) Then
            ___BRDebug.Append("No Start Or End base hour/number items specified when calling prvReadItems")
            Return Nothing
        End If

        Try

            Using theDbConnection = _MyriadDatabase.GetNewDbConnection(False)
                Dim whereSQL As String
                Dim sequenceSQL As System.Text.StringBuilder
                Dim reversed As Boolean = False

                Dim fieldSql As String = "*"
                Dim orderSql As String

                ' Positions compare by base first, then index. For start (100,5) and end (102,3),
                ' the query matches (100,5) onward, every index of base 101, and (102,0) through
                ' (102,3). No TOP is applied in this shape, so numberItems does not limit the
                ' rows.
                If (startSequence.SequenceBase > 0) And (endSequence.SequenceBase > 0) Then
                    sequenceSQL = New System.Text.StringBuilder($"SELECT {fieldSql} ")
                    ' In VB, Nothing compares equal to "", so an empty or Nothing addionalWhereSQL
                    ' adds no clause. A non-empty value is inserted as raw SQL inside the outer
                    ' parentheses.
                    whereSQL = "WHERE ( ((([Log].[SequenceBase]=@startSequenceBase And [Log].[SequenceIndex]>=@StartHourIndex) Or [Log].[SequenceBase]>@startSequenceBase)" &
                          " And (([Log].[SequenceBase]=@EndBaseHour And [Log].[SequenceIndex]<=@EndHourIndex) Or [Log].[SequenceBase]<@EndbaseHour))" &
                          IIf(addionalWhereSQL > "", " And " & addionalWhereSQL, "") & ")"
                    orderSql = "ORDER BY [Log].[SequenceBase],[Log].[SequenceIndex];"
                ElseIf (startSequence.SequenceBase > 0) And (numberItems > 0) Then
                    ' Forward shape: TOP with ascending order returns the first numberItems
                    ' positions at or after the start.
                    sequenceSQL = New System.Text.StringBuilder($"SELECT TOP {numberItems} {fieldSql} ")
                    whereSQL = "WHERE ( (([Log].[SequenceBase]=@startSequenceBase And [Log].[SequenceIndex]>=@StartHourIndex) Or [Log].[SequenceBase]>@startSequenceBase)" &
                          IIf(addionalWhereSQL > "", " And " & addionalWhereSQL, "") & ")"
                    orderSql = "ORDER BY [Log].[SequenceBase],[Log].[SequenceIndex] ASC;"
                ElseIf (endSequence.SequenceBase > 0) And (numberItems > 0) Then
                    ' Backward shape: TOP with descending order picks the numberItems positions at
                    ' or before the end. With end (102,3) and a count of 3, the rows come back as
                    ' (102,3), (102,2), (102,1) and the list ends up (102,1), (102,2), (102,3).
                    sequenceSQL = New System.Text.StringBuilder($"SELECT TOP {numberItems} {fieldSql} ")
                    whereSQL = "WHERE ( (([Log].[SequenceBase]=@EndBaseHour And [Log].[SequenceIndex]<=@EndHourIndex) Or [Log].[SequenceBase]<@EndbaseHour)" &
                          IIf(addionalWhereSQL > "", " And " & addionalWhereSQL, "") & ")"
                    ' Rows come back newest first, so reversed makes the read loop insert
                    ' each row at the front of the list instead of appending it.
                    orderSql = "ORDER BY [Log].[SequenceBase] DESC, [Log].[SequenceIndex] DESC;"
                    reversed = True
                Else
                    ' Reached when start base is positive but end base is 0 and numberItems is 0,
                    ' since the guard above lets that case through.
                    Return Nothing
                End If

                ' The column is added to the select list before FROM, while its OUTER APPLY source
                ' is added after FROM. OUTER APPLY keeps log rows that have no notes, and for
                ' those rows the column is null.
                If additionalInfo.HasFlag(LogItemAdditionalInfoEnum.FirstNoteReference) Then
                    sequenceSQL.Append(",[LogNotes].Reference AS FirstNoteReference")
                End If

                sequenceSQL.Append(" FROM [Log] ")

                If additionalInfo.HasFlag(LogItemAdditionalInfoEnum.FirstNoteReference) Then
                    sequenceSQL.Append(" OUTER APPLY (SELECT TOP 1 Reference FROM [LogNotes] WHERE [LogNotes].LogReference=[Log].Reference) [LogNotes]")
                End If

                Dim upgradeSQL As String = sequenceSQL.ToString

                ' ProcessSqlString runs on the select, where and order parts separately, and only
                ' when StationId is positive.
                If StationId > 0 Then
                    upgradeSQL = ProcessSqlString(upgradeSQL)
                    whereSQL = ProcessSqlString(whereSQL)
                    orderSql = ProcessSqlString(orderSql)
                End If

                ' The three parts are joined with spaces. The parameters below are added only for
                ' bases that are positive. In the backward shape the start base is 0, so no start
                ' parameters are added, and its WHERE has no start placeholders.
                Using theDbCommand = New SqlCommand($"{upgradeSQL} {whereSQL} {orderSql}", theDbConnection)

                    If startSequence.SequenceBase > 0 Then
                        theDbCommand.Parameters.Add("@startSequenceBase", SqlDbType.Int).Value = startSequence.SequenceBase
                        theDbCommand.Parameters.Add("@startHourIndex", SqlDbType.Int).Value = startSequence.SequenceIndex
                    End If
                    If endSequence.SequenceBase > 0 Then
                        theDbCommand.Parameters.Add("@endBaseHour", SqlDbType.Int).Value = endSequence.SequenceBase

                        theDbCommand.Parameters.Add("@endHourIndex", SqlDbType.Int).Value = endSequence.SequenceIndex
                    End If

                    Dim returnLogItems = New LogItems

                    Try
                        Using intReader As SqlClient.SqlDataReader = DatabaseMethods.ExecuteReaderRetry(theDbCommand, 5, 250)
                            ' A row that throws is reported and the loop moves on to the next
                            ' Read, so one bad row does not end the read. The normal exits are
                            ' Read returning False or the fill method returning False.
                            Do
                                Try

                                    If intReader.Read Then
                                        Dim newLogItem As LogItem
                                        newLogItem = New LogItem

                                        ' Within this file, the fill method returns False only
                                        ' when the reader has no rows at all.
                                        If FillLogItemFromSqlReader(newLogItem, intReader, additionalInfo, silentMode) Then
                                            If reversed Then
                                                returnLogItems.Insert(0, newLogItem)
                                            Else
                                                returnLogItems.Add(newLogItem)
                                            End If
                                        Else
                                            Exit Do
                                        End If
                                    Else
                                        Exit Do
                                    End If

                                Catch ex As Exception
                                    ___BRDebug.ReportError(My.Resources.DatabaseResources.ReadingLogitemFromSqlreaderText, ex, silentMode)
                                End Try
                            Loop Until intReader.IsClosed
                            intReader.Close()
                        End Using
                    Catch ex As SqlException
                        ___BRDebug.ReportError("reading Log Items from the SQL database", ex, True, False)
                    Catch ex As Exception
                        ___BRDebug.ReportError("reading Log Items from the database", ex, True, False)
                    End Try

                    ' The flag is set only when a count was given. For example, asking for 10 and
                    ' receiving 7 sets it True. Receiving exactly 10 sets it False, even if no
                    ' rows follow.
                    If (numberItems > 0) And (returnLogItems.Count < numberItems) Then retEndReached = True Else retEndReached = False

                    theDbConnection.Close()

                    Return returnLogItems

                End Using

            End Using

        Catch ex As SqlException
            ' Opening failures return Nothing rather than an empty list, and retEndReached keeps
            ' the value the caller passed in.
            ___BRDebug.ReportError(Nothing, My.Resources.DatabaseResources.OpeningConnectionToSqlDatabaseToReadLogItemsText, ex, silentMode, False)
            Return Nothing
        Catch myEx As Exception
            ___BRDebug.ReportError(Nothing, My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadLogItemsText, myEx, silentMode, False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Maps the reader's current row onto logItem, passing SafeItem a fallback for each column.
    ''' Extra database reads follow depending on the additionalInfo flags. The method records those
    ''' flags on the item and returns True.
    ''' </summary>
    Private Function FillLogItemFromSqlReader(logItem As LogItem, sqlReader As SqlClient.SqlDataReader,
                                              additionalInfo As LogItemAdditionalInfoEnum, silentMode As Boolean) As Boolean

        ' In ADO.NET, HasRows describes the whole result set, so after a successful Read this
        ' check always passes.
        If Not sqlReader.HasRows Then
            ___BRDebug.Append("FillLogItemFromSqlReader exit - reader has no rows")
            Return False
        End If

        With logItem
            .Reference = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "Reference", 0)
            .SequenceBase = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "SequenceBase", 0)
            .SequenceIndex = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "SequenceIndex", 0)
            .ItemType = DatabaseMethods.SafeItem(Of MyriadItemTypes)(sqlReader, "ItemType", Nothing)
            .ItemStatus = DatabaseMethods.SafeItem(Of LogItemStatusEnum)(sqlReader, "ItemStatus", LogItemStatusEnum.Empty)
            .ItemFlags = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "ItemFlags", 0)
            ' A Date with unspecified kind is treated as UTC by ToLocalTime, so the stored UTC
            ' values become local times.
            .CreatedDateTime = DatabaseMethods.SafeItem(Of Date)(sqlReader, "CreatedDateUtc", Nothing).ToLocalTime
            .LastModifiedDateTime = DatabaseMethods.SafeItem(Of Date)(sqlReader, "LastModifiedDateUtc", Nothing).ToLocalTime
            .ItemReference = DatabaseMethods.SafeItem(Of String)(sqlReader, "ItemReference", Nothing)
            ' An empty reference is stored as Nothing, so callers see a single value for "no
            ' reference".
            If .ItemReference = "" Then .ItemReference = Nothing
            Dim dteReference = DatabaseMethods.SafeItem(Of Date)(sqlReader, "ReferenceDateUtc", Nothing)
            ' The date is assigned only when it is later than Date's default value, so a missing
            ' value leaves the property untouched. SpecifyKind only marks the value as UTC without
            ' converting it, unlike the created and modified dates.
            If dteReference > Nothing Then .ReferenceDateTimeUtc = DateTime.SpecifyKind(dteReference, DateTimeKind.Utc)
            ' Lengths are stored as seconds in a Double. A missing value falls back to 0, giving
            ' TimeSpan.Zero.
            .ReferenceLength = TimeSpan.FromSeconds(DatabaseMethods.SafeItem(Of Double)(sqlReader, "ReferenceLength", Nothing))
            .ExtSchedulerReference = DatabaseMethods.SafeItem(Of String)(sqlReader, "ExtSchedulerReference", "")
            .PlayingLocation = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "PlayingLocation", 0)
            .PlayingState = DatabaseMethods.SafeItem(Of LogItemPlayingStateEnum)(sqlReader, "PlayingState", LogItemPlayingStateEnum.None)
            .PlayedDateTime = DatabaseMethods.SafeItem(Of Date)(sqlReader, "PlayedDateUtc", Nothing).ToLocalTime
            .PlayedLength = TimeSpan.FromSeconds(DatabaseMethods.SafeItem(Of Double)(sqlReader, "PlayedLength", 0))

            Dim dteEstimatedStart = DatabaseMethods.SafeItem(Of Date)(sqlReader, "EstimatedStartDateUtc", Nothing)
            If dteEstimatedStart > Nothing Then .EstimatedStartDateTimeUtc = DateTime.SpecifyKind(dteEstimatedStart, DateTimeKind.Utc)
            .ActualLength = TimeSpan.FromSeconds(DatabaseMethods.SafeItem(Of Double)(sqlReader, "ActualLength", 0))
            ' SpecificLength and StartOffset are read twice: first untyped to test for DBNull,
            ' then as a Double. A null column leaves the property as LogItem initialised it,
            ' rather than setting it to zero.
            If DatabaseMethods.SafeItem(sqlReader, "SpecificLength", DBNull.Value) IsNot DBNull.Value Then .SpecificLength = TimeSpan.FromSeconds(DatabaseMethods.SafeItem(Of Double)(sqlReader, "SpecificLength", Nothing))
            If DatabaseMethods.SafeItem(sqlReader, "StartOffset", DBNull.Value) IsNot DBNull.Value Then .StartOffset = TimeSpan.FromSeconds(DatabaseMethods.SafeItem(Of Double)(sqlReader, "StartOffset", Nothing))
            .ExtroOffset = TimeSpan.FromSeconds(DatabaseMethods.SafeItem(Of Double)(sqlReader, "ExtroOffset", Nothing))
            .ItemNumber = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "ItemNumber", 0)
            .ChainType = DatabaseMethods.SafeItem(Of LogItemChainTypeEnum)(sqlReader, "ChainType", LogItemChainTypeEnum.Auto)

            ' Reads the numbered columns Information1 to Information6 and InformationString1 to
            ' InformationString6. For example, index 3 reads "Information3" and
            ' "InformationString3".
            For index = 1 To 6
                .Information(index) = DatabaseMethods.SafeItem(Of Single)(sqlReader, "Information" & index.ToString, 0)
                .InformationString(index) = DatabaseMethods.SafeItem(Of String)(sqlReader, "InformationString" & index.ToString, "")
            Next

            .Settings = DatabaseMethods.SafeItem(Of String)(sqlReader, "Settings", Nothing)

            Dim strSchedulerSettings = DatabaseMethods.SafeItem(Of String)(sqlReader, "SchedulerSettings", "")
            ' The settings column holds JSON. A parse failure is swallowed, and a Nothing result
            ' is ignored, so in both cases SchedulerSettings keeps its previous value.
            If strSchedulerSettings > "" Then
                Try
                    Dim newSchedulerSettings As LogItemSchedulerSettings = JsonConvert.DeserializeObject(Of LogItemSchedulerSettings)(strSchedulerSettings)
                    If newSchedulerSettings IsNot Nothing Then
                        .SchedulerSettings = newSchedulerSettings
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Deserialized triggers are appended to any existing list rather than replacing it.
            ' The list is created only when at least one trigger is present.
            Dim strEndTriggers = DatabaseMethods.SafeItem(Of String)(sqlReader, "EndTriggers", "")
            If strEndTriggers > "" Then
                Try
                    Dim newEndTriggers As List(Of LogItem.EndTrigger) = JsonConvert.DeserializeObject(Of List(Of LogItem.EndTrigger))(strEndTriggers)
                    If newEndTriggers.Count > 0 Then
                        If .EndTriggers Is Nothing Then
                            .EndTriggers = New List(Of LogItem.EndTrigger)
                        End If
                        For Each nextTrigger In newEndTriggers
                            .EndTriggers.Add(nextTrigger)
                        Next
                    End If
                Catch ex As Exception

                End Try
            End If

            .ItemTitle = DatabaseMethods.SafeItem(Of String)(sqlReader, "ItemTitle", Nothing)
            .ItemTitleId = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "ItemTitleId", 0)

            ' Reads the column pairs ArtistId1/ArtistName1 through ArtistId3/ArtistName3. A pair
            ' is added only when the ArtistInfo built from it reports HasValue.
            For index = 1 To 3

                Dim artist = New ArtistInfo(DatabaseMethods.SafeItem(Of Integer)(sqlReader, "ArtistId" & ModGeneral.ToInvariantString(index), 0),
                                            DatabaseMethods.SafeItem(Of String)(sqlReader, "ArtistName" & ModGeneral.ToInvariantString(index), ""))

                If artist.HasValue Then .AddArtist(artist)

            Next

            .MediaId = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "MediaId", 0)
            .MediaExternalReference = DatabaseMethods.SafeItem(Of String)(sqlReader, "MediaExternalReference", "")

            ' The media item is loaded only when all three conditions hold: the MediaItem flag is
            ' requested, the type is a media type or MediaList, and MediaId is non-zero. Each load
            ' is a further database read for this item.
            If (additionalInfo And LogItemAdditionalInfoEnum.MediaItem) = LogItemAdditionalInfoEnum.MediaItem Then
                If (MediaEngCoreShared.IsMyriadTypeMediaItem(.ItemType, False)) OrElse (.ItemType = MyriadItemTypes.MediaList) Then
                    If .MediaId <> 0 Then
                        Dim mediaItemAdditionalInfo = MediaItemAdditionalInfoEnum.FilePaths Or MediaItemAdditionalInfoEnum.Pointers Or MediaItemAdditionalInfoEnum.Usage
                        If additionalInfo.HasFlag(LogItemAdditionalInfoEnum.LiveDataSet) Then
                            mediaItemAdditionalInfo = mediaItemAdditionalInfo Or MediaItemAdditionalInfoEnum.DeleteReason
                        End If
                        ' This is an equality test, not HasFlag, so DiffusionsData is requested
                        ' only when additionalInfo is exactly All.
                        If additionalInfo = LogItemAdditionalInfoEnum.All Then
                            mediaItemAdditionalInfo = mediaItemAdditionalInfo Or MediaItemAdditionalInfoEnum.DeleteReason Or MediaItemAdditionalInfoEnum.DiffusionsData
                        End If
                        .MediaItem = _MyriadDatabase.Media.ReadItem(logItem.MediaId, _StationId, _AttributesStationId, mediaItemAdditionalInfo, MediaItemExtraInfoEnum.None, True, silentMode)
                    End If
                End If
            End If


            ' This must run after the row's own artists have been added, because the titling
            ' update clears them and replaces them from the media item.
            If logItem.MediaItem IsNot Nothing Then
                If _StationSettings IsNot Nothing Then
                    If _StationSettings.LogDisplay.PreferMediaItemTitles Then
                        'Update the title from the media item
                        UpdateLogItemTitlingFromMediaItem(logItem)
                    End If
                End If
            End If

            ' A missing VolumePoints column passes vbNullString to SetVolumePoints.
            Dim strVdPoints = DatabaseMethods.SafeItem(Of String)(sqlReader, "VolumePoints", vbNullString)
            .SetVolumePoints(strVdPoints)

            .AutoTrimMode = DatabaseMethods.SafeItem(Of LogItem.AutoTrimModeEnum)(sqlReader, "AutoTrimMode", LogItem.AutoTrimModeEnum.None)
            .AutoTrim = TimeSpan.FromSeconds(DatabaseMethods.SafeItem(Of Double)(sqlReader, "AutoTrim", 0))
            .AutoTrimPlayRate = DatabaseMethods.SafeItem(Of Double)(sqlReader, "AutoTrimPlayRate", 1)
            .FailureCode = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "FailureCode", 0)

            ' HasNotes is set only when the FirstNoteReference column was requested, which
            ' PrvReadItems does by adding the OUTER APPLY. A null value (no notes) reads as 0, so
            ' HasNotes is left unset.
            If ((additionalInfo And LogItemAdditionalInfoEnum.FirstNoteReference) <> 0) Then
                Dim FirstNoteReference As Integer = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "FirstNoteReference", 0)
                If FirstNoteReference > 0 Then
                    .HasNotes = True
                End If
            End If

            ' LastEditLocationId and LastMajorEditAction are assigned only when their columns are
            ' not null. Otherwise they keep LogItem's defaults.
            If DatabaseMethods.SafeItem(sqlReader, "LastEditLocationId", DBNull.Value) IsNot DBNull.Value Then
                .LastEditLocationId = DatabaseMethods.SafeItem(Of Integer)(sqlReader, "LastEditLocationId", 0)
            End If

            If DatabaseMethods.SafeItem(sqlReader, "LastMajorEditAction", DBNull.Value) IsNot DBNull.Value Then
                .LastMajorEditAction = DatabaseMethods.SafeItem(Of LogItem.LastMajorEditActionEnum)(sqlReader, "LastMajorEditAction", LogItem.LastMajorEditActionEnum.Other)
            End If

            'Read the notes
            If ((additionalInfo And LogItemAdditionalInfoEnum.Notes) <> 0) Then

                ' Notes are read on a separate connection for each item, and every error here is
                ' reported. Notes may therefore be missing or partial after an error.
                Try

                    Using theDbConnection = _MyriadDatabase.GetNewDbConnection(False)

                        Dim theCommand As String
                        ' The reference is formatted with invariant culture so the number contains
                        ' no culture-specific separators. This query runs while PrvReadItems's
                        ' reader is still open on its own connection.
                        theCommand = $"SELECT * FROM [{_NotesTableName}] WHERE LogReference={ModGeneral.ToInvariantString(.Reference)}"

                        Using theDbCommand = New SqlCommand(theCommand, theDbConnection)
                            Try

                                Dim intReader = DatabaseMethods.ExecuteReaderRetry(theDbCommand, 5, 250)

                                Do While intReader.Read
                                    Dim newItemNote = New ItemNote
                                    newItemNote.Reference = DatabaseMethods.SafeItem(Of Integer)(intReader, "Reference", 0)
                                    newItemNote.NoteType = DatabaseMethods.SafeItem(Of NoteType.NotesTypeEnum)(intReader, "NoteType", Nothing)
                                    newItemNote.Notes = DatabaseMethods.SafeItem(Of String)(intReader, "Notes", "")
                                    ' The collection is created only when the first note row
                                    ' arrives. An item with no notes keeps whatever Notes value
                                    ' LogItem started with.
                                    If .Notes Is Nothing Then .Notes = New ObjectModel.ObservableCollection(Of ItemNote)
                                    .Notes.Add(newItemNote)
                                Loop

                                intReader.Close()

                            Catch ex As Exception
                                ___BRDebug.ReportError("reading Log Item notes from the database", ex, silentMode, False)
                            End Try
                        End Using
                    End Using
                Catch ex As Exception
                    ___BRDebug.ReportError("opening connection to read Log Item notes from the database", ex, silentMode, False)
                End Try
            End If

            ' Records which additional info this item was filled with.
            .InformationLevel = additionalInfo

        End With
        Return True
    End Function

    ''' <summary>
    ''' Replaces the log item's title and artists with those from its media item. Nothing changes
    ''' when there is no media item or its title is empty. DisplayAs takes precedence over
    ''' ItemTitle.
    ''' </summary>
    Private Sub UpdateLogItemTitlingFromMediaItem(ByVal logItem As LogItem)
        If logItem?.MediaItem Is Nothing OrElse logItem.MediaItem.ItemTitle = "" Then Exit Sub

        If logItem.MediaItem.DisplayAs > "" Then
            logItem.ItemTitle = logItem.MediaItem.DisplayAs
        Else
            logItem.ItemTitle = logItem.MediaItem.ItemTitle
        End If
        logItem.ItemTitleId = logItem.MediaItem.ItemTitleId

        ' The artists are cleared before the media artist list is checked. If the media item's
        ' Artists is Nothing, the log item therefore ends up with no artists.
        logItem.Artists.Clear()

        If logItem.MediaItem.Artists Is Nothing Then Exit Sub

        ' With DisplayBy set, the log item gets a single artist named DisplayBy, carrying the
        ' first media artist's id or 0. For example, media artists with ids 7 and 9 and DisplayBy
        ' "A & B" give one artist (7, "A & B").
        If logItem.MediaItem.DisplayBy > "" Then

            Dim firstArtist = logItem.MediaItem.Artists.FirstOrDefault

            If firstArtist Is Nothing Then
                logItem.AddArtist(0, logItem.MediaItem.DisplayBy)
            Else
                logItem.AddArtist(firstArtist.ArtistId, logItem.MediaItem.DisplayBy)
            End If

        Else

            For Each eachArtist In logItem.MediaItem.Artists
                logItem.AddArtist(New ArtistInfo(eachArtist))
            Next

        End If

    End Sub

    ''' <summary>
    ''' Reads Information1 from the row at HourStartIndex() for this base and returns it as the hour
    ''' mode. If the column read falls back, the mode is LiveAssist. If no row exists, the mode is
    ''' set to QueryLog and the method returns False. A zero base returns False without assigning
    ''' returnHourMode.
    ''' </summary>
    Private Function ReadHourMode(sequenceBase As Integer, ByRef returnHourMode As DbCoreShared.QaeModeEnum, silentMode As Boolean) As Boolean
        If sequenceBase.Equals(0) Then
            ___BRDebug.Append("No Log Reference specifed when calling ReadHourMode")
            Return False
        End If

        Try

            Using theDbConnection = _MyriadDatabase.GetNewDbConnection(False)

                Dim theCommand As String

                theCommand = "SELECT TOP 1 Information1,ItemFlags FROM [" & _TableName & "] WHERE [SequenceBase]=@SequenceBase AND [SequenceIndex]=@SequenceIndex;"

                Using theDbCommand = New SqlClient.SqlCommand(theCommand, theDbConnection)

                    theDbCommand.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase
                    theDbCommand.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = HourStartIndex()

                    Dim intReader = DatabaseMethods.ExecuteReaderRetry(theDbCommand, 5, 250)

                    If intReader.Read Then
                        returnHourMode = DatabaseMethods.SafeItem(Of DbCoreShared.QaeModeEnum)(intReader, "Information1", DbCoreShared.QaeModeEnum.LiveAssist)
                        intReader.Close()
                        theDbConnection.Close()
                        Return True
                    Else
                        returnHourMode = DbCoreShared.QaeModeEnum.QueryLog
                        intReader.Close()
                        theDbConnection.Close()
                        Return False
                    End If

                End Using

            End Using

        Catch ex As SqlException
            ' The hour shown in the error message is derived from the sequence base and converted
            ' to local time.
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToSqlDatabaseToReadLogHourModeForHour0Text, LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime), ex, silentMode, False)
            Return False
        Catch myEx As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadLogHourModeForHourReference0Text, LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime), myEx, silentMode, False)
            Return False
        End Try
    End Function

#End Region

End Class
