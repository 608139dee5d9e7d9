' Turns one music-log line into a LogItem, or into an hour-mode change, and returns whether the
' line produced an item worth keeping. Keyword prefixes (BREAK, SPLIT, [GPT], $HOOK) are first
' rewritten to two-character dollar codes, and a single Select on that code fills the item's type,
' title, times and extra information. Lines with no known code become media or timed-event items
' taken from fixed columns of the full line, using the class's _MyriadDatabase, _MediaRanges and
' _MainLogAllItemsMediaOffset. After the Select, a chain-type letter at column 80 sets how the
' item chains, unless the item is already a sweep.
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Partial Public Class ScheduledLogFile

    ''' <summary>
    ''' Returns True when logItem has been filled as an item. It returns False when logItem is
    ''' Nothing, for the mode notes $A, $Q and $L, for $C and $I, and for auto-hooks that have no
    ''' items. currentHourMode is only written by the mode notes.
    ''' </summary>
    Private Function MusicLogProcessBreakNote(currentHourLocal As TimeSpan, logFileLine As String, logItem As LogItem, ByRef currentHourMode As DbCoreShared.QaeModeEnum, isCroppedToPayload As Boolean) As Boolean
        If logItem Is Nothing Then Return False

        Dim continueProcessing As Boolean
        Dim iTemp As Integer, iDelim As Integer, jDelim As Integer, kDelim As Integer

        continueProcessing = False
        With logItem
            ' Mid is 1-based. A full line carries a 14-character prefix before its payload, so
            ' parsing starts at column 15 unless the caller has already cropped the line to its
            ' payload.
            Dim remainingLogFileLine As String = Mid(logFileLine, If(isCroppedToPayload, 1, 15))
            ' Assigning to Mid$ overwrites the first two characters in place, so "BREAK 10:15"
            ' becomes "$$EAK 10:15" and the Select below sees "$$". The remaining characters are
            ' left as they are.
            If UCase(Left$(remainingLogFileLine, 6)) = "BREAK " Then Mid$(remainingLogFileLine, 1, 2) = "$$"
            If UCase(Left$(remainingLogFileLine, 6)) = "$BREAK" Then Mid$(remainingLogFileLine, 1, 2) = "$$"
            If UCase(Left$(remainingLogFileLine, 6)) = "SPLIT " Then Mid$(remainingLogFileLine, 1, 2) = "$P"
            If UCase(Left$(remainingLogFileLine, 6)) = "$SPLIT" Then Mid$(remainingLogFileLine, 1, 2) = "$P"
            ' The "[GPT]" tag itself is kept, and the text is cut to 47 characters before "$V" is
            ' put in front.
            If UCase(Left$(remainingLogFileLine, 5)) = "[GPT]" Then remainingLogFileLine = "$V" & Left$(remainingLogFileLine, 47)
            ' "$HOOK 3,NEXT" becomes "$K 3,NEXT", because everything from character 6 on is kept.
            If UCase(Left$(remainingLogFileLine, 5)) = "$HOOK" Then remainingLogFileLine = "$K" & Mid$(remainingLogFileLine, 6)

            Select Case Left$(remainingLogFileLine, 2).ToUpper
                Case "$A"
                    ' LiveAssist is the default, and only "$AON" switches to AutoFade. Like $Q and
                    ' $L, this line creates no item.
                    currentHourMode = DbCoreShared.QaeModeEnum.LiveAssist
                    Select Case UCase(Mid$(remainingLogFileLine, 3, 2))
                        Case "ON" : currentHourMode = DbCoreShared.QaeModeEnum.AutoFade
                    End Select
                    continueProcessing = False
                Case "$Q", "$L"
                    currentHourMode = DbCoreShared.QaeModeEnum.LiveAssist
                    ' The third character picks the mode. Any other letter leaves LiveAssist,
                    ' which was set just above.
                    Select Case UCase(Mid$(remainingLogFileLine, 3, 1))
                        Case "L" : currentHourMode = DbCoreShared.QaeModeEnum.LiveAssist
                        Case "A" : currentHourMode = DbCoreShared.QaeModeEnum.Automation
                        Case "R" : currentHourMode = DbCoreShared.QaeModeEnum.AutoFade
                    End Select
                    continueProcessing = False
                Case "$C"
                Case "$G"
                    .ItemType = MyriadItemTypes.MicCommand
                    ' Val reads the leading number after the code and stops at the first
                    ' non-numeric character, so "$G5 Mic" gives 5. If the line has no space, InStr
                    ' returns 0 and the title starts at character 1.
                    iTemp = Val(Mid$(remainingLogFileLine, 3))
                    .Information(1) = iTemp
                    .ItemTitle = Trim$(Mid$(remainingLogFileLine, InStr(remainingLogFileLine, " ") + 1, 40))
                    .ItemStatus = LogItemStatusEnum.Good
                    continueProcessing = True
                Case "$H"
                    .ItemType = MyriadItemTypes.Hardware
                    Dim iState As HardwareLineStateEnum = HardwareLineStateEnum.Offline
                    Select Case UCase$(Left$(remainingLogFileLine, 3))
                        Case "$HS" : iState = HardwareLineStateEnum.Standby
                        Case "$HC" : iState = HardwareLineStateEnum.Offline
                        Case "$HF" : iState = HardwareLineStateEnum.FaderStart
                        Case "$HP" : iState = HardwareLineStateEnum.Play
                    End Select
                    iTemp = Val(Mid$(remainingLogFileLine, 4))
                    .Information(1) = iTemp
                    .Information(2) = iState.ToInvariantString
                    .ItemTitle = Trim$(Mid$(remainingLogFileLine, InStr(remainingLogFileLine, " ") + 1, 40))
                    .ItemStatus = LogItemStatusEnum.Good
                    continueProcessing = True
                Case "$I" : continueProcessing = False
                Case "$K" 'Auto-Hooks
                    Dim autoHookParams = New AutoHookParams
                    With autoHookParams
                        .NumberItems = 0
                        Dim s = Trim$(Mid$(remainingLogFileLine, 3))
                        If s > "" Then
                            Dim p = s.Split(","c)
                            ' With fewer than two comma fields, the method leaves at once. The
                            ' item stays untouched and the chain-type step at the end is skipped.
                            If p.Length < 2 Then Return False

                            .NumberItems = Val(p(0))
                            ' A positive number is cast straight to the enum. Otherwise the text
                            ' is tried as an enum name, then as upper-cased NEXT, RANDOM or
                            ' NEXTREVERSE. If nothing matches, the default SelectionMode stays.
                            If Val(p(1)) > 0 Then
                                .SelectionMode = Val(p(1))
                            Else
                                Dim parsedMode As AutoHookParams.SelectionModeEnum = .SelectionMode
                                If [Enum].TryParse(p(1), parsedMode) Then
                                    .SelectionMode = parsedMode
                                Else
                                    Select Case p(1).ToUpper
                                        Case "NEXT" : .SelectionMode = AutoHookParams.SelectionModeEnum.[Next]
                                        Case "RANDOM" : .SelectionMode = AutoHookParams.SelectionModeEnum.Random
                                        Case "NEXTREVERSE" : .SelectionMode = AutoHookParams.SelectionModeEnum.NextReverse
                                    End Select
                                End If
                            End If
                            ' The optional fields are positional. For example, "4,RANDOM,100,,200"
                            ' gives StartMediaId 100, SeparatorMediaId 0 (because Val("") is 0)
                            ' and EndMediaId 200.
                            If p.Length >= 3 Then .StartMediaId = Val(p(2))
                            If p.Length >= 4 Then .SeparatorMediaId = Val(p(3))
                            If p.Length >= 5 Then .EndMediaId = Val(p(4))
                            If p.Length >= 6 Then .AlternateMediaId = Val(p(5))
                            ' NumberHours is at least 1, even when the field is 0 or not a number.
                            If p.Length >= 7 Then .NumberHours = Math.Max(1, Val(p(6)))
                        End If
                    End With

                    ' With zero items the line is not turned into an auto-hook, and False is
                    ' returned.
                    If autoHookParams.NumberItems > 0 Then
                        .ItemType = MyriadItemTypes.AutoHook
                        .ItemStatus = LogItemStatusEnum.Good
                        .ItemTitle = "Auto-Hook"
                        ' The whole parameter set travels as JSON in InformationString(1), and
                        ' MediaId is cleared because the hook refers to no single media item.
                        .InformationString(1) = JsonConvert.SerializeObject(autoHookParams)
                        .MediaId = 0
                    End If

                    continueProcessing = autoHookParams.NumberItems > 0
                Case "$P"
                    .ItemType = MyriadItemTypes.Mark
                    Dim newItemtitle As String = ParseLine(remainingLogFileLine, InStr(remainingLogFileLine, " "), " ", iTemp, True, True)
                    ' Minutes come from characters 4-5 of the parsed token and seconds from 7-8,
                    ' so a token "00:15:30" gives 15 min 30 s. The hour part is ignored because
                    ' currentHourLocal supplies it.
                    Dim newItemtime As New TimeSpan(0, Val(Mid$(newItemtitle, 4, 2)), Val(Mid$(newItemtitle, 7, 2)))
                    ' Unlike $S, $W and $$, a mark is anchored to Date.MinValue rather than to the
                    ' sequence's local date, and it gets a fixed 120-second length.
                    .ReferenceDateTimeUtc = Date.MinValue + currentHourLocal + newItemtime
                    .ItemStatus = LogItemStatusEnum.Good
                    .ReferenceLength = TimeSpan.FromSeconds(120)
                    .ActualLength = TimeSpan.FromSeconds(120)
                    continueProcessing = True
                Case "$V" 'GPT questions
                    .ItemType = MyriadItemTypes.AiVoiceLink
                    .Information(3) = 1
                    .ItemStatus = LogItemStatusEnum.Good
                    Dim newItemTitle As String = Mid$(remainingLogFileLine, 3).Trim
                    .ItemTitle = newItemTitle
                    ' The voice-link wrapper is built from logItem and given one section holding
                    ' the title. Its settings only reach logItem through SetIntoLogItem, so that
                    ' call has to come after the settings are made.
                    Dim aiVoiceLinkItem As New AiVoiceLinkItem(logItem)
                    aiVoiceLinkItem.Sections = New List(Of AiVoiceLinkSection) From {
                        New AiVoiceLinkSection(newItemTitle)
                    }
                    aiVoiceLinkItem.Params.UseManualScript = True
                    aiVoiceLinkItem.Status = AiVoiceLinkStatusEnum.PendingScriptGeneration
                    aiVoiceLinkItem.SetIntoLogItem(logItem)
                    continueProcessing = True
                Case "$W", "$T"
                    .ItemType = MyriadItemTypes.SecondaryEvent
                    ' At most 50 characters after the code are read. The first token is expected
                    ' as MM:SS, with hundredths at characters 7-8 when character 6 is not blank,
                    ' so "12:30.50" gives 12 min 30.5 s.
                    Dim remains As String = Mid$(remainingLogFileLine, 3, 50)
                    remains = ParseLine(remains, 1, " ", iTemp, True, True)
                    Dim newItemtime As New TimeSpan(0, Val(Mid$(remains, 1, 2)), Val(Mid$(remains, 4, 2)))
                    If Trim$(Mid$(remains, 6, 1)) <> "" Then newItemtime += TimeSpan.FromSeconds(Val(Mid$(remains, 7, 2)) / 100)
                    ' The local calendar date of SequenceBaseDateTimeUtc, plus the hour and the
                    ' offset, is converted back to UTC.
                    .ReferenceDateTimeUtc = (.SequenceBaseDateTimeUtc.ToLocalTime.Date + currentHourLocal.Add(newItemtime)).ToUniversalTime
                    If Left$(remainingLogFileLine, 2).ToUpper = "$W" Then
                        ' For $W, iTemp from the previous ParseLine positions the next token. That
                        ' token's first three characters choose Standby ($IS) or Offline (anything
                        ' else), and its number gives the hardware line used for the end trigger.
                        Dim EndOfVerb As String = ParseLine(remainingLogFileLine, iTemp + 3, " ", iTemp, True, True)
                        Dim iDeviceType As HardwareLineStateEnum = HardwareLineStateEnum.Offline
                        Dim iWhichLine As Integer = 0
                        Select Case Left$(EndOfVerb, 3).ToUpper
                            Case "$IS" : iDeviceType = HardwareLineStateEnum.Standby
                            Case "$IC" : iDeviceType = HardwareLineStateEnum.Offline
                        End Select
                        iWhichLine = Val(Mid$(EndOfVerb, 4))
                        ' The trigger list is created only when needed, and each $W line appends
                        ' one more trigger rather than replacing earlier ones.
                        If .EndTriggers Is Nothing Then .EndTriggers = New List(Of LogItem.EndTrigger)
                        .EndTriggers.Add(New LogItem.EndTrigger(iDeviceType, iWhichLine))
                        ' The title runs from iTemp up to column 54 of the line.
                        .ItemTitle = Trim$(Mid$(remainingLogFileLine, iTemp, 55 - iTemp))
                    Else
                        .ItemTitle = Trim$(Mid$(remainingLogFileLine, InStr(remainingLogFileLine, " ") + 1, 40))
                    End If
                    .ItemStatus = LogItemStatusEnum.Good
                    continueProcessing = True
                Case "$S"
                    .ItemType = MyriadItemTypes.Segue
                    Dim s As String = Mid$(remainingLogFileLine, 3, 50)
                    s = ParseLine(s, 1, " ", iTemp, True, True)
                    Dim newItemtime As New TimeSpan(0, Val(Mid$(s, 1, 2)), Val(Mid$(s, 4, 2)))
                    If Trim$(Mid$(s, 6, 1)) <> "" Then newItemtime += TimeSpan.FromSeconds(Val(Mid$(s, 7, 2)) / 100)
                    .ReferenceDateTimeUtc = (.SequenceBaseDateTimeUtc.ToLocalTime.Date + currentHourLocal.Add(newItemtime)).ToUniversalTime
                    If iTemp > 0 Then
                        ' Up to 10 characters after the time token are read as an
                        ' invariant-culture number, for example "2.5". If the text does not
                        ' convert, the exception is swallowed and Information(1) keeps its
                        ' previous value.
                        Dim newItemEvery As String = Mid$(remainingLogFileLine, iTemp + 3, 10)
                        If Not String.IsNullOrWhiteSpace(newItemEvery) Then
                            Try
                                .Information(1) = Convert.ToSingle(newItemEvery, System.Globalization.CultureInfo.InvariantCulture)
                            Catch ex As Exception
                            End Try
                        End If
                        ' When a token position was found, the title is taken from that position
                        ' up to column 54, in the same way as for $W.
                        .ItemTitle = Trim$(Mid$(remainingLogFileLine, iTemp, 55 - iTemp))
                    Else
                        .ItemTitle = Trim$(Mid$(remainingLogFileLine, InStr(remainingLogFileLine, " ") + 1, 40))
                    End If
                    .ItemStatus = LogItemStatusEnum.Good
                    continueProcessing = True
                Case "$$"
                    ' A break gets an empty title and a fixed 120-second length. Its MM:SS offset
                    ' is read like $P's but anchored to the sequence's date, and it is marked Bad
                    ' rather than Good.
                    .ItemType = MyriadItemTypes.Break
                    .ItemTitle = ""
                    .ActualLength = TimeSpan.FromSeconds(120)
                    .ReferenceLength = TimeSpan.FromSeconds(120)
                    Dim newItemTitle As String = ParseLine(remainingLogFileLine, InStr(remainingLogFileLine, " "), " ", iDelim, True, True)
                    Dim newItemtime As New TimeSpan(0, Val(Mid$(newItemTitle, 4, 2)), Val(Mid$(newItemTitle, 7, 2)))
                    .ReferenceDateTimeUtc = (.SequenceBaseDateTimeUtc.ToLocalTime.Date + currentHourLocal.Add(newItemtime)).ToUniversalTime
                    .ItemStatus = LogItemStatusEnum.Bad
                    continueProcessing = True
                Case Else
                    If Not isCroppedToPayload Then
                        ' Full-width lines keep a media number in columns 64-73. When
                        ' _MainLogAllItemsMediaOffset is non-zero it is added, so number 120 with
                        ' offset 1000 gives MediaId 1120.
                        Dim m = Trim$(Mid$(logFileLine, 64, 10))
                        If m > "" Then
                            Dim v As Double = Val(m)
                            If _MainLogAllItemsMediaOffset <> 0 Then v += _MainLogAllItemsMediaOffset
                            .MediaId = v
                            ' Without a database, MediaId is set but ItemType is not assigned in
                            ' this branch.
                            If _MyriadDatabase IsNot Nothing Then
                                ' The lookup decides the item type. A sweeper result also forces
                                ' Sweep chaining, which the column-80 step below then leaves
                                ' alone.
                                Dim readItemTypeResult = _MyriadDatabase.Media.ReadItemTypeByMediaId(.MediaId, MyriadMedia.ItemSourceFlags.Ranges, _MediaRanges)
                                If .MediaItem Is Nothing Then .MediaItem = readItemTypeResult.MediaItem
                                .ItemType = readItemTypeResult.ItemType
                                If readItemTypeResult.IsSweeper Then .ChainType = LogItemChainTypeEnum.Sweep
                                ' When the lookup finds no type, a positive id is treated as audio
                                ' and zero or a negative id as a timed event.
                                If .ItemType = MyriadItemTypes.Empty Then
                                    If .MediaId > 0 Then
                                        .ItemType = MyriadItemTypes.Audio
                                    Else
                                        .ItemType = MyriadItemTypes.TimedEvent
                                    End If
                                End If
                                ' For a mic command, the number is a command value, not media. It
                                ' moves to Information(1) and MediaId is cleared.
                                If .ItemType = MyriadItemTypes.MicCommand Then
                                    .Information(1) = CSng(v)
                                    .MediaId = 0
                                ElseIf .ItemType = MyriadItemTypes.TimedEvent Then
                                    .MediaId = 0
                                End If
                            End If
                        Else
                            ' With no media number, the length is read from columns 70-74.
                            ' TimeSpan.Parse reads "02:30" as 2 h 30 min, and text that does not
                            ' parse leaves ActualLength unchanged.
                            .ItemType = MyriadItemTypes.TimedEvent
                            Dim sTemp = Mid$(logFileLine, 70, 5)
                            Try
                                .ActualLength = TimeSpan.Parse(sTemp)
                            Catch ex As Exception
                            End Try
                        End If
                        .ItemStatus = LogItemStatusEnum.Good
                        .ItemTitle = Trim$(Mid$(logFileLine, 15, 40))
                        continueProcessing = True
                    Else
                        ' A cropped payload has no fixed columns, so an uncoded line becomes a
                        ' timed event titled with the whole line.
                        .ItemType = MyriadItemTypes.TimedEvent
                        .ItemTitle = logFileLine
                        .ItemStatus = LogItemStatusEnum.Good
                        continueProcessing = True
                    End If
            End Select

            If .ChainType <> LogItemChainTypeEnum.Sweep Then
                ' The chain letter comes from column 80 of the original line, not from the
                ' rewritten one. On short or cropped lines Mid returns "", no case matches and the
                ' chain type is unchanged. The letters # and F, and + and C, also mark the item as
                ' not droppable.
                Select Case Left$(Trim$(Mid$(logFileLine, 80, 5)), 1).ToUpper
                    Case "@", "A" : .ChainType = LogItemChainTypeEnum.Sweep
                    Case "X", "N", "O" : .ChainType = LogItemChainTypeEnum.Auto
                    Case "#", "F" : .ChainType = LogItemChainTypeEnum.Auto : .ItemFlags = .ItemFlags Or LogItemFlagsEnum.NotDroppable
                    Case "-", "Y", "P" : .ChainType = LogItemChainTypeEnum.Stop
                    Case "+", "C" : .ChainType = LogItemChainTypeEnum.Stop : .ItemFlags = .ItemFlags Or LogItemFlagsEnum.NotDroppable
                End Select
            End If
        End With
        Return continueProcessing
    End Function
End Class
