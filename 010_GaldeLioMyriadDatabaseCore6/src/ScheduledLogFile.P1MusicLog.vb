' Reads a delimited music log file whose name carries its date, optionally with an hour, and turns
' it into hour-start items, media items and break pseudo-items for the log. The date and hour come
' from the file name, because entries hold no times of their own. Each #HOURSTART line moves the
' timestamp by a number of hours and opens a new hour item. Every other line becomes either a
' media item, looked up in the shared playout log, or a pseudo-item built from its note field.
' Items are buffered locally and handed to AddLogItem only after the whole file has been read.
Option Explicit On
Option Strict On
Imports System.IO
Imports System.Text
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Partial Public Class ScheduledLogFile

#Region "Load"

    ''' <summary>
    ''' Returns False when the user cancels, when the file name gives no usable date, when a name
    ''' with an hour does not match the requested hour, or when reading fails, and True otherwise. A
    ''' negative specificHour means no hour was chosen. currentOrNext and specificHour are reduced
    ''' below to either SpecificHour or All.
    ''' </summary>
    Private Async Function LoadP1MusicLogAsync(ByVal filename As String, ByVal silentMode As Boolean, ByVal currentOrNext As LoadPeriodEnum, ByVal specificHour As TimeSpan) As Task(Of Boolean)

        'If these were specified and the content turned out to be music, we can only focus on one hour since P1 music log entries do not contain event times.
        If specificHour < TimeSpan.Zero And currentOrNext = LoadPeriodEnum.Query And Not silentMode Then
            ' The prompt appears only when no hour was given, the period is Query and the load is
            ' not silent. Yes limits the load to the current hour, No loads everything and Cancel
            ' stops the load.
            Dim result As MessageBoxResult = MessageBox.Show(My.Resources.DatabaseResources.LogFileIsAMusicLogFileDoYouWantToLoadOnlyCurrentHourQuestionText, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
            If result = MessageBoxResult.Cancel Then
                Return False
            ElseIf result = MessageBoxResult.Yes Then
                currentOrNext = LoadPeriodEnum.Current
            ElseIf result = MessageBoxResult.No Then
                currentOrNext = LoadPeriodEnum.All
            End If
        End If

        Dim newHourItem As ILog.HourStartItem
        ' Holds every item built from the file until reading finishes, so a read error leaves the
        ' log untouched.
        Dim newItems As New LogItems


        ' Reduces the period to SpecificHour or All. From here on specificHour is compared with
        ' each hour's time of day.
        Select Case currentOrNext
            Case LoadPeriodEnum.Current
                ' Truncates the clock to the whole hour, so 14:37 becomes 14:00:00.
                specificHour = New TimeSpan(Date.Now.Hour, 0, 0)
                currentOrNext = LoadPeriodEnum.SpecificHour

            Case LoadPeriodEnum.NextItems
                ' Only the time of day is used, so at 23:xx this gives (23 + 1) Mod 24 = 0, which
                ' is 00:00:00.
                specificHour = New TimeSpan((Date.Now.Hour + 1) Mod 24, 0, 0)
                currentOrNext = LoadPeriodEnum.SpecificHour

            Case LoadPeriodEnum.SpecificTime, LoadPeriodEnum.SpecificHour
                ' SpecificTime is treated like SpecificHour, and specificHour is used exactly as
                ' passed.
                currentOrNext = LoadPeriodEnum.SpecificHour

            Case Else
                ' Query that was not answered by the prompt, for example in silent mode, falls
                ' through to All.
                currentOrNext = LoadPeriodEnum.All

        End Select


        ' Starts False. Lines are imported only while this is True, and the hour filters below
        ' switch it per hour.
        Dim import As Boolean
        ' The hour item most recently added. The next #HOURSTART line or the end of the file
        ' completes it with the hour mode in Information(1) and the HourScheduled flag.
        Dim lastHourItem As LogItem = Nothing
        Dim lastItemHourMode As DbCoreShared.QaeModeEnum = DbCoreShared.QaeModeEnum.AutoFade
        ' Used as both the show reference and the show name of every generated hour item.
        Dim importTag As String = My.Resources.DatabaseResources.ImportedText
        Dim filenameOnly As String = Path.GetFileNameWithoutExtension(filename)
        Dim importedDateTime As Date
        Try
            ' A name of ten or more characters must match yyyyMMddHH exactly. Because
            ' TryParseExact needs the whole string to match, any extra character makes the load
            ' fail.
            If filenameOnly.Length >= "yyyyMMddHH".Length Then

                If Not Date.TryParseExact(filenameOnly, "yyyyMMddHH", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, importedDateTime) Then
                    If Not silentMode Then
                        MessageBox.Show(String.Format(My.Resources.DatabaseResources.DateTimeCouldNotBeDeterminedFromLogfileValueText, filename), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End If
                    Return False
                End If

                ' An hour-named file is imported only if its hour equals the requested hour. A
                ' later hour sets import False, and an earlier hour leaves import at its initial
                ' False, so either way the method returns False.
                If currentOrNext = LoadPeriodEnum.All Then
                    import = True
                ElseIf importedDateTime.TimeOfDay = specificHour Then
                    import = True
                ElseIf importedDateTime.TimeOfDay > specificHour Then
                    importedDateTime = Nothing
                    import = False
                End If

                If Not import Then
                    Return False
                End If

                ' Files named with an hour get a leading hour item straight away. It is already
                ' flagged HourScheduled and is also kept in lastHourItem for completion later.
                newHourItem = New ILog.HourStartItem()
                newHourItem.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(importedDateTime.ToUniversalTime)
                newHourItem.HourStartDateTimeUtc = importedDateTime.ToUniversalTime
                newHourItem.ShowReference = importTag
                newHourItem.ShowName = importTag
                newHourItem.HourMode = DbCoreShared.QaeModeEnum.AutoFade
                newHourItem.HourFlags = newHourItem.HourFlags Or LogItemFlagsEnum.HourScheduled
                lastHourItem = newHourItem.GetAsLogItem(Of LogItem)()
                newItems.Add(lastHourItem)

            ElseIf filenameOnly.Length >= "yyyyMMdd".Length Then
                If Not Date.TryParseExact(filenameOnly, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, importedDateTime) Then
                    If Not silentMode Then
                        MessageBox.Show(String.Format(My.Resources.DatabaseResources.DateTimeCouldNotBeDeterminedFromLogfileValueText, filename), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End If
                    Return False
                End If
            Else
                ' Names shorter than eight characters cannot carry a date and are rejected.
                If Not silentMode Then
                    MessageBox.Show(String.Format(My.Resources.DatabaseResources.DateTimeCouldNotBeDeterminedFromLogfileValueText, filename), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
                Return False
            End If

        Catch ex As Exception
            ' Any exception while reading the date from the name is shown with the same message as
            ' a failed parse.
            If Not silentMode Then
                MessageBox.Show(String.Format(My.Resources.DatabaseResources.DateTimeCouldNotBeDeterminedFromLogfileValueText, filename), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            Return False
        End Try

        Dim fileLogItems As MyriadLog
        ' The shared playout log supplies ready-built items for media IDs found in the database.
        fileLogItems = _MyriadDatabase.GetSharedPlayoutLog(_StationId, silentMode)

        ' Every item takes its sequence base from this timestamp, so lines that come before any
        ' #HOURSTART use the date or hour from the file name.
        Dim lastImportTimestamp As Date = importedDateTime
        Dim mediaReference As String
        Dim externalReference As String
        Dim mediaId As Integer
        Dim mappedItemType As MyriadItemTypes
        Dim itemStatus As LogItemStatusEnum
        ' Declared outside the loop, so a chain type set by one line stays for later lines unless
        ' fields 1, 6 or a database item overwrite it.
        Dim chainTypeFromDBoundMedia As LogItemChainTypeEnum?
        Dim durationString As String

        Try
            ' Uses the system default encoding unless the file starts with a byte order mark.
            Using reader As StreamReader = New StreamReader(filename, System.Text.Encoding.Default, True)
                Dim percentDone As Integer = 0
                Dim lineFields As List(Of String)
                Dim shortHourInformation As Integer
                Dim socialTextPosition As Integer
                Do While (reader.Peek() >= 0)

                    ' Progress is the byte position as a percentage. For example, 5,000 of 20,000
                    ' bytes gives 25. The event fires only when that whole number changes. An
                    ' empty file never enters the loop, so there is no division by zero.
                    Dim loadProgress As Integer = CInt(100.0 * (reader.BaseStream.Position / reader.BaseStream.Length))

                    If loadProgress <> percentDone Then
                        percentDone = loadProgress
                        RaiseEvent ProgressEvent(loadProgress)
                    End If

                    ' With no hour chosen, or when loading everything, each line switches
                    ' importing back on.
                    If specificHour < TimeSpan.Zero Or currentOrNext = LoadPeriodEnum.All Then
                        import = True
                    End If

                    Dim lineFromFile As String = reader.ReadLine

                    If String.IsNullOrWhiteSpace(lineFromFile) Then
                        Continue Do
                    End If


                    If lineFromFile.StartsWith("#HOURSTART ", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Completes the previous hour before the new one starts.
                        If lastHourItem IsNot Nothing Then
                            'Add hour info and flags to the item we previously created
                            With lastHourItem
                                .Information(1) = lastItemHourMode
                                .ItemFlags = .ItemFlags Or LogItemFlagsEnum.HourScheduled
                            End With
                            lastHourItem = Nothing
                        End If

                        ' If the text after the prefix is not an integer, the timestamp stays at
                        ' the default Date value.
                        lastImportTimestamp = Nothing
                        importTag = ""

                        shortHourInformation = -1
                        If Integer.TryParse(lineFromFile.Substring("#HOURSTART ".Length), shortHourInformation) Then
                            ' The offset counts hours from the file-name time. "#HOURSTART 7" in a
                            ' date-only file gives 07:00, while in a file named with hour 06 it
                            ' gives 13:00.
                            lastImportTimestamp = importedDateTime.AddHours(shortHourInformation)
                        End If

                        importTag = My.Resources.DatabaseResources.ImportedText

                        'Do we need to adjust the date/time back to the local time?
                        If _TreatLogFileTimesAsUtc Then lastImportTimestamp = lastImportTimestamp.ToLocalTime()

                        ' When a single hour is wanted, a matching hour turns importing on. A
                        ' later hour ends the read with Exit Do, because hours are assumed to come
                        ' in ascending order. The items already collected are still completed and
                        ' added. An earlier hour leaves import unchanged.
                        If currentOrNext = LoadPeriodEnum.All Then
                            import = True
                        ElseIf (lastImportTimestamp.TimeOfDay = specificHour) Then
                            import = True
                        ElseIf (lastImportTimestamp.TimeOfDay > specificHour) Then
                            lastImportTimestamp = Nothing
                            import = False
                            Exit Do
                        End If


                        If Not import Then
                            Continue Do
                        End If

                        ' Unlike the item from the file name, this hour item receives the
                        ' HourScheduled flag only when it is completed.
                        newHourItem = New ILog.HourStartItem()
                        newHourItem.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastImportTimestamp.ToUniversalTime)
                        newHourItem.HourStartDateTimeUtc = lastImportTimestamp.ToUniversalTime
                        newHourItem.ShowReference = importTag
                        newHourItem.ShowName = importTag
                        newHourItem.HourMode = DbCoreShared.QaeModeEnum.AutoFade

                        ' Passed on to completion and to break-note handling for this hour.
                        lastItemHourMode = newHourItem.HourMode

                        lastHourItem = newHourItem.GetAsLogItem(Of LogItem)()
                        newItems.Add(lastHourItem)
                        Continue Do

                    Else
                        ' Skips every line belonging to an hour outside the requested one.
                        If Not import Then
                            Continue Do
                        End If


                        ' Tab takes precedence over semicolon as the separator. A line with
                        ' neither becomes a single field and is then dropped by the field count
                        ' check.
                        If lineFromFile.IndexOf(ControlChars.Tab) >= 0 Then
                            lineFields = lineFromFile.Split(ControlChars.Tab).ToList()
                        ElseIf lineFromFile.IndexOf(";") >= 0 Then
                            lineFields = lineFromFile.Split(";"c).ToList()
                        Else
                            lineFields = New List(Of String) From {lineFromFile}
                        End If

                        ' Fields used: 0 is the media reference, 1 is the chain flag, 5 is the
                        ' note, 6 is the sweep flag and 7 is the item reference. Lines with fewer
                        ' than eight fields are ignored.
                        If lineFields.Count < 8 Then
                            Continue Do
                        End If

                        ' Field 1 "true" or "-1" gives Auto, and "false" or "0" gives Stop. Any
                        ' other value keeps the chain type from before.
                        Select Case lineFields(1).ToLower()
                            Case "true", "-1"
                                chainTypeFromDBoundMedia = LogItemChainTypeEnum.Auto
                            Case "false", "0"
                                chainTypeFromDBoundMedia = LogItemChainTypeEnum.Stop
                        End Select

                        ' A sweep value in field 6 overrides whatever field 1 set.
                        Select Case lineFields(6).ToLower()
                            Case "true", "-1", "-2"
                                chainTypeFromDBoundMedia = LogItemChainTypeEnum.Sweep
                            Case Else
                                'Don't care.
                        End Select

                        mediaReference = lineFields(0)

                        ' A blank media reference means the line is a break or marker, built only
                        ' from its note in field 5.
                        If String.IsNullOrWhiteSpace(mediaReference) Then
                            Dim newBreakPseudoItem As LogItem = New LogItem
                            With newBreakPseudoItem
                                ' The pseudo-item is placed at the start of the current hour.
                                .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastImportTimestamp.ToUniversalTime)
                                .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc

                                Try
                                    ' Cases are tested in order and the first prefix that matches
                                    ' wins.
                                    Select Case True
                                        Case lineFields(5).StartsWith("TRAFFICMERGE START", StringComparison.InvariantCultureIgnoreCase)
                                            'This puts a scheduled pause at the beginning of the next item.
                                            Dim durationPart As String = lineFields(5).Substring("TRAFFICMERGE START".Length + 1).Trim

                                            ' Eight characters are parsed as hh:mm:ss, but only
                                            ' minutes, seconds and milliseconds are added, so
                                            ' "01:12:30" adds 12:30. Five characters are parsed as
                                            ' mm:ss, so "45:00" adds 45 minutes. Any other length
                                            ' turns the note into a comment. A note with nothing
                                            ' after the prefix makes Substring throw, and the
                                            ' empty Catch then drops the line.
                                            If durationPart > "" Then
                                                Dim pointInTime As TimeSpan
                                                If durationPart.Length = 8 Then
                                                    If TimeSpan.TryParseExact(durationPart, "hh\:mm\:ss", System.Globalization.CultureInfo.InvariantCulture, pointInTime) Then
                                                        .ItemType = MyriadItemTypes.ScheduledPause
                                                        .ItemStatus = LogItemStatusEnum.Bad
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc + New TimeSpan(0, 0, pointInTime.Minutes, pointInTime.Seconds, pointInTime.Milliseconds)
                                                    End If
                                                ElseIf durationPart.Length = 5 Then
                                                    If TimeSpan.TryParseExact(durationPart, "mm\:ss", System.Globalization.CultureInfo.InvariantCulture, pointInTime) Then
                                                        .ItemType = MyriadItemTypes.ScheduledPause
                                                        .ItemStatus = LogItemStatusEnum.Bad
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc + pointInTime
                                                    End If
                                                Else
                                                    .ItemType = MyriadItemTypes.Comment
                                                    .ItemTitle = lineFields(5)
                                                    .ItemStatus = LogItemStatusEnum.Good
                                                End If
                                            End If


                                        ' End markers produce no item.
                                        Case lineFields(5).StartsWith("TRAFFICMERGE END", StringComparison.InvariantCultureIgnoreCase)
                                            'no need to do anything about this
                                            Continue Do


                                        ' Uses the same duration scheme as TRAFFICMERGE START, but
                                        ' produces a leave-and-return item.
                                        Case lineFields(5).StartsWith("NETWORKMERGE START", StringComparison.InvariantCultureIgnoreCase)
                                            Dim durationPart As String = lineFields(5).Substring("NETWORKMERGE START".Length + 1).Trim

                                            If durationPart > "" Then

                                                Dim pointInTime As TimeSpan

                                                If durationPart.Length = 8 Then
                                                    If TimeSpan.TryParseExact(durationPart, "hh\:mm\:ss", System.Globalization.CultureInfo.InvariantCulture, pointInTime) Then
                                                        .ItemType = MyriadItemTypes.ScheduledLeaveAndReturn
                                                        .ItemStatus = LogItemStatusEnum.Bad
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc + New TimeSpan(0, 0, pointInTime.Minutes, pointInTime.Seconds, pointInTime.Milliseconds)
                                                    End If
                                                ElseIf durationPart.Length = 5 Then
                                                    If TimeSpan.TryParseExact(durationPart, "mm\:ss", System.Globalization.CultureInfo.InvariantCulture, pointInTime) Then
                                                        .ItemType = MyriadItemTypes.ScheduledLeaveAndReturn
                                                        .ItemStatus = LogItemStatusEnum.Bad
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc + pointInTime
                                                    End If
                                                Else
                                                    'Unexpected NETWORKMERGE format, use as displayable comment.
                                                    .ItemType = MyriadItemTypes.Comment
                                                    .ItemTitle = lineFields(5)
                                                    .ItemStatus = LogItemStatusEnum.Good
                                                End If
                                            End If


                                        Case lineFields(5).StartsWith("NETWORKMERGE END", StringComparison.InvariantCultureIgnoreCase)
                                            'no need to do anything about this
                                            Continue Do


                                        Case lineFields(5).StartsWith("SOFTMARKER", StringComparison.InvariantCultureIgnoreCase) OrElse lineFields(5).StartsWith("HITMARKER", StringComparison.InvariantCultureIgnoreCase)
                                            'HITMARKER and SOFTMARKER are traditionally used to stop an item and start the next one at a specific point in its media object.
                                            mappedItemType = MyriadItemTypes.ScheduledStop
                                            ' SOFTMARKER maps to BreakReasonResumeRemoved and
                                            ' HITMARKER to ScheduledStop. Unlike the merge items,
                                            ' both are given Good status.
                                            If lineFields(5).StartsWith("SOFTMARKER", StringComparison.InvariantCultureIgnoreCase) Then
                                                mappedItemType = MyriadItemTypes.BreakReasonResumeRemoved
                                                durationString = lineFields(5).Substring("SOFTMARKER".Length + 1).Trim
                                            Else
                                                mappedItemType = MyriadItemTypes.ScheduledStop
                                                durationString = lineFields(5).Substring("HITMARKER".Length + 1).Trim
                                            End If

                                            If durationString > "" Then
                                                Dim pointInTime As TimeSpan
                                                If durationString.Length = 8 Then
                                                    If TimeSpan.TryParseExact(durationString, "hh\:mm\:ss", System.Globalization.CultureInfo.InvariantCulture, pointInTime) Then
                                                        .ItemType = mappedItemType
                                                        .ItemStatus = LogItemStatusEnum.Good
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc + New TimeSpan(0, 0, pointInTime.Minutes, pointInTime.Seconds, pointInTime.Milliseconds)
                                                    End If
                                                ElseIf durationString.Length = 5 Then
                                                    If TimeSpan.TryParseExact(durationString, "mm\:ss", System.Globalization.CultureInfo.InvariantCulture, pointInTime) Then
                                                        .ItemType = mappedItemType
                                                        .ItemStatus = LogItemStatusEnum.Good
                                                        .ReferenceDateTimeUtc = .SequenceBaseDateTimeUtc + pointInTime
                                                    End If
                                                Else
                                                    .ItemType = MyriadItemTypes.Comment
                                                    .ItemTitle = lineFields(5)
                                                    .ItemStatus = LogItemStatusEnum.Good
                                                End If
                                            End If


                                        ' The text after "Social " must contain a colon after its
                                        ' first character. The number parsed before it selects 1
                                        ' for "face", 2 for "twit" or 3 for "twitface". Any other
                                        ' number, or a missing text position, drops the line.
                                        Case lineFields(5).StartsWith("Social", StringComparison.InvariantCultureIgnoreCase)
                                            Dim socialPlatform As String = lineFields(5).Substring("Social".Length + 1).Trim

                                            If socialPlatform > "" Then
                                                If socialPlatform.IndexOf(":", StringComparison.InvariantCultureIgnoreCase) > 0 Then
                                                    Dim socialSign As Double = Val(ParseLine(socialPlatform, 0, ":", socialTextPosition, True, True))
                                                    If socialSign = 1.0 Then
                                                        .ItemReference = "face"
                                                    ElseIf socialSign = 2.0 Then
                                                        .ItemReference = "twit"
                                                    ElseIf socialSign = 3.0 Then
                                                        .ItemReference = "twitface"
                                                    Else
                                                        Continue Do
                                                    End If
                                                    If socialTextPosition <= 0 Then
                                                        Continue Do
                                                    End If
                                                    .ItemType = MyriadItemTypes.SocialMediaPost
                                                    .ItemStatus = LogItemStatusEnum.Good
                                                    ' The post text starts at the position ParseLine
                                                    ' returned and becomes both the title and
                                                    ' Information string 1.
                                                    .ItemTitle = socialPlatform.Substring(socialTextPosition)
                                                    .InformationString(1) = socialPlatform.Substring(socialTextPosition)
                                                Else
                                                    Continue Do
                                                End If
                                            Else
                                                Continue Do
                                            End If


                                        Case Else
                                            ' Any other note goes to MusicLogProcessBreakNote with
                                            ' the hour's time of day and hour mode. A False result
                                            ' drops the line.
                                            If Not MusicLogProcessBreakNote(lastImportTimestamp.TimeOfDay, lineFields(5), newBreakPseudoItem, lastItemHourMode, True) Then
                                                Continue Do
                                            End If
                                    End Select

                                    ' A branch whose duration did not parse leaves the item type
                                    ' unset, and such lines are not added.
                                    If .ItemType = MyriadItemTypes.Empty Then
                                        Continue Do
                                    End If

                                    newItems.Add(newBreakPseudoItem)

                                Catch ex As Exception
                                End Try

                                ' Falls back to Auto when no chain type has been set since loading
                                ' began.
                                .ChainType = If(chainTypeFromDBoundMedia, LogItemChainTypeEnum.Auto)

                            End With
                            ' Pseudo-item lines never reach the media lookup below.
                            Continue Do
                        End If

                        ' Resets the per-line media values so nothing carries over from the
                        ' previous line.
                        mediaId = 0
                        externalReference = ""
                        mappedItemType = MyriadItemTypes.NotSpecified
                        itemStatus = LogItemStatusEnum.Good

                        If _MyriadDatabase IsNot Nothing Then

                            ' An external reference is looked up in the database. Otherwise the
                            ' reference must be numeric, and a non-numeric reference leaves
                            ' mediaId at 0.
                            If _LookupMediaIdViaExternalReference Then
                                mediaId = Await _MyriadDatabase.Media.FindMediaIdByExternalReferenceAsync(mediaReference, True)
                                externalReference = mediaReference
                            Else
                                Integer.TryParse(mediaReference, mediaId)
                            End If
                        Else
                            Integer.TryParse(mediaReference, mediaId)
                        End If

                        ' Only positive IDs are shifted, so 1234 with an offset of 100000 becomes
                        ' 101234.
                        If mediaId > 0 And _MainLogAllItemsMediaOffset <> 0 Then
                            mediaId = mediaId + _MainLogAllItemsMediaOffset
                        End If

                        ' An unknown ID still produces an item, flagged PendingMedia.
                        If Not _MyriadDatabase.IsMediaIdValid(mediaId) Then
                            itemStatus = itemStatus Or LogItemStatusEnum.PendingMedia
                        End If

                        Dim updateItem As LogItem = Nothing
                        If _MyriadDatabase IsNot Nothing Then
                            If fileLogItems IsNot Nothing Then
                                ' An item built from the shared log takes its chain type from
                                ' there, replacing the one from fields 1 and 6.
                                updateItem = fileLogItems.GetNewLogItemFromMediaId(mediaId)
                            End If

                            If updateItem IsNot Nothing Then
                                chainTypeFromDBoundMedia = updateItem.ChainType
                            End If
                        End If

                        If updateItem Is Nothing Then
                            ' This fallback item is titled with the raw reference and typed as
                            ' Song. Its Bad status is replaced below by itemStatus.
                            updateItem = New LogItem With {.ItemStatus = LogItemStatusEnum.Bad, .ItemTitle = mediaReference}
                            If mappedItemType = MyriadItemTypes.NotSpecified Then
                                mappedItemType = MyriadItemTypes.Song
                            End If
                        End If

                        With updateItem

                            .SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(lastImportTimestamp.ToUniversalTime)
                            .EstimatedStartDateTimeUtc = .SequenceBaseDateTimeUtc

                            .MediaExternalReference = externalReference
                            .ItemStatus = itemStatus
                            .ChainType = If(chainTypeFromDBoundMedia, LogItemChainTypeEnum.Auto)

                            ' A mapped type takes precedence, then the type already on the item,
                            ' and Song is the default.
                            If mappedItemType <> MyriadItemTypes.NotSpecified Then
                                .ItemType = mappedItemType
                            ElseIf .ItemType = MyriadItemTypes.NotSpecified Then
                                .ItemType = MyriadItemTypes.Song
                            End If

                            ' Comment items carry no media ID.
                            If .ItemType <> MyriadItemTypes.Comment Then
                                .MediaId = mediaId
                            End If

                            .ItemReference = lineFields(7)

                        End With
                        newItems.Add(updateItem)

                    End If

                Loop  'While reader

                reader.Close()

                ' Completes the last hour, whose completion would otherwise depend on a following
                ' #HOURSTART line.
                If lastHourItem IsNot Nothing Then
                    'Add hour info and flags to the item we previously created
                    With lastHourItem
                        .Information(1) = lastItemHourMode
                        .ItemFlags = .ItemFlags Or LogItemFlagsEnum.HourScheduled
                    End With
                    lastHourItem = Nothing
                End If

            End Using

        Catch ex As Exception
            ' The buffered items are discarded, so a partly read file adds nothing.
            ReportError(String.Format(My.Resources.DatabaseResources.ReadingFromFileValueText, filename), ex, silentMode, False)
            Return False
        End Try

        ' Items are added in file order, and only once the whole file has been read successfully.
        For i As Integer = 0 To newItems.Count - 1
            AddLogItem(newItems(i), True, True, silentMode)
        Next

        Return True
    End Function

#End Region


End Class
