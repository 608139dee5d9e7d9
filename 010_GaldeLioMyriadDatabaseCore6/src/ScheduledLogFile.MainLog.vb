' Reads a pipe-delimited main log file and turns its rows into LogItem objects for the scheduled
' log. LoadMyriadMainLogAsync walks the rows in order: a "+" row opens an hour and produces an
' hour start item, and the rows after it become song, break, split or command items until the next
' "+" row. A load period can narrow the read to a single hour, and the user is asked which period
' to load when a query is requested outside silent mode. Song rows resolve their media through the
' database and the _MediaCache field, and mode commands in an hour change the mode written onto
' that hour's start item when the hour closes. New items are collected first and handed to
' AddLogItem only after the whole file has been parsed; any exception is reported and the method
' returns False.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Threading.Tasks
Imports System.Windows
Imports Azure
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports CsvHelper
Imports CsvHelper.Configuration
Imports CsvHelper.Configuration.Attributes
Imports Newtonsoft.Json

Partial Public Class ScheduledLogFile

#Region "Main Log"

    ''' <summary>
    ''' Loads one main log file into this log and returns True when the file was read and its items
    ''' were added, False on user cancel or on any exception. filename is the file to read, and
    ''' logFileBaseDateTimeLocal supplies the date that each hour offset in the file is added to.
    ''' silentMode suppresses every message box and is passed on to the database and error calls.
    ''' currentOrNext and specificHour together choose whether every hour is loaded or only one.
    ''' </summary>
    Private Async Function LoadMyriadMainLogAsync(filename As String, logFileBaseDateTimeLocal As Date, silentMode As Boolean, currentOrNext As LoadPeriodEnum, specificHour As TimeSpan) As Task(Of Boolean)
        ' Paired with ExitMethod2 on the cancel path below and in the Finally block, so the trace
        ' exit runs on every return path.
        EnterMethod2(DebugMode.Database, "")

        ' The prompt appears only when three things hold: specificHour is negative, the period is
        ' Query, and the call is not silent. A silent Query call skips it and falls to the Case
        ' Else below, which loads every hour.
        If specificHour < TimeSpan.Zero And currentOrNext = LoadPeriodEnum.Query And Not silentMode Then
            ' Yes narrows the load to the current hour, No loads all hours, and Cancel aborts
            ' before any file access.
            Select Case MessageBox.Show(My.Resources.DatabaseResources.LogFileIsAMusicLogFileDoYouWantToLoadOnlyCurrentHourQuestionText, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
                Case MessageBoxResult.Cancel
                    ' This return happens before the Try block, so the trace exit is written here
                    ' because the Finally will not run.
                    ExitMethod2(DebugMode.Database, "User cancelled")
                    Return False
                Case MessageBoxResult.Yes
                    currentOrNext = LoadPeriodEnum.Current
                Case MessageBoxResult.No
                    currentOrNext = LoadPeriodEnum.All
            End Select
        End If

        ' Collects every item built from the file; nothing reaches the log until parsing finishes,
        ' so an exception part way through leaves the log without any item from this file.
        Dim newLogItemsToAdd As New LogItems

        ' Reduces every period to either SpecificHour with a whole-hour specificHour or All, which
        ' are the only two cases the hour filter below tests.
        Select Case currentOrNext
            Case LoadPeriodEnum.Current
                ' The current clock hour with minutes dropped, for example 14:37 gives 14:00.
                specificHour = New TimeSpan(Now.Hour, 0, 0)
                currentOrNext = LoadPeriodEnum.SpecificHour
            Case LoadPeriodEnum.NextItems
                ' Mod 24 wraps the last hour of the day, so at 23:40 this gives 00:00 rather than
                ' an invalid 24:00.
                specificHour = New TimeSpan((Now.Hour + 1) Mod 24, 0, 0)
                currentOrNext = LoadPeriodEnum.SpecificHour
            ' The caller's specificHour is used unchanged for both of these periods.
            Case LoadPeriodEnum.SpecificTime, LoadPeriodEnum.SpecificHour
                currentOrNext = LoadPeriodEnum.SpecificHour
            Case Else
                ' Covers All, Query in silent mode, and any other value.
                currentOrNext = LoadPeriodEnum.All
        End Select

        'Track the last included hour start item and the last mode seen when building the log
        Dim lastHourIncludedLogItem As LogItem = Nothing
        ' This starting value is never read, because each included hour start sets the variable
        ' from its HourMode before the hour start item is stored for later finishing; mode
        ' commands inside the hour then overwrite it.
        Dim lastHourIncludedFlags As DbCoreShared.QaeModeEnum = DbCoreShared.QaeModeEnum.AutoFade

        'Get current log structure containing the library IDs, so we don't have to retrieve the structure for each song
        Dim myLog = _MyriadDatabase?.GetSharedPlayoutLog(_StationId, silentMode)

        Try
            ' Holds the start of the current hour as a local time, even though its name says UTC.
            ' Every use converts it with ToUniversalTime.
            Dim lastHourStartDateTimeUtc As Date = logFileBaseDateTimeLocal

            ' The StreamReader is also what the progress calculation reads its position and length
            ' from.
            Using sr As New StreamReader(filename)
                ' Rows have no header line and use | as the field separator. Setting
                ' MissingFieldFound to Nothing stops a row with fewer fields than
                ' MyriadMainLogEntry maps from throwing, so short rows are read with their missing
                ' fields left empty.
                Dim myCsvConfig As New CsvHelper.Configuration.CsvConfiguration(CultureInfo.InvariantCulture) With {
                    .HasHeaderRecord = False,
                    .MissingFieldFound = Nothing,
                    .Delimiter = "|"
                }

                ' The False argument is leaveOpen, so disposing the CSV reader also disposes sr.
                Using csvTextReader As New CsvHelper.CsvReader(sr, myCsvConfig, False)
                    ' Starts at 0 so the first event fires only once the percentage reaches at
                    ' least 1.
                    Dim oldPercent As Integer = 0
                    Dim newPercent As Integer
                    ' Starts False, so item rows that come before the first "+" row are skipped.
                    Dim includeThisHour As Boolean

                    ' GetRecords yields rows lazily, one per iteration, which lets the loop stop
                    ' reading the file early with Exit For.
                    For Each csvItem In csvTextReader.GetRecords(Of MyriadMainLogEntry)
                        ' Uses the underlying stream position, which runs ahead of the parsed row
                        ' by the reader's buffer, so progress advances in buffer-sized steps. For
                        ' example, position 5000 of length 20000 gives 25. Math.Max keeps the
                        ' divisor at least 1 for an empty file.
                        newPercent = CInt(100 * (CDbl(sr.BaseStream.Position) / Math.Max(1, sr.BaseStream.Length)))
                        ' Raises the event only when the whole-number percentage changes, not once
                        ' per row.
                        If newPercent <> oldPercent Then
                            oldPercent = newPercent
                            RaiseEvent ProgressEvent(newPercent)
                        End If

                        ' Defensive skip for a row that produced no record.
                        If csvItem Is Nothing Then
                            Continue For
                        End If

                        With csvItem
                            ' Blank rows and rows with no type field are ignored without changing
                            ' any hour state.
                            If String.IsNullOrWhiteSpace(.LineType) Then
                                Continue For
                            End If

                            ' Uppercased once here; only the "+" hour marker is tested directly on
                            ' the line type, and other types are classified by GetMyriadItemType
                            ' below.
                            Dim lineItemType As String = .LineType.ToUpper
                            ' A "+" row closes the previous hour and opens the next one. The new
                            ' hour's start time comes from MediaOrReference, and its show name and
                            ' reference come from Information1 and Information2.
                            If lineItemType = "+" Then
                                'If the last hour did not get included, then add the HourStartLogItem as Hidden so the hour can be configured properly first time and mode changes work properly
                                includeThisHour = False

                                ' Finishes the previous included hour's start item through the
                                ' reference kept when it was created. It records the last mode
                                ' seen in that hour in Information(1) and adds the HourScheduled
                                ' flag. Clearing the reference stops the same item from being
                                ' finished twice.
                                If lastHourIncludedLogItem IsNot Nothing Then
                                    With lastHourIncludedLogItem
                                        .Information(1) = lastHourIncludedFlags  'The mode is stored as LIVE/AUTO/REPEAT, which is the last mode seen
                                        .ItemFlags = .ItemFlags Or LogItemFlagsEnum.HourScheduled
                                        lastHourIncludedLogItem = Nothing
                                    End With
                                End If

                                ' Setting a Date to Nothing gives Date.MinValue, which stays in
                                ' place if the hour text below does not parse.
                                lastHourStartDateTimeUtc = Nothing

                                ' A "+" row with no time leaves includeThisHour False, so the rows
                                ' up to the next "+" row are skipped.
                                If String.IsNullOrWhiteSpace(.MediaOrReference) Then
                                    Continue For
                                End If

                                ' Only the part before the first colon is used as a whole number
                                ' of hours, for example "06:00" gives 6.
                                Dim hourStartTimeParts() As String = csvItem.MediaOrReference.Split(":"c)
                                Dim hourStartIntegerTotal As Integer = -1
                                ' A parsed 6 on a base date of the 3rd gives midnight of the 3rd
                                ' plus 6 hours, so 06:00 on the 3rd. Any time of day on
                                ' logFileBaseDateTimeLocal is discarded by .Date.
                                If Integer.TryParse(hourStartTimeParts(0), hourStartIntegerTotal) Then
                                    lastHourStartDateTimeUtc = logFileBaseDateTimeLocal.Date.AddHours(hourStartIntegerTotal)
                                End If

                                ' When the file's hours are to be read as UTC, ToLocalTime
                                ' converts the hour start into local time so that it matches the
                                ' local comparison below and the later ToUniversalTime calls.
                                If _TreatLogFileTimesAsUtc Then
                                    lastHourStartDateTimeUtc = lastHourStartDateTimeUtc.ToLocalTime
                                End If

                                ' The filter assumes hours appear in ascending order. With
                                ' specificHour 14:00, hour 13 is skipped, hour 14 is included, and
                                ' reaching hour 15 stops reading the file. An earlier hour falls
                                ' through with includeThisHour still False.
                                If currentOrNext = LoadPeriodEnum.All Then
                                    includeThisHour = True
                                ElseIf lastHourStartDateTimeUtc.TimeOfDay = specificHour Then
                                    includeThisHour = True
                                ElseIf lastHourStartDateTimeUtc.TimeOfDay > specificHour Then
                                    ' The loop ends here, so none of the later rows are read. The
                                    ' previous hour's start item was already finished above,
                                    ' before this hour was tested.
                                    lastHourStartDateTimeUtc = Nothing
                                    includeThisHour = False
                                    Exit For
                                End If

                                If Not includeThisHour Then
                                    Continue For
                                End If

                                ' An hour with no show name gets the resource's imported text, and
                                ' an hour with no show reference gets an empty reference.
                                Dim showName As String = My.Resources.DatabaseResources.ImportedText
                                Dim showReference As String = ""

                                ' In Visual Basic, a string compared with > "" treats Nothing as
                                ' empty, so this is False for both Nothing and "", and Trim is
                                ' reached only for non-empty text.
                                If .Information1 > "" Then
                                    showName = .Information1.Trim
                                End If
                                If .Information2 > "" Then
                                    showReference = .Information2.Trim
                                End If

                                Dim hourStartItem As New ILog.HourStartItem
                                With hourStartItem
                                    ' Both values come from the same UTC instant. Every item in
                                    ' this hour is later given the same SequenceBase, computed
                                    ' from this hour start.
                                    .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime)
                                    .HourStartDateTimeUtc = lastHourStartDateTimeUtc.ToUniversalTime
                                    .ShowReference = showReference
                                    .ShowName = showName
                                    ' LiveAssist is the mode used when the mode field is empty or
                                    ' its first letter is anything other than A.
                                    .HourMode = DbCoreShared.QaeModeEnum.LiveAssist

                                    If csvItem.ChainTypeOrMode > "" Then
                                        ' Only the first letter counts, case-insensitively, so
                                        ' "Auto" and "a" both give AutoFade and "Live" gives
                                        ' LiveAssist.
                                        Select Case csvItem.ChainTypeOrMode.Substring(0, 1).ToUpper
                                            Case "A"
                                                .HourMode = DbCoreShared.QaeModeEnum.AutoFade
                                            Case "L"
                                                .HourMode = DbCoreShared.QaeModeEnum.LiveAssist
                                            Case Else
                                                .HourMode = DbCoreShared.QaeModeEnum.LiveAssist
                                        End Select
                                    End If
                                    ' Seeds the hour's running mode with its declared mode; $Q and
                                    ' $L commands later in the hour may replace it before the hour
                                    ' is finished.
                                    lastHourIncludedFlags = .HourMode

                                    ' Kept so that the next "+" row, or the end of the file, can
                                    ' write the final mode and the HourScheduled flag into this
                                    ' item.
                                    lastHourIncludedLogItem = .GetAsLogItem(Of LogItem)()
                                    newLogItemsToAdd.Add(lastHourIncludedLogItem)
                                End With

                                ' The hour row is complete, so it must not fall through into the
                                ' item parsing below.
                                Continue For
                            End If

                            ' Item rows belonging to hours the filter rejected, or rows before any
                            ' included hour, are dropped here.
                            If Not includeThisHour Then
                                Continue For
                            End If

                            ' A Nothing result means the row type is not recognised, and the row
                            ' adds nothing.
                            Dim asRunItemType = csvItem.GetMyriadItemType
                            If asRunItemType Is Nothing Then
                                Continue For 'Not a valid or known item to be parsed
                            End If

                            ' Get type and mode to copy to all objects

                            Dim asRunChainType As LogItemChainTypeEnum? = csvItem.GetTypeModeAsChainType
                            ' The chain type and the not-droppable setting are read once per row
                            ' and applied by every branch that builds an item.
                            Dim asRunIsNotDroppable As Boolean = csvItem.GetIsNotDroppable

                            ' Types other than Song, Break, Split and Command add nothing, so
                            ' those rows are silently ignored.
                            Select Case asRunItemType.Value
                                Case MyriadItemTypes.Song      '2
                                    ' Starts at 0, and 0 is kept when the reference does not parse
                                    ' as a number.
                                    Dim mediaId As Integer = 0
                                    Dim mediaExtReferenceString As String = ""
                                    ' Without a database the reference can only be a numeric ID.
                                    ' When external-reference lookup is enabled, the database
                                    ' resolves it and the original text is kept as
                                    ' MediaExternalReference.
                                    If _MyriadDatabase Is Nothing Then
                                        Integer.TryParse(csvItem.MediaOrReference, mediaId)
                                    ElseIf _LookupMediaIdViaExternalReference Then
                                        mediaId = Await _MyriadDatabase.Media.FindMediaIdByExternalReferenceAsync(csvItem.MediaOrReference, silentMode)
                                        mediaExtReferenceString = csvItem.MediaOrReference
                                    Else
                                        Integer.TryParse(csvItem.MediaOrReference, mediaId)
                                    End If

                                    'Add song ID/media ID offset if specified
                                    If mediaId > 0 And _MainLogAllItemsMediaOffset <> 0 Then mediaId += _MainLogAllItemsMediaOffset

                                    'Determine if the item is actually pending media, so it will not display in red on bad item display
                                    Dim itemStatus As LogItemStatusEnum = LogItemStatusEnum.Good
                                    ' An ID the database does not recognise keeps the item Good
                                    ' but adds the PendingMedia flag.
                                    If Not _MyriadDatabase.IsMediaIdValid(mediaId) Then
                                        itemStatus = itemStatus Or LogItemStatusEnum.PendingMedia
                                    End If

                                    Dim itemFromMedia As LogItem = Nothing
                                    If _MyriadDatabase IsNot Nothing AndAlso myLog IsNot Nothing Then
                                        ' Repeated songs reuse the media item cached by ID,
                                        ' passing the result of DeepCopy instead of the cached
                                        ' instance. _MediaCache is a field, so it lasts beyond
                                        ' this call, and only lookups that returned a MediaItem
                                        ' are added to it.
                                        If _MediaCache.ContainsKey(mediaId) Then
                                            itemFromMedia = myLog.GetNewLogItemFromMediaItem(_MediaCache(mediaId).DeepCopy)
                                        Else
                                            itemFromMedia = myLog.GetNewLogItemFromMediaId(mediaId)
                                            If itemFromMedia?.MediaItem IsNot Nothing Then _MediaCache(mediaId) = itemFromMedia.MediaItem
                                        End If
                                    End If

                                    ' Fallback for a song that could not be built from media,
                                    ' either because there is no database or log structure or
                                    ' because the lookup returned Nothing. It keeps the resolved
                                    ' ID and any external reference text.
                                    If itemFromMedia Is Nothing Then
                                        itemFromMedia = New LogItem With {
                                            .ItemStatus = LogItemStatusEnum.Bad,
                                            .ItemType = MyriadItemTypes.Song
                                        }
                                        itemFromMedia.ItemTitle = itemFromMedia.Reference
                                        itemFromMedia.MediaId = mediaId
                                        itemFromMedia.MediaExternalReference = mediaExtReferenceString
                                    End If

                                    With itemFromMedia
                                        ' Places the song at the start of its hour; the estimated
                                        ' start equals the sequence base time.
                                        .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime)
                                        .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc
                                        ' Replaces any status set by the media lookup or by the
                                        ' fallback with the Good or Good plus PendingMedia value
                                        ' decided above.
                                        .ItemStatus = itemStatus
                                        If .ItemType = MyriadItemTypes.Unknown Then .ItemType = MyriadItemTypes.Song
                                        ' A Library item keeps the ID it already carries; every
                                        ' other type takes the resolved mediaId.
                                        If .ItemType <> MyriadItemTypes.Library Then
                                            .MediaId = mediaId
                                        End If

                                        'Determine if sweep so the right song-like chain end parameters apply
                                        If .MediaItem IsNot Nothing AndAlso .MediaItem.IsSweeper AndAlso (Not asRunChainType.HasValue OrElse asRunChainType.Value = LogItemChainTypeEnum.Auto) Then
                                            .ChainType = LogItemChainTypeEnum.Sweep
                                        Else
                                            .ChainType = If(asRunChainType.HasValue, asRunChainType, LogItemChainTypeEnum.Auto)
                                        End If

                                        ' Only the true case is applied, so a droppable row leaves
                                        ' the item's existing IsDroppable value unchanged.
                                        If asRunIsNotDroppable Then
                                            .IsDroppable = False
                                        End If

                                        ' Text in the row overrides the media's title and artists:
                                        ' Information1 becomes the title with ItemTitleId 0, and
                                        ' Information2, when present, becomes the single artist
                                        ' with ID 0.
                                        If csvItem.Information1 > "" Or csvItem.Information2 > "" Then
                                            .ItemTitle = csvItem.Information1.Trim
                                            .ItemTitleId = 0
                                            .Artists.Clear()
                                            If csvItem.Information2 > "" Then
                                                .AddArtist(0, csvItem.Information2.Trim)
                                            End If
                                        End If

                                        .ExtSchedulerReference = csvItem.SchedulerReference
                                        If csvItem.Notes > "" Then
                                            ' Notes are URL-encoded in the file, for example
                                            ' "Live%20read" decodes to "Live read", and a "+"
                                            ' decodes to a space. Inserting at index 0 puts the
                                            ' note first.
                                            Dim decodedNote As String = WebUtility.UrlDecode(csvItem.Notes)
                                            .Notes.Insert(0, New ItemNote(decodedNote, NoteType.NotesTypeEnum.ProgramDetailNote))
                                        End If
                                    End With

                                    newLogItemsToAdd.Add(itemFromMedia)

                                ' Break and split rows carry their length in Information1; both
                                ' are built with the row's own item type.
                                Case MyriadItemTypes.Break, MyriadItemTypes.Split
                                    'The break length is given as mm:ss
                                    Dim breakText As String = If(.Information1, "").Trim

                                    ' The status stays Bad in this branch whether or not the
                                    ' length parses; only the reference time depends on the parse.
                                    Dim itemFromMedia As New LogItem With {
                                        .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime),
                                        .ItemType = asRunItemType.Value,
                                        .ItemStatus = LogItemStatusEnum.Bad
                                    }
                                    With itemFromMedia
                                        .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc

                                        Dim breakLength As TimeSpan
                                        ' A length of "03:30" parsed as mm:ss sets
                                        ' ReferenceDateTimeUtc to the hour start plus 3 minutes 30
                                        ' seconds. Text that fails to parse leaves the reference
                                        ' time unset.
                                        If breakText > "" AndAlso TimeSpan.TryParseExact(breakText, "mm\:ss", CultureInfo.InvariantCulture, breakLength) Then
                                            .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc.Add(breakLength)
                                        End If

                                        .ExtSchedulerReference = csvItem.SchedulerReference
                                        If csvItem.Notes > "" Then
                                            Dim decodedNote As String = WebUtility.UrlDecode(csvItem.Notes)
                                            .Notes.Insert(0, New ItemNote(decodedNote, NoteType.NotesTypeEnum.ProgramDetailNote))
                                        End If

                                        If asRunChainType.HasValue Then
                                            .ChainType = asRunChainType.Value
                                        End If

                                        If asRunIsNotDroppable Then
                                            .IsDroppable = False
                                        End If
                                    End With

                                    newLogItemsToAdd.Add(itemFromMedia)

                                ' Command rows are told apart by the start of Information1. The
                                ' order of tests matters: "$HOOK" also begins with "$H", so the
                                ' hook test must come before the hardware test.
                                Case MyriadItemTypes.Command
                                    'Get the time offset for the item (hour start time + current playout time)
                                    If String.IsNullOrWhiteSpace(.Information1) Then
                                        Continue For
                                    End If

                                    ' Uppercased once here; the StartsWith tests below are
                                    ' case-insensitive anyway.
                                    Dim headingText As String = .Information1.ToUpper
                                    If headingText.StartsWith("BREAK", StringComparison.InvariantCultureIgnoreCase) OrElse headingText.StartsWith("SPLIT", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' Both words have five letters, so "BREAK 02:00" gives
                                        ' "02:00", and a bare "BREAK" gives "", which then fails
                                        ' the time parse.
                                        Dim breakDuration As String = .Information1.Substring(5).Trim  ' Get everything starting at position 5 (clipping out BREAK/SPLIT and any spaces following)

                                        Dim itemFromMedia As New LogItem With {
                                            .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime),
                                            .ItemType = MyriadItemTypes.Break,
                                            .ItemStatus = LogItemStatusEnum.Bad
                                        }
                                        With itemFromMedia
                                            .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc

                                            ' A SPLIT command becomes a Good split, while a BREAK
                                            ' command stays a Bad break.
                                            If headingText.StartsWith("SPLIT", StringComparison.InvariantCultureIgnoreCase) Then
                                                .ItemType = MyriadItemTypes.Split
                                                .ItemStatus = LogItemStatusEnum.Good
                                            End If

                                            Dim breakIntegerTotal As System.TimeSpan
                                            ' An mm:ss duration becomes the reference time
                                            ' measured from the hour start; other text leaves it
                                            ' unset.
                                            If System.TimeSpan.TryParseExact(breakDuration, "mm\:ss", CultureInfo.InvariantCulture, breakIntegerTotal) Then
                                                .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc.Add(breakIntegerTotal)
                                            End If

                                            .ExtSchedulerReference = csvItem.SchedulerReference
                                            If csvItem.Notes > "" Then
                                                Dim decodedNote As String = WebUtility.UrlDecode(csvItem.Notes)
                                                .Notes.Insert(0, New ItemNote(decodedNote, NoteType.NotesTypeEnum.ProgramDetailNote))
                                            End If

                                            If asRunChainType.HasValue Then
                                                .ChainType = asRunChainType.Value
                                            End If

                                            If asRunIsNotDroppable Then
                                                .IsDroppable = False
                                            End If
                                        End With

                                        newLogItemsToAdd.Add(itemFromMedia)

                                    ElseIf headingText.StartsWith("$K", StringComparison.InvariantCultureIgnoreCase) OrElse headingText.StartsWith("$HOOK", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' Time hook group
                                        Dim hookCodeEndPos As Integer = 0
                                        ' ParseLine fills hookCodeEndPos, which is then used as
                                        ' the start of the parameter text. A value of zero or
                                        ' less, or empty text after that position, drops the row.
                                        ParseLine(.Information1, 0, " ", hookCodeEndPos, True, True)
                                        If hookCodeEndPos <= 0 Then Continue For
                                        Dim hookParams As String = .Information1.Substring(hookCodeEndPos)
                                        If hookParams = "" Then Continue For

                                        Dim itemFromMedia As New LogItem With {
                                            .ItemType = MyriadItemTypes.Hook
                                        }
                                        With itemFromMedia
                                            .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime)
                                            .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc

                                            Dim autoHook As New AutoHookParams
                                            With autoHook
                                                .NumberItems = 0
                                                ' Parameters are comma-separated in this order: item
                                                ' count, selection mode, start, separator, end and
                                                ' alternate media IDs, and number of hours. For
                                                ' example, "3,Random,100,101,102,0,2" gives 3 items,
                                                ' Random, the four IDs 100, 101, 102 and 0, and 2
                                                ' hours.
                                                Dim logicParams = hookParams.Split(","c)

                                                ' With fewer than two parameters NumberItems stays
                                                ' 0, so the item is added without the Good status,
                                                ' title or parameters set below.
                                                If logicParams.Length >= 2 Then
                                                    ' A count that does not parse leaves NumberItems at
                                                    ' 0.
                                                    Long.TryParse(logicParams(0), .NumberItems)
                                                    Dim parsedSelectionMode As AutoHookParams.SelectionModeEnum = .SelectionMode
                                                    ' Enum.TryParse accepts an exact enum member name or
                                                    ' a numeric value. Otherwise the uppercase word list
                                                    ' below is tried, and an unmatched word leaves the
                                                    ' mode unchanged.
                                                    If System.Enum.TryParse(logicParams(1), parsedSelectionMode) Then
                                                        .SelectionMode = parsedSelectionMode
                                                    Else
                                                        Select Case logicParams(1).ToUpper
                                                            Case "NEXT"
                                                                .SelectionMode = AutoHookParams.SelectionModeEnum.Next
                                                            Case "RANDOM"
                                                                .SelectionMode = AutoHookParams.SelectionModeEnum.Random
                                                            Case "NEXTREVERSE"
                                                                .SelectionMode = AutoHookParams.SelectionModeEnum.NextReverse
                                                        End Select
                                                    End If

                                                    If logicParams.Length >= 3 Then
                                                        ' Each later parameter is optional; one that does
                                                        ' not parse leaves its field at 0.
                                                        Integer.TryParse(logicParams(2), .StartMediaId)
                                                    End If

                                                    If logicParams.Length >= 4 Then
                                                        Integer.TryParse(logicParams(3), .SeparatorMediaId)
                                                    End If

                                                    If logicParams.Length >= 5 Then
                                                        Integer.TryParse(logicParams(4), .EndMediaId)
                                                    End If

                                                    If logicParams.Length >= 6 Then
                                                        Integer.TryParse(logicParams(5), .AlternateMediaId)
                                                    End If

                                                    If logicParams.Length >= 7 Then
                                                        Integer.TryParse(logicParams(6), .NumberHours)
                                                    End If
                                                    ' Missing, zero or negative hour counts become 1.
                                                    If .NumberHours <= 0 Then .NumberHours = 1
                                                End If
                                            End With

                                            ' Only a hook with at least one item becomes Good; its
                                            ' parameters are stored as JSON in
                                            ' InformationString(1), and the media ID is cleared.
                                            If autoHook.NumberItems > 0 Then
                                                .ItemStatus = LogItemStatusEnum.Good
                                                .ItemTitle = "Auto-Hook"
                                                .InformationString(1) = JsonConvert.SerializeObject(autoHook)
                                                .MediaId = 0
                                            End If
                                            If asRunChainType.HasValue Then
                                                .ChainType = asRunChainType.Value
                                            End If

                                            If asRunIsNotDroppable Then
                                                .IsDroppable = False
                                            End If
                                        End With

                                        newLogItemsToAdd.Add(itemFromMedia)

                                    ElseIf headingText.StartsWith("$G", StringComparison.InvariantCultureIgnoreCase) Then
                                        'Microphone command, with a numeric parameter following the command
                                        If String.IsNullOrWhiteSpace(.Information1) Then
                                            Continue For
                                        End If

                                        Dim itemFromMedia As New LogItem With {
                                            .ItemType = MyriadItemTypes.HardMic
                                        }
                                        With itemFromMedia
                                            .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime)
                                            .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc
                                            If csvItem.Information1.Length >= 2 Then
                                                Dim intValue As Integer = 0
                                                Dim getFirstParameterLength As Integer = 0
                                                ' ParseLine is called on the text from index 3; its
                                                ' result is read as an integer into Information(1)
                                                ' and becomes 0 if it does not parse. The length it
                                                ' reports marks where the title text starts.
                                                Integer.TryParse(ParseLine(csvItem.Information1, 3, " ", getFirstParameterLength, True, True), intValue)
                                                .Information(1) = intValue
                                                If getFirstParameterLength > 0 Then
                                                    .ItemTitle = csvItem.Information1.Substring(getFirstParameterLength).Trim
                                                End If
                                                .ItemStatus = LogItemStatusEnum.Good
                                            Else
                                                .ItemStatus = LogItemStatusEnum.Bad
                                            End If

                                            If asRunChainType.HasValue Then
                                                .ChainType = asRunChainType.Value
                                            End If

                                            If asRunIsNotDroppable Then
                                                .IsDroppable = False
                                            End If
                                        End With

                                        newLogItemsToAdd.Add(itemFromMedia)

                                    ElseIf headingText.StartsWith("$H", StringComparison.InvariantCultureIgnoreCase) Then
                                        'Commands come in the style "$HScc" where "$H" indicates it is a hardware command
                                        'Commands with a numeric parameter directly following the command are the same, such as START CARTnn
                                        If String.IsNullOrWhiteSpace(.Information1) Then
                                            Continue For
                                        End If

                                        ' Hardware commands shorter than six characters add no
                                        ' item.
                                        If csvItem.Information1.Length >= 6 Then
                                            Dim itemFromMedia As New LogItem With {
                                                .ItemType = MyriadItemTypes.Hardware
                                            }
                                            With itemFromMedia
                                                .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime)
                                                .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc
                                                Dim eventType As HardwareLineStateEnum = HardwareLineStateEnum.off
                                                ' The third character picks the line action: S is
                                                ' on, C is off, F is flash and P is pulse. Any other
                                                ' letter keeps off.
                                                Select Case UCase(Left(csvItem.Information1, 3))
                                                    Case "$HS"
                                                        eventType = HardwareLineStateEnum.on
                                                    Case "$HC"
                                                        eventType = HardwareLineStateEnum.off
                                                    Case "$HF"
                                                        eventType = HardwareLineStateEnum.flash
                                                    Case "$HP"
                                                        eventType = HardwareLineStateEnum.pulse
                                                End Select
                                                Dim numberValue As Integer = 0
                                                ' Mid is 1-based, so for "$HS12 Mic on" this reads
                                                ' "12 Mic on", takes "12" before the first space as
                                                ' the line number, and the title becomes "Mic on".
                                                Integer.TryParse(Mid(csvItem.Information1, 4).Split(" "c)(0), numberValue)
                                                .Information(1) = numberValue
                                                ' The line state is stored as invariant text in
                                                ' Information(2), next to the line number in
                                                ' Information(1).
                                                .Information(2) = ToInvariantString(eventType)
                                                If InStr(csvItem.Information1, " ") > 0 Then
                                                    .ItemTitle = Trim(Mid(csvItem.Information1, InStr(csvItem.Information1, " ") + 1))
                                                End If

                                                .ItemStatus = LogItemStatusEnum.Good
                                                If asRunChainType.HasValue Then
                                                    .ChainType = asRunChainType.Value
                                                End If

                                                If asRunIsNotDroppable Then
                                                    .IsDroppable = False
                                                End If
                                            End With

                                            newLogItemsToAdd.Add(itemFromMedia)
                                        End If

                                    ElseIf headingText.StartsWith("$L", StringComparison.InvariantCultureIgnoreCase) OrElse headingText.StartsWith("$Q", StringComparison.InvariantCultureIgnoreCase) Then
                                        'Commands indicate QAE mode.  The LiveAssist flag is default
                                        '$QA AutoFade
                                        '$QL LiveAssist
                                        '$QR Repeat
                                        lastHourIncludedFlags = DbCoreShared.QaeModeEnum.LiveAssist
                                        ' This branch adds no item; it only changes the running
                                        ' mode that is written onto the hour start item when the
                                        ' hour is finished. The third character decides: "$QA" and
                                        ' "$QR" give AutoFade, "$QL" gives LiveAssist, and
                                        ' anything else, including text shorter than three
                                        ' characters, gives LiveAssist.
                                        If csvItem.Information1 > "" AndAlso csvItem.Information1.Length >= 3 Then
                                            Select Case csvItem.Information1.Substring(2, 1).ToUpper
                                                Case "L"
                                                    lastHourIncludedFlags = DbCoreShared.QaeModeEnum.LiveAssist
                                                Case "A", "R"
                                                    lastHourIncludedFlags = DbCoreShared.QaeModeEnum.AutoFade
                                            End Select
                                        End If

                                    ElseIf headingText.StartsWith("$M", StringComparison.InvariantCultureIgnoreCase) Then
                                        'Process metadata update items
                                        Dim itemFromMedia As New LogItem With {
                                            .ItemType = MyriadItemTypes.MetadataUpdate
                                        }
                                        With itemFromMedia
                                            .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime)
                                            .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc

                                            'Commands come in the style "$M..." where $M indicates a metadata update
                                            If csvItem.Information1.Length >= 3 Then

                                                .ItemStatus = LogItemStatusEnum.Good
                                                .ItemTitle = csvItem.Information1.Substring(2).Trim
                                                .InformationString(1) = csvItem.Information1

                                                .ItemReference = csvItem.Information2  'Copy ISRC value from end parameter
                                            End If

                                            If asRunChainType.HasValue Then
                                                .ChainType = asRunChainType.Value
                                            End If

                                            If asRunIsNotDroppable Then
                                                .IsDroppable = False
                                            End If
                                        End With

                                        newLogItemsToAdd.Add(itemFromMedia)

                                    ElseIf headingText.StartsWith("$V", StringComparison.InvariantCultureIgnoreCase) OrElse headingText.StartsWith("[GPT]", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' Treat [GPT] the same as $V by putting $V in front of it
                                        If headingText.StartsWith("[GPT]", StringComparison.InvariantCultureIgnoreCase) Then
                                            ' Prefixing "$V" lets the shared Substring(2) below
                                            ' strip exactly those two characters. For example,
                                            ' "[GPT] Intro" becomes "$V[GPT] Intro", and its title
                                            ' is "[GPT] Intro".
                                            csvItem.Information1 = csvItem.Information1.Insert(0, "$V")
                                            headingText = headingText.Insert(0, "$V")
                                        End If

                                        Dim itemFromMedia As New LogItem With {
                                            .ItemType = MyriadItemTypes.AiVoiceLink
                                        }
                                        With itemFromMedia
                                            .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime)
                                            .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc
                                            ' The existing comment names the intro type that the
                                            ' value 1 stands for.
                                            .Information(3) = 1 'AiVoiceIntroType.MixAndDuck
                                            .ItemStatus = LogItemStatusEnum.Good

                                            Dim manualScriptText As String = csvItem.Information1.Substring(2).Trim  'Get the script text, after removing $V
                                            .ItemTitle = manualScriptText
                                            ' Non-empty notes replace the title text as the
                                            ' script, used after trimming but without the
                                            ' UrlDecode that the other branches apply to notes.
                                            If csvItem.Notes > "" Then manualScriptText = csvItem.Notes.Trim

                                            'Create the AI Voice Link item (it is not saved to database yet, so nothing can be done with it until playout is started -- then it gets a title reference)
                                            Dim aiVoiceLinkItem As New AiVoiceLinkItem(itemFromMedia)
                                            aiVoiceLinkItem.Sections = New List(Of AiVoiceLinkSection)({New AiVoiceLinkSection(manualScriptText)})
                                            aiVoiceLinkItem.Params.UseManualScript = True
                                            aiVoiceLinkItem.Status = AiVoiceLinkStatusEnum.PendingScriptGeneration
                                            aiVoiceLinkItem.SetIntoLogItem(itemFromMedia)

                                            If asRunChainType.HasValue Then
                                                .ChainType = asRunChainType.Value
                                            End If

                                            If asRunIsNotDroppable Then
                                                .IsDroppable = False
                                            End If
                                        End With

                                        newLogItemsToAdd.Add(itemFromMedia)

                                    ElseIf headingText.StartsWith("$R", StringComparison.InvariantCultureIgnoreCase) OrElse headingText.StartsWith("$S", StringComparison.InvariantCultureIgnoreCase) OrElse headingText.StartsWith("$T", StringComparison.InvariantCultureIgnoreCase) OrElse headingText.StartsWith("$W", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' Covers $R, $S, $T and $W. Each has a two-character code
                                        ' followed by a time, and "$T10:00" at seven characters is
                                        ' the shortest accepted.
                                        Dim instructionText As String = If(csvItem.Information1, "").Trim
                                        If instructionText.Length < 7 Then
                                            Continue For
                                        End If

                                        ' Drops the two-character code, leaving the time and any
                                        ' parameters after it.
                                        Dim referenceString As String = instructionText.Substring(2)

                                        ' Starts as a Bad label; the item becomes Good only when
                                        ' its time parses below. $T keeps the Label type.
                                        Dim itemFromMedia As New LogItem With {
                                            .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime),
                                            .ItemType = MyriadItemTypes.Label,
                                            .ItemStatus = LogItemStatusEnum.Bad
                                        }
                                        With itemFromMedia
                                            .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc

                                            If headingText.StartsWith("$R", StringComparison.InvariantCultureIgnoreCase) Then
                                                ' Wait for Record Action to be manually started
                                                .ItemType = MyriadItemTypes.RecordAction

                                            ElseIf headingText.StartsWith("$S", StringComparison.InvariantCultureIgnoreCase) Then
                                                'Stop current log when this item starts
                                                .ItemType = MyriadItemTypes.PauseLog
                                                'Is there a time delay on the pause, given after the pause time
                                                Dim pauseParts() As String = referenceString.Split({" "c})
                                                ' $S text is "mm:ss seconds", so "$S10:00 2.5" gives
                                                ' the time "10:00" and 2.5 in Information(1).
                                                ' Convert.ToSingle uses the invariant culture for the
                                                ' decimal separator. A value that does not convert,
                                                ' including an empty part from a double space,
                                                ' leaves Information(1) unset.
                                                If pauseParts.Count >= 2 Then

                                                    'Get the value and parse it as a floating point number
                                                    referenceString = pauseParts(0)

                                                    ' Any conversion failure is swallowed here, so a bad
                                                    ' seconds value never stops the load.
                                                    Try
                                                        Dim dblSeconds As Single = Convert.ToSingle(pauseParts(1), CultureInfo.InvariantCulture)
                                                        .Information(1) = dblSeconds

                                                    Catch ex As Exception
                                                        ' ignore errors
                                                    End Try
                                                End If

                                            ElseIf headingText.StartsWith("$W", StringComparison.InvariantCultureIgnoreCase) Then
                                                'Pause playing when the hardware line starts
                                                Dim pauseParts() As String = referenceString.Split({" "c})
                                                If pauseParts.Count >= 2 Then

                                                    'Continue playing only when the hardware line ends
                                                    referenceString = pauseParts(0)

                                                    'Parse the $W parameters into an end trigger
                                                    Dim endTriggerLineState As HardwareLineStateEnum = HardwareLineStateEnum.off
                                                    ' Both values start at off and 0; a prefix other
                                                    ' than $IS or $IC keeps off.
                                                    Dim endTriggerLineNumber As Integer = 0

                                                    'Parse the $W parameters. The first parameter is $W, the second is $IC nn or $IS nn
                                                    Select Case Left(pauseParts(1), 3).ToUpper
                                                        ' Only the first three characters of the second part
                                                        ' are compared, after uppercasing.
                                                        Case "$IS"
                                                            endTriggerLineState = HardwareLineStateEnum.on
                                                        Case "$IC"
                                                            endTriggerLineState = HardwareLineStateEnum.off
                                                    End Select

                                                    'Now get the number of the line to wait for
                                                    endTriggerLineNumber = Val(Mid(pauseParts(1), 4))
                                                    ' The list is created only when needed, so an
                                                    ' existing list keeps earlier triggers and the new
                                                    ' one is appended.
                                                    If .EndTriggers Is Nothing Then
                                                        .EndTriggers = New List(Of LogItem.EndTrigger)
                                                    End If

                                                    'Add the end trigger to the label item so the $W is processed when it ends
                                                    .EndTriggers.Add(New LogItem.EndTrigger(endTriggerLineState, endTriggerLineNumber))
                                                End If
                                            End If

                                            'Get the specific time offset for the item (hour start time + current playout time)
                                            If referenceString > "" Then
                                                ' The format is chosen by length: nine or more
                                                ' characters expects mm:ss.fff, as in "10:00.500";
                                                ' eight expects mm:ss.ff, as in "10:00.50"; anything
                                                ' shorter expects mm:ss, as in "10:00". A parsed
                                                ' time becomes the offset from the hour start and
                                                ' makes the item Good.
                                                Dim labelTime As TimeSpan
                                                If referenceString.Length >= 9 Then 'look for mm:ss.fff time format
                                                    If TimeSpan.TryParseExact(referenceString, "mm\:ss\.fff", CultureInfo.InvariantCulture, labelTime) Then
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc.Add(labelTime)
                                                        .ItemStatus = LogItemStatusEnum.Good
                                                    Else
                                                        ' A time that fails to parse keeps the item Bad and,
                                                        ' unless silent, shows the original instruction
                                                        ' text; the item is still added.
                                                        If Not silentMode Then
                                                            MessageBox.Show(String.Format(My.Resources.DatabaseResources.TimeInstructionValueWasNotValidTimeInFormatMmSsHhhMmSsHhOrMmSsText, instructionText), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                        End If
                                                    End If
                                                ElseIf referenceString.Length >= 8 Then 'look for mm:ss.ff time format
                                                    If TimeSpan.TryParseExact(referenceString, "mm\:ss\.ff", CultureInfo.InvariantCulture, labelTime) Then
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc.Add(labelTime)
                                                        .ItemStatus = LogItemStatusEnum.Good
                                                    Else
                                                        If Not silentMode Then
                                                            MessageBox.Show(String.Format(My.Resources.DatabaseResources.TimeInstructionValueWasNotValidTimeInFormatMmSsHhhMmSsHhOrMmSsText, instructionText), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                        End If
                                                    End If
                                                Else
                                                    If TimeSpan.TryParseExact(referenceString, "mm\:ss", CultureInfo.InvariantCulture, labelTime) Then
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc.Add(labelTime)
                                                        .ItemStatus = LogItemStatusEnum.Good
                                                    Else
                                                        If Not silentMode Then
                                                            MessageBox.Show(String.Format(My.Resources.DatabaseResources.TimeInstructionValueWasNotValidTimeInFormatMmSsHhhMmSsHhOrMmSsText, instructionText), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                        End If
                                                    End If
                                                End If
                                            End If  'If referenceString > "" Then

                                            ' The scheduler reference and the decoded note are
                                            ' applied to every $R, $S, $T and $W item whether or
                                            ' not its time parsed.
                                            .ExtSchedulerReference = csvItem.SchedulerReference
                                            If csvItem.Notes > "" Then
                                                Dim decodedNote As String = WebUtility.UrlDecode(csvItem.Notes)
                                                .Notes.Insert(0, New ItemNote(decodedNote, NoteType.NotesTypeEnum.ProgramDetailNote))
                                            End If

                                            If asRunChainType.HasValue Then
                                                .ChainType = asRunChainType.Value
                                            End If

                                            If asRunIsNotDroppable Then
                                                .IsDroppable = False
                                            End If
                                        End With

                                        newLogItemsToAdd.Add(itemFromMedia)

                                    Else
                                        'Others that are not defined but need handling
                                        Dim itemFromMedia As New LogItem With {
                                            .ItemType = MyriadItemTypes.Library
                                        }
                                        ' Any other command text becomes a Good library item whose
                                        ' title is the raw command text.
                                        With itemFromMedia
                                            .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastHourStartDateTimeUtc.ToUniversalTime)
                                            .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc
                                            .ItemTitle = csvItem.Information1  'Copy the reference string to the item title for comments and others

                                            .ItemStatus = LogItemStatusEnum.Good
                                            If csvItem.Notes > "" Then
                                                Dim decodedNote As String = WebUtility.UrlDecode(csvItem.Notes)
                                                .Notes.Insert(0, New ItemNote(decodedNote, NoteType.NotesTypeEnum.ProgramDetailNote))
                                            End If

                                            If asRunChainType.HasValue Then
                                                .ChainType = asRunChainType.Value
                                            End If

                                            If asRunIsNotDroppable Then
                                                .IsDroppable = False
                                            End If
                                        End With

                                        newLogItemsToAdd.Add(itemFromMedia)

                                    End If

                            End Select

                        End With 'csvItem

                    Next 'csvItem

                    ' Closes the file before the last hour is finished; the disposal by the Using
                    ' blocks that follows has no further effect on a closed reader.
                    sr.Close()

                    'If the last hour date entry just got processed, then catch it and treat it as an Hour Start Item as Hidden as well
                    If lastHourIncludedLogItem IsNot Nothing Then
                        With lastHourIncludedLogItem
                            .Information(1) = lastHourIncludedFlags  'The mode is stored as LIVE/AUTO/REPEAT, which is the last mode seen
                            .ItemFlags = .ItemFlags Or LogItemFlagsEnum.HourScheduled
                            lastHourIncludedLogItem = Nothing
                        End With
                    End If
                End Using 'csvTextReader

            End Using 'sr

            'Add all the new items to the log, without refreshing the display after each addition.   If not done, then the addition of items slows down with every insertion
            For i = 0 To newLogItemsToAdd.Count - 1
                ' Items are added in file order.
                AddLogItem(newLogItemsToAdd(i), True, True, silentMode)
            Next

            ' Also returned when the file held no matching hours and no items were added.
            Return True

        Catch ex As Exception
            ' Any failure, such as a missing file, a CSV read error or a database lookup error, is
            ' reported with the filename, respecting silentMode, and returns False. Because adding
            ' happens last, a parse failure adds no items.
            ReportError(String.Format(My.Resources.DatabaseResources.ReadingLogFileValueText, filename), ex, silentMode, False)
            Return False
        Finally
            ' Runs on every return inside the Try, including the successful one, so the trace exit
            ' is never missed there.
            ExitMethod2(DebugMode.Database, "")
        End Try

    End Function


#End Region

End Class
