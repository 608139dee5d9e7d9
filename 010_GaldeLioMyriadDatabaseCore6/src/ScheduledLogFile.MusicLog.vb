' Imports a fixed-column text music log into the station's log, turning hour header lines into
' hour start items and item lines into log items built through the database's shared playout log.
' LoadMusicLogAsync first settles which hour to load, asking the user only when running
' interactively with no hour given. It then reads the file line by line, raising progress events
' and skipping lines outside the chosen hour. Each open hour start item is finished with its mode
' and the HourScheduled flag when the next header arrives or reading ends. Items are collected in
' a local list and passed to AddLogItem only after reading finishes without an exception. The
' media cache, media id offsets and the UTC option come from fields of the class.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports ILog = GaldeLio.MyriadMediaEngineCore6.ILog
Imports NoteTypeEnum = GaldeLio.MyriadMediaEngineCore6.NoteType.NotesTypeEnum
Imports SearcheableFieldEnum = GaldeLio.MyriadMediaEngineCore6.SearchRequest.SearchFieldEnum

Partial Public Class ScheduledLogFile

#Region "MUSIC LOG"

    ''' <summary>
    ''' Returns False when the user cancels or reading throws. Otherwise it returns True, including
    ''' when reading stops early at a later hour or at a header that MusicLogGetTitleInfo rejects;
    ''' the items read up to that point are still added.
    ''' </summary>
    Private Async Function LoadMusicLogAsync(filename As String, silentMode As Boolean, currentOrNext As LoadPeriodEnum, specificHour As TimeSpan) As Task(Of Boolean)

        ' A negative specificHour means no hour was given. The question is asked only for Query
        ' when not in silent mode: Yes loads the current hour, No loads the whole file.
        If specificHour < TimeSpan.Zero And currentOrNext = LoadPeriodEnum.Query And Not silentMode Then

            Select Case MessageBox.Show(My.Resources.DatabaseResources.LogFileIsAMusicLogFileDoYouWantToLoadOnlyCurrentHourQuestionText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question)

                Case MessageBoxResult.Cancel

                    Return False

                Case MessageBoxResult.Yes

                    currentOrNext = LoadPeriodEnum.Current

                Case MessageBoxResult.No

                    currentOrNext = LoadPeriodEnum.All

            End Select

        End If

        Dim newCollection As New LogItems

        ' Reduces the period to SpecificHour or All, so the loop only has to tell those two apart.
        ' Example: at 23:40, Current gives 23:00 and NextItems gives (23 + 1) Mod 24 = 0, that is
        ' 00:00. SpecificTime keeps the given value unrounded, so it matches only a header with
        ' exactly that time of day. In silent mode an unanswered Query falls to All.
        Select Case currentOrNext

            Case LoadPeriodEnum.Current

                specificHour = New TimeSpan(Now.Hour, 0, 0)

                currentOrNext = LoadPeriodEnum.SpecificHour

            Case LoadPeriodEnum.NextItems

                specificHour = New TimeSpan((Now.Hour + 1) Mod 24, 0, 0)

                currentOrNext = LoadPeriodEnum.SpecificHour

            Case LoadPeriodEnum.SpecificTime, LoadPeriodEnum.SpecificHour

                currentOrNext = LoadPeriodEnum.SpecificHour

            Case Else

                currentOrNext = LoadPeriodEnum.All

        End Select

        ' playoutLog may be Nothing; item lines then fall back to blank log items further down.
        Dim playoutLog = _MyriadDatabase.GetSharedPlayoutLog(_StationId, silentMode)

        Try

            ' hourStartItem is the hour start item still open. Its QaeMode and HourScheduled flag
            ' are written only when it is closed, because break notes inside the hour can change
            ' QaeMode.
            Dim hourStartItem As LogItem = Nothing

            Dim QaeMode = DbCoreShared.QaeModeEnum.LiveAssist

            Dim hourIncludes As Boolean

            Dim timeStamp As DateTime

            Dim _title As String = ""

            Dim thisLine As String

            Dim mediaExternalReference As String

            Dim crntLvl As LogItemStatusEnum

            Dim newLogItem As LogItem

            ' Set by a break note that reports Automation and reset at each hour header.
            Dim isHourFrequentItemsScheduled As Boolean = False

            Dim chainTypeWhenNotAutoSweep As LogItemChainTypeEnum

            Using reader As New StreamReader(filename)

                Dim newPercent As Integer

                Dim lastPercent = 0

                While reader.Peek() >= 0

                    ' Position belongs to the underlying stream, which the StreamReader reads
                    ' ahead in buffered chunks, so the percentage advances in steps. Assigning the
                    ' Double to an Integer rounds it, and an event is raised only when the rounded
                    ' value changes. For an empty file Peek returns -1, so this line never runs.
                    newPercent = 100 * (reader.BaseStream.Position / reader.BaseStream.Length)

                    If (newPercent <> lastPercent) Then

                        lastPercent = newPercent

                        RaiseEvent ProgressEvent(newPercent)

                    End If

                    ' With no hour filter every line is included. Otherwise hourIncludes stays
                    ' False until a header matching specificHour is found.
                    If specificHour < TimeSpan.Zero Or currentOrNext = LoadPeriodEnum.All Then

                        hourIncludes = True

                    End If

                    thisLine = reader.ReadLine()

                    ' A leading form-feed character (character code 12) is dropped so that the
                    ' first character can serve as the line's type code.
                    If Left(thisLine, 1) = Convert.ToChar(12) Then

                        thisLine = Mid(thisLine, 2)

                    End If

                    ' A "+" line is an hour header. The previous hour start item is closed before
                    ' the new header is parsed.
                    If Left(thisLine, 1) = "+" Then

                        If hourStartItem IsNot Nothing Then

                            With hourStartItem

                                .Information(LogItemColumnEnum.QaeMode) = QaeMode

                                .ItemFlags = .ItemFlags Or LogItemFlagsEnum.HourScheduled

                            End With

                            hourStartItem = Nothing

                        End If

                        timeStamp = Nothing
                        _title = ""

                        ' MusicLogGetTitleInfo fills timeStamp and _title from the header and is
                        ' also given the reader. If it fails, reading ends, but the items already
                        ' collected are still added.
                        If MusicLogGetTitleInfo(reader, thisLine, timeStamp, _title, silentMode) = False Then

                            timeStamp = Nothing

                            Exit While

                        End If

                        If _TreatLogFileTimesAsUtc Then

                            timeStamp = timeStamp.ToLocalTime

                        End If

                        ' Only the time of day is compared; the date is ignored. Example with
                        ' specificHour 14:00: a 13:00 header and its lines are skipped, 14:00 is
                        ' included, and a 14:30 or 15:00 header ends reading. If no header equals
                        ' the hour exactly, the first later header stops reading with nothing
                        ' collected.
                        If currentOrNext = LoadPeriodEnum.All Then

                            hourIncludes = True

                        ElseIf timeStamp.TimeOfDay = specificHour Then

                            hourIncludes = True

                        ElseIf timeStamp.TimeOfDay > specificHour Then 'EXIT HERE

                            timeStamp = Nothing

                            hourIncludes = False

                            Exit While

                        End If

                        If hourIncludes = False Then

                            Continue While

                        End If

                        ' The hour start item's sequence base comes from the header time converted
                        ' to UTC. The title serves as both show reference and show name. Both the
                        ' item and QaeMode start the hour as LiveAssist.
                        Dim hourItem As New ILog.HourStartItem

                        hourItem.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(timeStamp.ToUniversalTime)
                        hourItem.HourStartDateTimeUtc = timeStamp.ToUniversalTime
                        hourItem.ShowReference = _title
                        hourItem.ShowName = _title
                        hourItem.HourMode = DbCoreShared.QaeModeEnum.LiveAssist

                        QaeMode = DbCoreShared.QaeModeEnum.LiveAssist

                        hourStartItem = hourItem.GetAsLogItem(Of LogItem)()

                        isHourFrequentItemsScheduled = False

                        newCollection.Add(hourStartItem)

                    Else

                        ' Skips lines belonging to an hour outside the filter, and, when
                        ' filtering, lines that come before any header.
                        If hourIncludes = False Then

                            Continue While

                        End If

                        Select Case Left(thisLine, 1)

                            Case "+"

                                If MusicLogGetTitleInfo(reader, thisLine, timeStamp, _title, silentMode) = False Then

                                    timeStamp = Nothing

                                    Exit While

                                End If

                                If _TreatLogFileTimesAsUtc Then

                                    timeStamp = timeStamp.ToLocalTime

                                End If

                                Exit While

                            ' Lines starting with these characters, and blank lines, produce no
                            ' item.
                            Case "="

                                'comment

                            Case ";"

                                'comment

                            Case "*"

                                'comment

                            Case "-"

                                'comment

                            Case "'"

                                'comment

                            Case ""

                                'comment

                            Case ":"

                                ' Like item lines, a break note takes its sequence base from the
                                ' latest header's timestamp, not from a time on its own line.
                                newLogItem = New LogItem

                                With newLogItem
                                    .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(timeStamp.ToUniversalTime)
                                    .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc

                                    ' Text from column 101 onward is URL-decoded and becomes a
                                    ' general note.
                                    Dim noteText As String = Trim$(Mid$(thisLine, 101))

                                    If noteText > "" Then

                                        If .Notes Is Nothing Then .Notes = New ObservableCollection(Of ItemNote)

                                        noteText = WebUtility.UrlDecode(noteText)

                                        .Notes.Add(New MediaNote(noteText, NoteTypeEnum.General))

                                    End If
                                End With

                                ' The break item is added only when MusicLogProcessBreakNote
                                ' returns True.
                                If MusicLogProcessBreakNote(timeStamp.TimeOfDay, thisLine, newLogItem, QaeMode, False) = True Then newCollection.Add(newLogItem)

                                ' Automation reported by the break note is kept and also noted in
                                ' the flag. The mode is what the hour start item records when the
                                ' hour is closed.
                                If QaeMode = DbCoreShared.QaeModeEnum.Automation Then

                                    isHourFrequentItemsScheduled = True

                                End If

                            ' "@" and "#" lines set no item type from their letter; the type then
                            ' comes from the media, or defaults to PlayOutItem.
                            Case "@", "#", "A", "C", "S", "L", "W", "N", "U", "B"

                                Dim firstComment = ""
                                Dim secondComment = ""

                                ' An "@" line consumes up to two following lines: the first
                                ' whenever one exists, and the second only if the first is not
                                ' blank. Consumed lines are never parsed as lines of their own.
                                If Left(thisLine, 1) = "@" Then

                                    If reader.EndOfStream = False Then

                                        firstComment = reader.ReadLine
                                        If Trim$(firstComment) <> "" And reader.EndOfStream = False Then secondComment = reader.ReadLine

                                    End If

                                End If

                                ' Columns 2 to 8 hold either a numeric media id or, when lookup by
                                ' external reference is on, the external reference. A non-numeric
                                ' id leaves _mediaId at 0.
                                Dim _itemName = Trim$(Mid$(thisLine, 2, 7))

                                Dim _mediaId As Integer = 0

                                Dim midRef As String = ""

                                Dim itemStatus = LogItemStatusEnum.Good

                                mediaExternalReference = ""

                                If _LookupMediaIdViaExternalReference = True Then

                                    _mediaId = Await _MyriadDatabase.Media.FindMediaIdByExternalReferenceAsync(_itemName, True)

                                    midRef = _itemName

                                Else

                                    Integer.TryParse(_itemName, _mediaId)

                                End If

                                Dim _itemType As MyriadItemTypes = Nothing

                                Dim _chainType As LogItemChainTypeEnum = LogItemChainTypeEnum.Auto

                                ' Per-type offsets apply only to positive ids; the main-log offset
                                ' is then added for every letter. Example: an "S" line with id
                                ' 120, songs offset 1000 and main offset 50 gives 1170. Ids found
                                ' by external reference are offset in the same way.
                                Select Case Left(thisLine, 1)

                                    Case "A" 'Ad

                                        _itemType = MyriadItemTypes.Advert
                                        If _mediaId > 0 And _AdvertsMediaOffset <> 0 Then _mediaId += _AdvertsMediaOffset

                                    Case "C" 'Play Out Item

                                        _itemType = MyriadItemTypes.PlayOutItem

                                    Case "N" 'Advert Break Start

                                        _itemType = MyriadItemTypes.AdvertBreakStart

                                    Case "U" 'Advert Break End

                                        _itemType = MyriadItemTypes.AdvertBreakEnd

                                    Case "B" 'Force Stop Item

                                        _itemType = MyriadItemTypes.ForceStop

                                    Case "S" 'Song

                                        _itemType = MyriadItemTypes.Song
                                        If _mediaId > 0 And _SongsMediaOffset <> 0 Then _mediaId += _SongsMediaOffset

                                    Case "L" 'Link

                                        _itemType = MyriadItemTypes.Link
                                        If _mediaId > 0 And _LinksMediaOffset <> 0 Then _mediaId += _LinksMediaOffset

                                    Case "W" 'Sweep

                                        _itemType = MyriadItemTypes.Link
                                        _chainType = LogItemChainTypeEnum.Sweep

                                End Select

                                If _mediaId > 0 And _MainLogAllItemsMediaOffset <> 0 Then _mediaId += _MainLogAllItemsMediaOffset

                                ' Validity is checked on the offset id. An invalid id still
                                ' produces an item, but the item is marked PendingMedia.
                                If _MyriadDatabase.IsMediaIdValid(_mediaId) = False Then itemStatus = itemStatus Or LogItemStatusEnum.PendingMedia

                                Dim newMyriadItem As LogItem = Nothing

                                If _MyriadDatabase IsNot Nothing Then

                                    Dim _theMedia As MediaItem

                                    If playoutLog IsNot Nothing Then

                                        ' The cache is keyed by the final media id. On a hit, the
                                        ' item is built from a DeepCopy of the cached media. On a
                                        ' miss, the playout log loads the media by id and its
                                        ' media item is cached for later lines.
                                        If _MediaCache.ContainsKey(_mediaId) Then

                                            _theMedia = _MediaCache(_mediaId).DeepCopy

                                            newMyriadItem = playoutLog.GetNewLogItemFromMediaItem(_theMedia)

                                        Else

                                            newMyriadItem = playoutLog.GetNewLogItemFromMediaId(_mediaId)

                                            If newMyriadItem?.MediaItem IsNot Nothing Then _MediaCache(_mediaId) = newMyriadItem.MediaItem

                                        End If

                                    End If

                                    ' The chain type stored with the media replaces the one set
                                    ' from the line letter, except the Sweep chosen for "W".
                                    If newMyriadItem IsNot Nothing AndAlso _chainType <> LogItemChainTypeEnum.Sweep Then _chainType = newMyriadItem.ChainType

                                End If

                                ' If no item could be built, a blank LogItem is used, and a line
                                ' with no type letter becomes a PlayOutItem.
                                If newMyriadItem Is Nothing Then

                                    newMyriadItem = New LogItem

                                    If _itemType = Nothing Then

                                        _itemType = MyriadItemTypes.PlayOutItem

                                    End If

                                End If

                                With newMyriadItem

                                    .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(timeStamp.ToUniversalTime)
                                    .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc
                                    .ItemStatus = itemStatus

                                    .ChainType = _chainType

                                    ' A type set from the line letter wins. Otherwise the media's
                                    ' own type is kept, or PlayOutItem if it has none.
                                    ' MarkerAutomatic items do not receive the line's media id.
                                    If _itemType <> Nothing Then

                                        .ItemType = _itemType

                                    ElseIf .ItemType = Nothing Then

                                        .ItemType = MyriadItemTypes.PlayOutItem

                                    End If

                                    If .ItemType <> MyriadItemTypes.MarkerAutomatic Then .MediaId = _mediaId

                                    .MediaExternalReference = midRef

                                    ' Fixed columns: the title is columns 10 to 42 and the artist
                                    ' columns 44 to 63. A second artist is read from the same
                                    ' columns of the first "@" comment line. Both artists get id
                                    ' 0.
                                    .ItemTitle = Trim$(Mid$(thisLine, 10, 33))

                                    Dim _artist As String = Trim$(Mid$(thisLine, 44, 20))

                                    If _artist > "" Then .AddArtist(New ArtistInfo(0, _artist))

                                    Dim _artist2 As String = Trim$(Mid$(firstComment, 44, 20))

                                    If _artist2 > "" Then .AddArtist(New ArtistInfo(0, _artist2))

                                    'NOTE
                                    Dim _note As String = Trim$(Mid$(thisLine, 101))

                                    ' The note from column 101 onward is URL-decoded. If that is
                                    ' empty, columns 10 to 80 of the second "@" comment line are
                                    ' used as they stand, without decoding.
                                    If _note > "" Then _note = WebUtility.UrlDecode(_note)


                                    If _note = "" Then _note = Trim$(Mid$(secondComment, 10, 71))

                                    If _note > "" Then

                                        If .Notes Is Nothing Then .Notes = New ObservableCollection(Of ItemNote)

                                        .Notes.Add(New MediaNote(_note, NoteTypeEnum.General))

                                    End If

                                    ' The chain code is the first non-blank character of columns
                                    ' 80 to 84, uppercased; it overrides the chain type unless
                                    ' that is Sweep. Example: " f" becomes "F", giving Auto plus
                                    ' NotDroppable. A blank or unlisted code keeps the chain type
                                    ' from the media or the line letter.
                                    If .ChainType <> LogItemChainTypeEnum.Sweep Then

                                        Dim _chainCode = UCase$(Left$(Trim$(Mid$(thisLine, 80, 5)), 1))

                                        Select Case _chainCode

                                            Case "@", "A" 'Auto Start Chain

                                                .ChainType = LogItemChainTypeEnum.Sweep

                                            Case "X", "N", "O" 'No Chaining

                                                .ChainType = LogItemChainTypeEnum.Auto

                                            Case "#", "F" 'Chain Fade

                                                .ChainType = LogItemChainTypeEnum.Auto
                                                .ItemFlags = .ItemFlags Or LogItemFlagsEnum.NotDroppable

                                            Case "-", "Y", "P" 'Hard Back

                                                .ChainType = LogItemChainTypeEnum.Stop

                                            Case "+", "C" 'Chain Add

                                                .ChainType = LogItemChainTypeEnum.Stop
                                                .ItemFlags = .ItemFlags Or LogItemFlagsEnum.NotDroppable

                                        End Select

                                    End If

                                    If isHourFrequentItemsScheduled = True And .ChainType = LogItemChainTypeEnum.Stop Then .ChainType = LogItemChainTypeEnum.Stop

                                End With

                                newCollection.Add(newMyriadItem)

                        End Select

                    End If

                End While

                ' Closes the hour start item still open when reading ends, the same way a new
                ' header does.
                reader.Close()

                If hourStartItem IsNot Nothing Then

                    With hourStartItem

                        .Information(LogItemColumnEnum.QaeMode) = QaeMode

                        .ItemFlags = .ItemFlags Or LogItemFlagsEnum.HourScheduled

                        hourStartItem = Nothing

                    End With

                End If

            End Using

        Catch ex As Exception

            ' On any exception the error is reported, and the collected items are discarded
            ' without being added.
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingFromFileValueText, filename), ex, silentMode, False)

            Return False

        End Try

        ' Items are added in file order, and only after the whole read has finished.
        For i As Integer = 0 To newCollection.Count - 1

            AddLogItem(newCollection(i), True, True, silentMode)

        Next

        Return True

    End Function

#End Region

End Class
