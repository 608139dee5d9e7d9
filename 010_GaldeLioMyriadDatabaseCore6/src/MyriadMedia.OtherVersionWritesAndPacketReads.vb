Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports CsvHelper
Imports GaldeLio.Common6.UI
Imports System.IO.Compression
Imports GaldeLio.Common6.PCM
Imports GaldeLio.MyriadDatabaseCore6.MyriadMediaEngine
Imports GaldeLio.MyriadMediaEngineCore6.MediaItem
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6.CueInfo
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Temp
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Folders
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.MusicInfo
Imports Newtonsoft.Json

Partial Public Class MyriadMedia
    Implements IMedia, INotifyPropertyChanged

#Region "MyriadMedia Tables"

#Region "MyriadMedia Write"

    ''' <summary>
    ''' Writes one MyriadMedia row for StationId. Descriptive fields come from writeMediaItem, cue
    ''' timings come from Me._mediaItem, and info chooses which optional columns get real values.
    ''' The caller must pass an open connection and the transaction that owns it, because both
    ''' commands are created on them. Empty or whitespace strings become NULL, and long strings are
    ''' cut with Left to the column widths used below.
    ''' </summary>
    Private Sub WriteMediaItem(ByVal connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction, ByVal writeMediaItem As MediaItem, ByVal info As MediaItemAdditionalInfoEnum)
        Dim selectCmd As SqlClient.SqlCommand = Nothing
        Dim insertingNewRow As Boolean = False

        ' A MediaId of 0 skips the lookup and always inserts. A non-zero id is looked up, and if
        ' no row is found it is inserted under that same id rather than updated.
        If writeMediaItem.MediaId <> 0 Then
            selectCmd = _MyriadDatabase.CreateDatabaseCommand(
                "SELECT MediaId FROM MyriadMedia WHERE StationId = @StationId AND MediaId = @MediaId",
                connection, transaction, _MyriadDatabase.Timeouts.LiveScheduleEventDatabaseTimeout)
            AddStationIdParameterToCommand(selectCmd, StationId)
            selectCmd.Parameters.Add("@MediaId", Data.SqlDbType.Int).Value = writeMediaItem.MediaId

            ' ExecuteScalar returns Nothing when the SELECT matches no row, which is the only
            ' signal used to switch to an INSERT.
            If selectCmd.ExecuteScalar Is Nothing Then insertingNewRow = True
        End If

        Dim cmd As SqlClient.SqlCommand
        ' Both statements bind the same parameter names, so the parameter code below serves either
        ' branch unchanged. The UPDATE leaves StationId and MediaId alone and uses them only as
        ' its key.
        If writeMediaItem.MediaId = 0 OrElse insertingNewRow Then
            cmd = _MyriadDatabase.CreateDatabaseCommand(
                "INSERT INTO MyriadMedia (StationId, MediaId, ExternalReference, ContentType, " _
                & "ItemType, IsSweeper, ItemTitleId, DisplayAs, DisplayBy, ItemDescription, " _
                & "Location, Levels, LastModifiedDateUtc, CreatedDateUtc, ItemStatus, ItemStatusReference, " _
                & "Length, MediaStart, MediaStartMediaId, MediaEnd, MediaEndMediaId, IntroStart, IntroStartMediaId, IntroMiddle, IntroMiddleMediaId, IntroEnd, IntroEndMediaId, " _
                & "HookStart, HookEnd, HookStartMediaId, HookEndMediaId, Loops, ExtroStart, ExtroStartMediaId, " _
                & "TimeStretchOption, OutCue, Ending, " _
                & "BackColor, TextColor, BoundItemMediaId, BoundItemPosition, " _
                & "StartDateUtc, EndDateUtc, " _
                & "FirstReleaseYear, AlbumId, DeleteDateUtc, OriginalMediaLocation, MusicBrainzId) " _
                & "VALUES(@StationId, @MediaId, @ExternalReference, @ContentType, " _
                & "@ItemType, @IsSweeper, @ItemTitleId, @DisplayAs, @DisplayBy, @ItemDescription, " _
                & "@Location, @Levels, @LastModifiedDateUtc, @CreatedDateUtc, @ItemStatus, @ItemStatusReference, " _
                & "@Length, @MediaStart, @MediaStartMediaId, @MediaEnd, @MediaEndMediaId, @IntroStart, @IntroStartMediaId, @IntroMiddle, @IntroMiddleMediaId, @IntroEnd, @IntroEndMediaId, " _
                & "@HookStart, @HookEnd, @HookStartMediaId, @HookEndMediaId, @Loops, @ExtroStart, @ExtroStartMediaId, " _
                & "@TimeStretchOption, @OutCue, @Ending, " _
                & "@BackColor, @TextColor, @BoundItemMediaId, @BoundItemPosition, " _
                & "@StartDateUtc, @EndDateUtc, " _
                & "@FirstReleaseYear, @AlbumId, @DeleteDateUtc, @OriginalMediaLocation, @MusicBrainzId)",
                connection, transaction, _MyriadDatabase.Timeouts.LiveScheduleEventDatabaseTimeout)
        Else
            cmd = _MyriadDatabase.CreateDatabaseCommand(
                "UPDATE MyriadMedia SET ExternalReference = @ExternalReference, ContentType = @ContentType, " _
                & "ItemType = @ItemType, IsSweeper = @IsSweeper, ItemTitleId = @ItemTitleId, DisplayAs = @DisplayAs, DisplayBy = @DisplayBy, ItemDescription = @ItemDescription, " _
                & "Location = @Location, Levels = @Levels, LastModifiedDateUtc = @LastModifiedDateUtc, CreatedDateUtc = @CreatedDateUtc, ItemStatus = @ItemStatus, ItemStatusReference = @ItemStatusReference, " _
                & "Length = @Length, MediaStart = @MediaStart, MediaStartMediaId = @MediaStartMediaId, MediaEnd = @MediaEnd, MediaEndMediaId = @MediaEndMediaId, IntroStart =  @IntroStart, IntroStartMediaId = @IntroStartMediaId, " _
                & "IntroMiddle = @IntroMiddle, IntroMiddleMediaId = @IntroMiddleMediaId, IntroEnd =  @IntroEnd, IntroEndMediaId = @IntroEndMediaId, " _
                & "HookStart = @HookStart, HookEnd = @HookEnd, HookStartMediaId = @HookStartMediaId, HookEndMediaId = @HookEndMediaId, Loops = @Loops, " _
                & "ExtroStart = @ExtroStart, ExtroStartMediaId = @ExtroStartMediaId, " _
                & "TimeStretchOption = @TimeStretchOption, OutCue = @OutCue, Ending = @Ending, " _
                & "BackColor = @BackColor, TextColor = @TextColor, BoundItemMediaId = @BoundItemMediaId, BoundItemPosition = @BoundItemPosition, " _
                & "StartDateUtc = @StartDateUtc, EndDateUtc = @EndDateUtc," _
                & "FirstReleaseYear = @FirstReleaseYear, AlbumId = @AlbumId, DeleteDateUtc = @DeleteDateUtc, OriginalMediaLocation = @OriginalMediaLocation, MusicBrainzId = @MusicBrainzId " _
                & "WHERE StationId = @StationId AND MediaId = @MediaId",
                connection, transaction, _MyriadDatabase.Timeouts.LiveScheduleEventDatabaseTimeout)
        End If

        ' StationId comes from the class, not from writeMediaItem, so the row is always written
        ' for this instance's station.
        AddStationIdParameterToCommand(cmd, StationId)

        With writeMediaItem
            cmd.Parameters.Add("@MediaId", Data.SqlDbType.Int).Value = .MediaId
            ' Left keeps at most 250 characters, so a 300-character reference is stored as its
            ' first 250.
            cmd.Parameters.Add("@ExternalReference", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(.ExternalReference), DBNull.Value, CType(Left(.ExternalReference, 250), Object))
            cmd.Parameters.Add("@ContentType", Data.SqlDbType.Int).Value = .ContentType
            cmd.Parameters.Add("@ItemType", Data.SqlDbType.Int).Value = .ItemType
            cmd.Parameters.Add("@IsSweeper", Data.SqlDbType.Bit).Value = .IsSweeper
            cmd.Parameters.Add("@ItemTitleId", Data.SqlDbType.Int).Value = .ItemTitleId
            cmd.Parameters.Add("@DisplayAs", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(.DisplayAs), DBNull.Value, CType(Left(.DisplayAs, 250), Object))
            cmd.Parameters.Add("@DisplayBy", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(.DisplayBy), DBNull.Value, CType(Left(.DisplayBy, 250), Object))
            cmd.Parameters.Add("@ItemDescription", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(.ItemDescription), DBNull.Value, CType(Left(.ItemDescription, 250), Object))

            ' The stored location depends on content type. For example, digital audio at
            ' "D:\Media\Song.wav" is stored as "Song.wav". Text and JSON types, and any type not
            ' listed, store NULL. Live talkback, video and config data keep the full value.
            Dim cd As String = .MediaLocation
            ' In Visual Basic a Nothing string compares equal to "", so this test skips both
            ' Nothing and empty locations.
            If cd > "" Then
                Select Case .ContentType
                    Case MediaContentTypesEnum.DigitalAudio, MediaContentTypesEnum.DigitalAudioInFolder
                        cd = System.IO.Path.GetFileName(cd)
                    Case MediaContentTypesEnum.UTF8Text, MediaContentTypesEnum.RTFText,
                        MediaContentTypesEnum.HTMLText, MediaContentTypesEnum.JSON
                        cd = Nothing
                    ' These empty Case branches are deliberate: they match the type so Case Else
                    ' cannot null the location, and the location is kept as given.
                    Case MediaContentTypesEnum.LiveTalkback
                    Case MediaContentTypesEnum.Mp4Video, MediaContentTypesEnum.RtmpVideo
                    Case MediaContentTypesEnum.ConfigData
                    Case Else
                        cd = Nothing
                End Select
            End If

            ' The location is capped at 1024 characters, and a blank result from the Select above
            ' becomes NULL.
            cmd.Parameters.Add("@Location", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(cd), DBNull.Value, CType(Left(cd, 1024), Object))
            ' Levels is stored as Newtonsoft JSON text, and NULL when there is no Levels object at
            ' all.
            cmd.Parameters.Add("@Levels", Data.SqlDbType.NVarChar).Value = If(.Levels IsNot Nothing, CType(JsonConvert.SerializeObject(.Levels), Object), DBNull.Value)
            ' Both dates are read through .Value, so the item must carry LastModifiedDateTime and
            ' CreatedDateTime before it is written. They are converted to UTC here.
            cmd.Parameters.Add("@LastModifiedDateUtc", Data.SqlDbType.DateTime).Value = .LastModifiedDateTime.Value.ToUniversalTime
            cmd.Parameters.Add("@CreatedDateUtc", Data.SqlDbType.DateTime).Value = .CreatedDateTime.Value.ToUniversalTime
            cmd.Parameters.Add("@ItemStatus", Data.SqlDbType.Int).Value = .ItemStatus
            ' Unlike the other text fields this uses IsNullOrEmpty and applies no Left, so a
            ' whitespace-only reference is stored as given and is not shortened.
            cmd.Parameters.Add("@ItemStatusReference", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrEmpty(.ItemStatusReference), DBNull.Value, CType(.ItemStatusReference, Object))

            ' Text and JSON content has no audio timeline, so its cue values are taken from a
            ' blank MediaItem. Every other type takes them from Me._mediaItem, not from
            ' writeMediaItem, so the two must describe the same media.
            Dim mi As MediaItem
            Select Case .ContentType
                Case MediaContentTypesEnum.UTF8Text, MediaContentTypesEnum.RTFText, MediaContentTypesEnum.HTMLText,
                    MediaContentTypesEnum.JSON
                    mi = New MediaItem(0, "", TimeSpan.Zero)
                Case Else
                    mi = Me._mediaItem
            End Select
            With mi
                ' Length must not be NULL, so a negative total such as -1.5 seconds is clamped to
                ' 0.
                cmd.Parameters.Add("@Length", Data.SqlDbType.Float).Value = Max(.TotalLength.TotalSeconds, 0)    ' Null is not allowed for length, zero is allowed
                ' Each cue position and its paired MediaId column become NULL when they carry no
                ' information. That means a start at or before zero, or an id of 0.
                cmd.Parameters.Add("@MediaStart", Data.SqlDbType.Float).Value = If(.MediaLength.Start > TimeSpan.Zero, CType(.MediaLength.Start.TotalSeconds, Object), DBNull.Value)
                cmd.Parameters.Add("@MediaStartMediaId", Data.SqlDbType.Int).Value = If(.MediaLength.StartMediaId = 0, CType(DBNull.Value, Object), .MediaLength.StartMediaId)
                ' MediaEnd is kept only when it cuts the media short. With a total of 180 s, an
                ' end of 175 s stores 175, while an end of 180 s stores NULL.
                cmd.Parameters.Add("@MediaEnd", Data.SqlDbType.Float).Value = If(.MediaLength.End < .TotalLength, CType(.MediaLength.End.TotalSeconds, Object), DBNull.Value)
                cmd.Parameters.Add("@MediaEndMediaId", Data.SqlDbType.Int).Value = If(.MediaLength.EndMediaId = 0, CType(DBNull.Value, Object), .MediaLength.EndMediaId)
                ' Intro start and end are stored only when they fall after the media start. With a
                ' media start of 5 s, an intro start of 5 s stores NULL and 12 s stores 12.
                cmd.Parameters.Add("@IntroStart", Data.SqlDbType.Float).Value = If(.Intro.Start > .MediaLength.Start, CType(.Intro.Start.TotalSeconds, Object), DBNull.Value)
                cmd.Parameters.Add("@IntroStartMediaId", Data.SqlDbType.Int).Value = If(.Intro.StartMediaId = 0, CType(DBNull.Value, Object), .Intro.StartMediaId)
                cmd.Parameters.Add("@IntroMiddle", Data.SqlDbType.Float).Value = If(.Intro.Middle > TimeSpan.Zero, CType(.Intro.Middle.TotalSeconds, Object), DBNull.Value)
                cmd.Parameters.Add("@IntroMiddleMediaId", Data.SqlDbType.Int).Value = If(.Intro.MiddleMediaId = 0, CType(DBNull.Value, Object), .Intro.MiddleMediaId)
                cmd.Parameters.Add("@IntroEnd", Data.SqlDbType.Float).Value = If(.Intro.End > .MediaLength.Start, CType(.Intro.End.TotalSeconds, Object), DBNull.Value)
                cmd.Parameters.Add("@IntroEndMediaId", Data.SqlDbType.Int).Value = If(.Intro.EndMediaId = 0, CType(DBNull.Value, Object), .Intro.EndMediaId)
                ' Hook start and end are written together. With a hook length they are clamped at
                ' zero, and without one both are NULL, so a half-set hook is never stored.
                If .Hook.HasLength Then
                    cmd.Parameters.Add("@HookStart", Data.SqlDbType.Float).Value = Max(.Hook.Start.TotalSeconds, 0)   ' Null is not allowed for length, zero is allowed
                    cmd.Parameters.Add("@HookEnd", Data.SqlDbType.Float).Value = Max(.Hook.End.TotalSeconds, 0)   ' Null is not allowed for length, zero is allowed
                Else
                    cmd.Parameters.Add("@HookStart", Data.SqlDbType.Float).Value = DBNull.Value
                    cmd.Parameters.Add("@HookEnd", Data.SqlDbType.Float).Value = DBNull.Value
                End If
                cmd.Parameters.Add("@HookStartMediaId", Data.SqlDbType.Int).Value = If(.Hook.StartMediaId = 0, CType(DBNull.Value, Object), .Hook.StartMediaId)
                cmd.Parameters.Add("@HookEndMediaId", Data.SqlDbType.Int).Value = If(.Hook.EndMediaId = 0, CType(DBNull.Value, Object), .Hook.EndMediaId)
                ' An empty Loops list is stored as an empty string rather than NULL. Any loops
                ' present are stored as a JSON array.
                Dim loopsJson As String = ""
                If .Loops.Count > 0 Then loopsJson = JsonConvert.SerializeObject(.Loops)
                cmd.Parameters.Add("@Loops", Data.SqlDbType.NVarChar).Value = loopsJson
                ' ExtroStart is always written, even when it is zero, unlike the other cue
                ' positions.
                cmd.Parameters.Add("@ExtroStart", Data.SqlDbType.Float).Value = .Extro.Start.TotalSeconds
                cmd.Parameters.Add("@ExtroStartMediaId", Data.SqlDbType.Int).Value = If(.Extro.StartMediaId = 0, CType(DBNull.Value, Object), .Extro.StartMediaId)
            End With

            ' A TimeStretchOption of 0 is stored as NULL.
            cmd.Parameters.Add("@TimeStretchOption", Data.SqlDbType.Int).Value = If(.TimeStretchOption = 0, CType(DBNull.Value, Object), .TimeStretchOption)
            cmd.Parameters.Add("@OutCue", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(.OutCue), DBNull.Value, CType(Left(.OutCue, 250), Object))
            cmd.Parameters.Add("@Ending", Data.SqlDbType.Int).Value = .Ending
            ' A colour equal to the MediaItem default is stored as NULL. Any other colour is
            ' written in its invariant-culture text form, so the text does not vary with the
            ' machine's culture.
            cmd.Parameters.Add("@BackColor", Data.SqlDbType.VarChar).Value = If(.BackColor = MediaItem.DefaultBackColor,
                CType(DBNull.Value, Object), .BackColor.ToString(Globalization.CultureInfo.InvariantCulture))
            cmd.Parameters.Add("@TextColor", Data.SqlDbType.VarChar).Value = If(.TextColor = MediaItem.DefaultTextColor,
                CType(DBNull.Value, Object), .TextColor.ToString(Globalization.CultureInfo.InvariantCulture))
            cmd.Parameters.Add("@BoundItemMediaId", Data.SqlDbType.Int).Value = If(.BoundItemMediaId = 0, CType(DBNull.Value, Object), .BoundItemMediaId)
            ' NotBound is written as NULL, as is a bound MediaId of 0.
            cmd.Parameters.Add("@BoundItemPosition", Data.SqlDbType.Int).Value = If(.BoundItemPosition = MediaItem.BoundItemPositionEnum.NotBound, CType(DBNull.Value, Object), .BoundItemPosition)
            ' Start and end dates go to UTC and are passed through Truncate with a one-second
            ' span. A date with no value becomes NULL.
            cmd.Parameters.Add("@StartDateUtc", Data.SqlDbType.DateTime).Value = If(.StartDateTime.HasValue, Truncate(.StartDateTime.Value.ToUniversalTime, TimeSpan.FromSeconds(1)), CType(DBNull.Value, Object))
            cmd.Parameters.Add("@EndDateUtc", Data.SqlDbType.DateTime).Value = If(.EndDateTime.HasValue, Truncate(.EndDateTime.Value.ToUniversalTime, TimeSpan.FromSeconds(1)), CType(DBNull.Value, Object))

            ' info is tested with bitwise And, so any combination of these flags can be passed.
            ' Each parameter takes the item's value only when its flag is set, and is null otherwise.
            If (info And MediaItemAdditionalInfoEnum.FirstReleaseYear) <> 0 Then cmd.Parameters.Add("@FirstReleaseYear", Data.SqlDbType.SmallInt).Value = If(Not .FirstReleaseYear.HasValue, CType(DBNull.Value, Object), .FirstReleaseYear.Value) Else cmd.Parameters.Add("@FirstReleaseYear", Data.SqlDbType.SmallInt).Value = DBNull.Value
            ' Even with the AlbumId flag set, an AlbumId of 0 is written as NULL.
            If (info And MediaItemAdditionalInfoEnum.AlbumId) <> 0 Then cmd.Parameters.Add("@AlbumId", Data.SqlDbType.Int).Value = If(.AlbumId = 0, CType(DBNull.Value, Object), .AlbumId) Else cmd.Parameters.Add("@AlbumId", Data.SqlDbType.Int).Value = DBNull.Value
            If (info And MediaItemAdditionalInfoEnum.DeletedDateTime) <> 0 Then cmd.Parameters.Add("@DeleteDateUtc", Data.SqlDbType.DateTime).Value = If(.DeleteDateTime.HasValue, CType(.DeleteDateTime.Value.ToUniversalTime, Object), CType(DBNull.Value, Object)) Else cmd.Parameters.Add("@DeleteDateUtc", Data.SqlDbType.DateTime).Value = DBNull.Value
            ' The OriginalMediaLocation flag controls both OriginalMediaLocation and
            ' MusicBrainzId. Both are capped at 1024 characters.
            If (info And MediaItemAdditionalInfoEnum.OriginalMediaLocation) <> 0 Then
                cmd.Parameters.Add("@OriginalMediaLocation", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(.OriginalMediaLocation), DBNull.Value, CType(Left(.OriginalMediaLocation, 1024), Object))
                cmd.Parameters.Add("@MusicBrainzId", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(.MusicBrainzId), DBNull.Value, CType(Left(.MusicBrainzId, 1024), Object))
            Else
                cmd.Parameters.Add("@OriginalMediaLocation", Data.SqlDbType.NVarChar).Value = DBNull.Value
                cmd.Parameters.Add("@MusicBrainzId", Data.SqlDbType.NVarChar).Value = DBNull.Value
            End If
            If info = MediaItemAdditionalInfoEnum.AllReadWrite Then
                cmd.Parameters.Add("@Guid", Data.SqlDbType.UniqueIdentifier).Value = .Guid
                cmd.Parameters.Add("@Revision", Data.SqlDbType.Int).Value = .Revision
                cmd.Parameters.Add("@SourceReference", Data.SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(writeMediaItem.SourceReference), DBNull.Value, CType(Left(writeMediaItem.SourceReference, 250), Object))
            End If
        End With

        ' StartProcessingItem is paired with StopProcessingItem in the Finally block. This keeps
        ' the pair balanced and both commands disposed even when ExecuteNonQuery throws.
        _MyriadDatabase.StartProcessingItem()
        Try
            _MyriadDatabase.ExecuteNonQuery(cmd)
        Finally
            cmd.Dispose()

            ' selectCmd exists only when the lookup ran, which is when MediaId was non-zero.
            If selectCmd IsNot Nothing Then
                selectCmd.Dispose()
            End If

            _MyriadDatabase.StopProcessingItem()
        End Try
    End Sub

    Private Sub WriteMediaCopyright(ByVal connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction, ByVal copyright As MediaCopyright)
        Dim selectCmd = _MyriadDatabase.CreateDatabaseCommand(
            "SELECT MediaId FROM MyriadMediaCopyright WHERE StationId = @StationId AND MediaId = @MediaId AND StartOffset = @StartOffset",
            connection, transaction, _MyriadDatabase.Timeouts.LiveScheduleEventDatabaseTimeout)
        AddStationIdParameterToCommand(selectCmd, StationId)
        selectCmd.Parameters.Add("@MediaId", Data.SqlDbType.Int).Value = Me._mediaItem.MediaId
        ' The offset is matched as a floating-point number of seconds, so an update happens only
        ' when the stored value equals this offset exactly. Otherwise a new row is inserted.
        selectCmd.Parameters.Add("@StartOffset", Data.SqlDbType.Float).Value = copyright.StartOffset.TotalSeconds

        ' When no row with this key is found, a new one is inserted. Otherwise the existing row's
        ' fields are all overwritten.
        Dim insertingNewRow As Boolean = selectCmd.ExecuteScalar Is Nothing
        Dim cmd As SqlClient.SqlCommand
        If insertingNewRow Then
            cmd = _MyriadDatabase.CreateDatabaseCommand(
                "INSERT INTO MyriadMediaCopyright (StationId, MediaId, StartOffset, CopyrightTitle, Performer, " _
                & "RecordingNumber, RecordingLabel, ISRC, License, Composer, Lyricist, Publisher, Promoter, Address, PRS, " _
                & "TotalDuration, MusicDuration, Custom1, Custom2, Custom3, Custom4) " _
                & "VALUES(@StationId, @MediaId, @StartOffset, @CopyrightTitle, @Performer, " _
                & "@RecordingNumber, @RecordLabel, @ISRC, @License, @Composer, @Lyricist, @Publisher, @Promoter, @Address, @PRS, " _
                & "@TotalDuration, @MusicDuration, @Custom1, @Custom2, @Custom3, @Custom4)",
                connection, transaction, _MyriadDatabase.Timeouts.LiveScheduleEventDatabaseTimeout)
        Else
            cmd = _MyriadDatabase.CreateDatabaseCommand(
                "UPDATE MyriadMediaCopyright SET CopyrightTitle = @CopyrightTitle, Performer = @Performer, " _
                & "RecordingNumber = @RecordingNumber, RecordingLabel = @RecordLabel, ISRC = @ISRC, License = @License, Composer = @Composer, Lyricist = @Lyricist, Publisher = @Publisher, Promoter = @Promoter, Address = @Address, PRS = @PRS, " _
                & "TotalDuration = @TotalDuration, MusicDuration = @MusicDuration, Custom1 = @Custom1, Custom2 = @Custom2, Custom3 = @Custom3, Custom4 = @Custom4 " _
                & "WHERE StationId = @StationId AND MediaId = @MediaId AND StartOffset = @StartOffset",
                connection, transaction, _MyriadDatabase.Timeouts.LiveScheduleEventDatabaseTimeout)
        End If

        AddStationIdParameterToCommand(cmd, StationId)

        With copyright
            cmd.Parameters.Add("@MediaId", Data.SqlDbType.Int).Value = Me._mediaItem.MediaId
            cmd.Parameters.Add("@StartOffset", Data.SqlDbType.Float).Value = .StartOffset.TotalSeconds
            ' "<= """ is true for both Nothing and an empty string in Visual Basic. Those values
            ' become NULL, while whitespace-only text is kept.
            cmd.Parameters.Add("@CopyrightTitle", Data.SqlDbType.NVarChar).Value = If(.CopyrightTitle <= "", DBNull.Value, CType(.CopyrightTitle, Object))
            cmd.Parameters.Add("@Performer", Data.SqlDbType.NVarChar).Value = If(.Performer <= "", DBNull.Value, CType(.Performer, Object))
            cmd.Parameters.Add("@RecordingNumber", Data.SqlDbType.NVarChar).Value = If(.RecordingNumber <= "", DBNull.Value, CType(.RecordingNumber, Object))
            cmd.Parameters.Add("@RecordLabel", Data.SqlDbType.NVarChar).Value = If(.RecordLabel <= "", DBNull.Value, CType(.RecordLabel, Object))
            cmd.Parameters.Add("@ISRC", Data.SqlDbType.NVarChar).Value = If(.ISRC <= "", DBNull.Value, CType(.ISRC, Object))
            cmd.Parameters.Add("@License", Data.SqlDbType.NVarChar).Value = If(.License <= "", DBNull.Value, CType(.License, Object))
            cmd.Parameters.Add("@Composer", Data.SqlDbType.NVarChar).Value = If(.Composer <= "", DBNull.Value, CType(.Composer, Object))
            cmd.Parameters.Add("@Lyricist", Data.SqlDbType.NVarChar).Value = If(.Lyricist <= "", DBNull.Value, CType(.Lyricist, Object))
            cmd.Parameters.Add("@Publisher", Data.SqlDbType.NVarChar).Value = If(.Publisher <= "", DBNull.Value, CType(.Publisher, Object))
            cmd.Parameters.Add("@Promoter", Data.SqlDbType.NVarChar).Value = If(.Promoter <= "", DBNull.Value, CType(.Promoter, Object))
            cmd.Parameters.Add("@Address", Data.SqlDbType.NVarChar).Value = If(.Address <= "", DBNull.Value, CType(.Address, Object))
            cmd.Parameters.Add("@PRS", Data.SqlDbType.NVarChar).Value = If(.PRS <= "", DBNull.Value, CType(.PRS, Object))
            ' The durations are stored only when their override flag is set, clamped at zero, so
            ' -2 s becomes 0. Without an override they are NULL.
            cmd.Parameters.Add("@TotalDuration", Data.SqlDbType.Float).Value = If(.HasTotalDurationOverride, CType(Max(.TotalDuration.TotalSeconds, 0), Object), CType(DBNull.Value, Object))
            cmd.Parameters.Add("@MusicDuration", Data.SqlDbType.Float).Value = If(.HasMusicDurationOverride, CType(Max(.MusicDuration.TotalSeconds, 0), Object), CType(DBNull.Value, Object))
            cmd.Parameters.Add("@Custom1", Data.SqlDbType.NVarChar).Value = If(.Custom1 <= "", DBNull.Value, CType(.Custom1, Object))
            cmd.Parameters.Add("@Custom2", Data.SqlDbType.NVarChar).Value = If(.Custom2 <= "", DBNull.Value, CType(.Custom2, Object))
            cmd.Parameters.Add("@Custom3", Data.SqlDbType.NVarChar).Value = If(.Custom3 <= "", DBNull.Value, CType(.Custom3, Object))
            cmd.Parameters.Add("@Custom4", Data.SqlDbType.NVarChar).Value = If(.Custom4 <= "", DBNull.Value, CType(.Custom4, Object))
        End With

        _MyriadDatabase.ExecuteNonQuery(cmd)

        cmd.Dispose()
        selectCmd.Dispose()
    End Sub

    ''' <summary>
    ''' Item packets must name an item. The shared overload treats a mediaId of 0 as "not an item",
    ''' so zero is rejected here before it could reach the category path.
    ''' </summary>
    Public Function ReadMediaPacketsForItem(connection As SqlClient.SqlConnection, ByVal transaction As SqlClient.SqlTransaction, ByVal stationId As Integer, ByVal mediaId As Integer, ByVal startDateTimeUtc As Date, ByVal endDateTimeUtc As Date, ByVal includeDeletedItems As Boolean) As ConcurrentStack(Of ReadMediaPacketsForItemResult)
        If mediaId = 0 Then Throw New ArgumentOutOfRangeException("ReadMediaPacketsForItem mediaId may not be zero", "mediaId")
        Return ReadMediaPacketsForItem(connection, transaction, stationId, mediaId, startDateTimeUtc, endDateTimeUtc, 0, includeDeletedItems)
    End Function

    ''' <summary>
    ''' Passes mediaId 0 so the shared overload takes the category branch and queries
    ''' CategoryMediaPacket by categoryNumber.
    ''' </summary>
    Public Function ReadMediaPacketsForCategory(connection As SqlClient.SqlConnection, ByVal transaction As SqlClient.SqlTransaction, ByVal stationId As Integer, ByVal categoryNumber As Integer, ByVal includeDeletedItems As Boolean) As ConcurrentStack(Of ReadMediaPacketsForItemResult)
        Return ReadMediaPacketsForItem(connection, transaction, stationId, 0, StandardDateTime, StandardDateTime, categoryNumber, includeDeletedItems)
    End Function

    ''' <summary>
    ''' Builds one query against either the item packet table or the category packet table, and
    ''' returns one result per row read.
    ''' </summary>
    Private Function ReadMediaPacketsForItem(connection As SqlClient.SqlConnection, ByVal transaction As SqlClient.SqlTransaction, ByVal stationId As Integer, ByVal mediaId As Integer, ByVal startDateTimeUtc As Date, ByVal endDateTimeUtc As Date, ByVal categoryNumber As Integer, ByVal includeDeletedItems As Boolean) As ConcurrentStack(Of ReadMediaPacketsForItemResult)
        Dim stack As New ConcurrentStack(Of ReadMediaPacketsForItemResult)

        ' Only one key may be given, because each key chooses a different table and a different
        ' result field.
        If mediaId <> 0 AndAlso categoryNumber <> 0 Then Throw New ArgumentException("mediaId and categoryNumber may not both be non-zero")

        Dim cmd As SqlClient.SqlCommand
        If mediaId <> 0 Then
            cmd = Me._MyriadDatabase.CreateDatabaseCommand("SELECT StationId, MediaId, Payload FROM MediaMediaPacket WHERE StationId = @StationId AND MediaId = @MediaId",
                connection, transaction, 0)
            ' The item query returns StationId, MediaId and Payload for every packet row of that
            ' item on the station.
            cmd.Parameters.Add("@MediaId", Data.SqlDbType.Int).Value = mediaId
        ElseIf categoryNumber <> 0 Then
            cmd = Me._MyriadDatabase.CreateDatabaseCommand("SELECT StationId, ItemTitleId, Payload FROM CategoryMediaPacket WHERE StationId = @StationId AND ItemTitleId = @ItemTitleId",
                connection, transaction, 0)
            ' Category rows key on the ItemTitleId column, which receives the category number.
            cmd.Parameters.Add("@ItemTitleId", Data.SqlDbType.Int).Value = categoryNumber
        End If
        ' The station parameter is added after the branch so that both queries share it.
        AddStationIdParameterToCommand(cmd, stationId)

        ' The callback is handed data rows from ReadRecords and builds one result from each row it
        ' is given.
        Me._MyriadDatabase.ReadRecords(Sub(dr As SqlClient.SqlDataReader)
                                           Dim r As New ReadMediaPacketsForItemResult
                                           ' This keeps the schema version that the
                                           ' constructor set from
                                           ' MediaItem.CurrentMediaSchemaVersion.
                                           r.DocumentSchemaVersion = MediaItem.CurrentMediaSchemaVersion
                                           r.StationId = CInt(dr("StationId"))
                                           ' The same mediaId test used to choose the query picks
                                           ' the column to copy. Item reads fill MediaId and
                                           ' category reads fill CategoryNumber, and the other
                                           ' field stays 0.
                                           If mediaId <> 0 Then r.MediaId = CInt(dr("MediaId")) Else r.CategoryNumber = CInt(dr("ItemTitleId"))
                                           ' TryCast yields Nothing when Payload is DBNull or not
                                           ' a byte array, so DocumentData can be Nothing.
                                           r.DocumentData = TryCast(dr("Payload"), Byte())

                                           ' ConcurrentStack is last-in first-out, so enumerating
                                           ' the result gives the rows in reverse of the order
                                           ' they were read.
                                           stack.Push(r)
                                       End Sub, cmd)

        cmd.Dispose()
        Return stack
    End Function

    ''' <summary>
    ''' One packet row read back from storage. It is a Document created at
    ''' MediaItem.CurrentMediaSchemaVersion and carries the station and either the item id or the
    ''' category number it came from.
    ''' </summary>
    Public Class ReadMediaPacketsForItemResult
        Inherits Document

        Public Sub New()
            MyBase.New(MediaItem.CurrentMediaSchemaVersion)
        End Sub

        ''' <summary>
        ''' Always filled from the row's StationId column.
        ''' </summary>
        Public StationId As Integer
        ''' <summary>
        ''' Set only for item reads, and 0 for category reads.
        ''' </summary>
        Public MediaId As Integer
        ''' <summary>
        ''' Set only for category reads, taken from the ItemTitleId column, and 0 for item reads.
        ''' </summary>
        Public CategoryNumber As Integer
    End Class

#End Region

#End Region

End Class
