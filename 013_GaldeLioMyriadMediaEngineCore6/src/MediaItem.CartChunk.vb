' Copies metadata from a CARTCHUNK structure and its tag text into this MediaItem, mostly filling
' only fields that are still empty, so values already set on the item win. The fixed cart fields
' (title, artist, cut id, category, URL, dates) are read first. Then the tag text picks the route:
' text with a mediaItem element goes whole to SetXml. Otherwise single XML-like tags are pulled
' out with GetStringSection2, with UserDef key=value pairs as fallbacks. Post-timer markers are
' sample counts turned into times with the item's sample rate, and an optional m:Media element can
' then overwrite the trim, extro, hook and intro points.
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.MultimediaMethods
Imports GaldeLio.MyriadCore6
Imports NodaTime

Partial Public Class MediaItem
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' What kind of media an item held when its media is taken away (a recording abandoned).
    ''' </summary>
    Public Enum MediaDispositionEnum
        Prerecorded
    End Enum

    ''' <summary>
    ''' Returns Failed when the cart version is blank, so the chunk counts as absent. Otherwise it
    ''' returns SimpleMetadata, raised to AdvancedMetadata when the tag text holds a mediaItem
    ''' element, the producer app id contains the checked producer text, or an m:Media element is
    ''' found.
    ''' </summary>
    Private Function FillFromCartChunk(ByVal cartChunk As CARTCHUNK, ByVal tagText As String) As ReadFromFileResultEnum
        Dim myResult As ReadFromFileResultEnum = ReadFromFileResultEnum.Failed
        If Not (cartChunk.Version.Trim > "") Then
            Return ReadFromFileResultEnum.Failed
        End If

        ' From here on the chunk counts as usable, so at least SimpleMetadata is returned.
        myResult = ReadFromFileResultEnum.SimpleMetadata

        If String.IsNullOrWhiteSpace(ItemTitle) Then
            ItemTitle = If(Trim(SanitiseString(cartChunk.Title)), "")
        End If

        ' An artist is added only when the item has none, so an artist list already loaded is not
        ' mixed with the cart's artist; it is added with id 0.
        If Me.Artists.Count = 0 And cartChunk.Artist.Trim > "" Then
            Me.Artists.Add(New ArtistInfo(0, SanitiseString(cartChunk.Artist.Trim)))
        End If

        If Me.CutId = "" Then CutId = Trim(cartChunk.CutID)

        'product id might be in categoryid_intlargecode in different installations
        If ItemType = MediaItemTypes.MediaFile Then
            ' For media files the category text always overwrites description DFME30, unlike the
            ' fields around it, which are filled only when empty.
            Me(ItemDescriptionTypeEnum.DFME30) = Trim(cartChunk.Category)
        End If

        ' Classification is tried first; the Category fallback below applies only if the result is
        ' still blank after stripping unicode characters and trimming.
        If String.IsNullOrWhiteSpace(IngestCategoryName) Then IngestCategoryName = XmlFn.StripUnicodeCharacters(If(cartChunk.Classification, "")).Trim

        If String.IsNullOrWhiteSpace(IngestCategoryName) Then IngestCategoryName = XmlFn.StripUnicodeCharacters(If(cartChunk.Category, "")).Trim

        Dim customText As String = If(XmlFn.StripUnicodeCharacters(cartChunk.URL), "").Trim
        ' Custom field 5 gets the URL text. An existing non-empty value is kept and an empty one
        ' is replaced. A missing key is added even when the URL text is empty.
        If CustomFields.Keys.Contains(5) Then    'SMA5 
            If Me.CustomFields(5) = "" Then _CustomFields(5) = customText
        Else
            _CustomFields.Add(5, customText)
        End If

        ' A start time is taken only when none is set or it is Date.MinValue. The date must parse;
        ' the time is optional and is added to the parsed date, so StartTime 06:30:00 gives 06:30
        ' on that day. An unparsable time leaves the bare date.
        If Not StartDateTime.HasValue OrElse StartDateTime = Date.MinValue Then
            Dim myDate As Date
            Dim myTime As TimeSpan
            If cartChunk.StartDate.Trim > "" AndAlso Date.TryParse(cartChunk.StartDate, myDate) Then
                If Trim(cartChunk.StartTime) > "" AndAlso TimeSpan.TryParse(cartChunk.StartTime, myTime) Then myDate += myTime
                StartDateTime = myDate
            End If
        End If

        ' The end time follows the same rule, using EndDate and EndTime.
        If Not EndDateTime.HasValue OrElse EndDateTime = Date.MinValue Then
            Dim myDate As Date
            Dim myTime As TimeSpan
            If cartChunk.EndDate.Trim > "" AndAlso Date.TryParse(cartChunk.EndDate, myDate) Then
                If Trim(cartChunk.EndTime) > "" AndAlso TimeSpan.TryParse(cartChunk.EndTime, myTime) Then myDate += myTime
                EndDateTime = myDate
            End If
        End If

        ' Tag text holding a mediaItem element is treated as full item XML, and no other tag in it
        ' is parsed. A failure in parsing or SetXml is swallowed, yet the result is still
        ' AdvancedMetadata.
        If tagText.Contains("<mediaItem") Then
            Try
                SetXml(XElement.Parse(tagText), False)
            Catch ex As Exception
            End Try
            myResult = ReadFromFileResultEnum.AdvancedMetadata
        Else
            ' The delete time comes from a KILLDATE tag only while none is set; unparsable text
            ' leaves it unchanged.
            If DeleteDateTime = Date.MinValue Then
                Dim myKillDateText As String = GetStringSection2(tagText, "<KILLDATE", ">", False, "</KILLDATE>")
                Dim myDate As Date
                If myKillDateText > "" AndAlso Date.TryParse(myKillDateText, myDate) Then
                    DeleteDateTime = myDate
                End If
            End If

            ' Without a mediaItem element, the result is advanced only when the producer app id
            ' contains the checked producer text, compared case-insensitively.
            If InStr(1, cartChunk.ProducerAppID, "P Squared", CompareMethod.Text) Then
                myResult = ReadFromFileResultEnum.AdvancedMetadata
            Else
                myResult = ReadFromFileResultEnum.SimpleMetadata
            End If

            If ItemDescription = "" _
                Then ItemDescription = GetStringSection2(tagText, "<DESCRIPTION", ">", False, "</DESCRIPTION>")

            ' Unlike custom field 5, field 4 is added or filled only when STOREREF has non-blank
            ' text.
            Dim customText2 = GetStringSection2(tagText, "<STOREREF", ">", False, "</STOREREF>").Trim
            If customText2 > "" Then
                If _CustomFields.Keys.Contains(4) Then  ' SMA4, STORAGECODE
                    If _CustomFields(4) = "" Then _CustomFields(4) = customText2
                Else
                    _CustomFields.Add(4, customText2)
                End If
            End If

            With Me.Copyright

                If .Composer = "" Then .Composer = GetStringSection2(tagText, "<COMPOSER", ">", False, "</COMPOSER>")
                If .CopyrightTitle = "" Then .CopyrightTitle = GetStringSection2(tagText, "<MUSICTITLE", ">", False, "</MUSICTITLE>")
                If .Performer = "" Then .Performer = GetStringSection2(tagText, "<PERFORMER", ">", False, "</PERFORMER>")
                If .Publisher = "" Then .Publisher = GetStringSection2(tagText, "<PUBLISHER", ">", False, "</PUBLISHER>")
                If .RecordLabel = "" Then .RecordLabel = GetStringSection2(tagText, "<RECORDLABEL", ">", False, "</RECORDLABEL>")
                If .Promoter = "" Then .Promoter = GetStringSection2(tagText, "<PROMOTER", ">", False, "</PROMOTER>")
                If .License = "" Then .License = GetStringSection2(tagText, "<LICENSE", ">", False, "</LICENSE>")
                If .Lyricist = "" Then .Lyricist = GetStringSection2(tagText, "<LYRICIST", ">", False, "</LYRICIST>")

                If .Custom1 = "" Then .Custom1 = GetStringSection2(tagText, "<CUSTOM1", ">", False, "</CUSTOM1>")
                If .Custom2 = "" Then .Custom2 = GetStringSection2(tagText, "<CUSTOM2", ">", False, "</CUSTOM2>")
                If .Custom3 = "" Then .Custom3 = GetStringSection2(tagText, "<CUSTOM3", ">", False, "</CUSTOM3>")
                If .Custom4 = "" Then .Custom4 = GetStringSection2(tagText, "<CUSTOM4", ">", False, "</CUSTOM4>")

                ' RIGHTSMANAGEMENTREF is a fallback for Custom1, used only when no CUSTOM1 tag
                ' filled it.
                If .Custom1 = "" Then .Custom1 = GetStringSection2(tagText, "<RIGHTSMANAGEMENTREF", ">", False, "</RIGHTSMANAGEMENTREF>")

                ' RECORDINGNUMBER is preferred; PRS is read only if that tag is missing or empty.
                If .RecordingNumber = "" Then
                    .RecordingNumber = GetStringSection2(tagText, "<RECORDINGNUMBER", ">", False, "</RECORDINGNUMBER>")
                    If .RecordingNumber = "" Then .RecordingNumber = GetStringSection2(tagText, "<PRS", ">", False, "</PRS>")
                End If

                If .ISRC = "" Then .ISRC = GetStringSection2(tagText, "<ISRC", ">", False, "</ISRC>")

                ' A music duration is applied only when it parses as a TimeSpan, for example
                ' 00:03:15 gives 195 seconds. It then sets the override flag, so later reads leave
                ' the value alone.
                If Not .HasMusicDurationOverride Then
                    Dim durationText As String = GetStringSection2(tagText, "<MUSICDURATION", ">", False, "</MUSICDURATION>")
                    Dim durationValue As TimeSpan
                    If durationText > "" AndAlso TimeSpan.TryParse(durationText, durationValue) Then
                        .MusicDuration = durationValue
                        .HasMusicDurationOverride = True
                    End If
                End If


                ' The total duration follows the same override rule.
                If Not .HasTotalDurationOverride Then
                    Dim durationText As String = GetStringSection2(tagText, "<TOTALDURATION", ">", False, "</TOTALDURATION>")
                    Dim durationValue As TimeSpan
                    If durationText > "" AndAlso TimeSpan.TryParse(durationText, durationValue) Then
                        .TotalDuration = durationValue
                        .HasTotalDurationOverride = True
                    End If
                End If
            End With


            ' The scheduled length is read only while the reference length is zero or negative.
            If _ReferenceLength <= TimeSpan.Zero Then
                Dim myText As String = GetStringSection2(tagText, "<SCHEDULEDLENGTH", ">", False, "</SCHEDULEDLENGTH>")
                Dim myDuration As TimeSpan
                If myText > "" AndAlso TimeSpan.TryParse(myText, myDuration) Then
                    ReferenceLength = myDuration
                End If
            End If

            If _OriginalMediaLocation = "" Then OriginalMediaLocation = GetStringSection2(tagText, "<ORIGINALSOURCE", ">", False, "</ORIGINALSOURCE>")
            If _MusicBrainzId = "" Then MusicBrainzId = GetStringSection2(tagText, "<MUSICBRAINZID", ">", False, "</MUSICBRAINZID>")

            ' If there is no NOTES tag and the tag text contains no closing tag at all, the whole
            ' tag text becomes a presenter note.
            Dim defaultNoteString As String = GetStringSection2(tagText, "<NOTES", ">", False, "</NOTES>")
            If defaultNoteString = "" And InStr(tagText, "</", CompareMethod.Text) = 0 Then defaultNoteString = tagText
            If defaultNoteString > "" Then Notes.Add(New MediaNote(defaultNoteString, NoteType.NotesTypeEnum.Presenter))

            ' DLS and TEXT tags become digital radio and web notes. All notes are appended and do
            ' not replace notes already held.
            Dim defaultDlsString As String = GetStringSection2(tagText, "<DLS", ">", False, "</DLS>")
            If defaultDlsString > "" Then Notes.Add(New MediaNote(defaultDlsString, NoteType.NotesTypeEnum.DigitalRadio))

            Dim defaultTextString As String = GetStringSection2(tagText, "<TEXT", ">", False, "</TEXT>")
            If defaultTextString > "" Then Notes.Add(New MediaNote(defaultTextString, NoteType.NotesTypeEnum.Web))

            ' The colour comes from a BACKCOLOUR tag, else from a BackColor=value pair in UserDef
            ' ending at a space. Any value found sets UseCustomColors before conversion. An '&'
            ' suffix is appended if absent, and then Val and CLng turn the text into a Long for
            ' GetFromOaColor. A conversion failure is swallowed, leaving BackColor unchanged but
            ' custom colours switched on.
            Dim backColourText As String = GetStringSection2(tagText, "<BACKCOLOUR", ">", False, "</BACKCOLOUR>")
            If backColourText = "" Then backColourText = GetStringSection2(cartChunk.UserDef, "BackColor", "=", False, " ", True)
            If backColourText > "" Then
                UseCustomColors = True
                If Right(backColourText, 1) <> "&" Then backColourText = backColourText & "&"
                Try
                    BackColor = HelperWpf.GetFromOaColor(CLng(Val(backColourText)))
                Catch ex As Exception
                End Try
            End If

            ' The text colour follows the same rules, using TEXTCOLOUR and the UserDef ForeColor
            ' pair.
            Dim foreColourText As String = GetStringSection2(tagText, "<TEXTCOLOUR", ">", False, "</TEXTCOLOUR>")
            If foreColourText = "" Then foreColourText = GetStringSection2(cartChunk.UserDef, "ForeColor", "=", False, " ", True)
            If foreColourText > "" Then
                UseCustomColors = True
                If Right(foreColourText, 1) <> "&" Then foreColourText = foreColourText & "&"
                Try
                    TextColor = HelperWpf.GetFromOaColor(CLng(Val(foreColourText)))
                Catch ex As Exception
                End Try
            End If

            ' When no ending is set, the ENDING tag, else the UserDef EndingType pair, is written
            ' to EndingDescription under DFME39.
            If _Ending = MediaEndingEnum.Default Then
                Dim endingType As String = GetStringSection2(tagText, "<ENDING", ">", False, "</ENDING>")
                If endingType = "" Then endingType = GetStringSection2(cartChunk.UserDef, "EndingType", "=", False, " ", True)
                EndingDescription(ItemDescriptionTypeEnum.DFME39) = endingType
            End If

            ' The out cue is filled only when blank.
            If String.IsNullOrWhiteSpace(OutCue) Then OutCue = cartChunk.OutCue.Trim

            ' Ending is checked again through the property, after the write above may have changed
            ' it. If it is still Default, the UserDef EndingType value is written to DFME39.
            If Ending = MediaEndingEnum.Default Then
                Dim endingTypeText As String = GetStringSection2(cartChunk.UserDef, "EndingType", "=", False, False, True)
                EndingDescription(ItemDescriptionTypeEnum.DFME39) = endingTypeText
            End If
            ' Post-timer positions are sample counts, so they are read only when a sample rate is
            ' known. Each count is divided by that rate, for example 88200 at 44100 Hz gives 2
            ' seconds.
            If _AudioFormat IsNot Nothing AndAlso _AudioFormat.SampleRate > 0 Then
                Dim myHookLoop As MediaLoopTiming = Nothing
                ' INT markers are counted first, because the INT case below treats a lone intro
                ' marker as the intro end whatever its suffix.
                Dim loopItems = (From p In cartChunk.PostTimer Where p.Usage > "" AndAlso p.Usage.StartsWith("INT", StringComparison.InvariantCultureIgnoreCase)).ToList

                For n = 0 To cartChunk.PostTimer.Count - 1
                    ' A value of -1 marks a timer slot that is skipped.
                    If cartChunk.PostTimer(n).dwValue <> -1 Then
                        Dim myValue As TimeSpan = TimeSpan.FromSeconds(cartChunk.PostTimer(n).dwValue / _AudioFormat.SampleRate)
                        ' The first three characters of Usage pick the marker kind, and the rest,
                        ' lower-cased, is its subtype: AUDs gives kind AUD and subtype s.
                        Dim mySubType As String = Mid(cartChunk.PostTimer(n).Usage, 4).ToLower
                        Select Case Left(cartChunk.PostTimer(n).Usage, 3).ToUpper
                            ' TER and the SEGe subtype are recognised but ignored. Other SEG
                            ' subtypes, SEC and OUT with a positive time all set the extro start,
                            ' so whichever comes last in the list wins.
                            Case "TER"  '  fade position
                            Case "SEG"  ' extro fade start
                                If mySubType = "e" Then  '  extro fade end
                                ElseIf myValue > TimeSpan.Zero Then
                                    Me.Extro.Start = myValue
                                End If
                            Case "SEC", "OUT" ' cue out position
                                If myValue > TimeSpan.Zero Then
                                    Me.Extro.Start = myValue
                                End If
                            ' AUDs sets the media start even at zero; any other AUD subtype with a
                            ' positive time sets the media end.
                            Case "AUD"  ' audio length
                                If mySubType = "s" Then  'audio start
                                    Me.MediaLength.Start = myValue
                                ElseIf myValue > TimeSpan.Zero Then
                                    Me.MediaLength.End = myValue
                                End If
                            Case "INT"  ' intro length
                                If loopItems.Count = 1 Then  'fascia, single intro marker
                                    Me.Intro.End = myValue
                                Else
                                    ' With several INT markers, suffix s or 1 sets the intro
                                    ' start, m or 2 the middle, and anything else the end.
                                    Select Case mySubType
                                        Case "s", CStr(1)
                                            Me.Intro.Start = myValue  ' intro start
                                        Case "m", "2"
                                            Me.Intro.Middle = myValue  ' intro fade
                                        Case Else
                                            Me.Intro.End = myValue  '  intro end
                                    End Select
                                End If
                            Case "MRK"  ' hook
                                ' Val turns the subtype into a number. MRK1 and MRK2 set the hook,
                                ' MRK3 and MRK4 build a hook loop only for the checked producer,
                                ' and other numbers are ignored.
                                Select Case Val(mySubType)
                                    Case 1
                                        Me.Hook.Start = myValue ' hook start
                                    Case 2
                                        Me.Hook.End = myValue   '  hook end
                                    Case 3
                                        If InStr(1, cartChunk.ProducerAppID, "P Squared", CompareMethod.Text) Then
                                            If myHookLoop Is Nothing Then myHookLoop = New MediaLoopTiming
                                            myHookLoop.Start = myValue ' hookloop start
                                        End If
                                    Case 4
                                        If InStr(1, cartChunk.ProducerAppID, "P Squared", CompareMethod.Text) Then
                                            If myHookLoop Is Nothing Then myHookLoop = New MediaLoopTiming
                                            myHookLoop.End = myValue   '  hookloop end
                                        End If
                                End Select

                            Case "EOD"  ' end of data

                            Case Else
                        End Select
                    End If
                Next
                ' The hook loop is added once, even if only one of its ends was found.
                If myHookLoop IsNot Nothing Then Me.Loops.Add(myHookLoop)
                'many fascia have a broken outro (extro fade) but user often records extra outro by using cue out
                If loopItems.Count > 0 Then
                    ' When INT markers exist and the intro spans almost the whole item, it is
                    ' collapsed to zero length at the media start. This happens when it starts
                    ' within 3 seconds of the media start and ends no more than 3 seconds before
                    ' the extro start. For example, media start 0, intro 1 s to 178 s and extro
                    ' 180 s gives a cleared intro.
                    If Intro.Start <= MediaLength.Start.Add(TimeSpan.FromSeconds(3)) _
                        AndAlso Intro.End >= Extro.Start.Subtract(TimeSpan.FromSeconds(3)) Then
                        Intro.SetStartAndEnd(MediaLength.Start, MediaLength.Start)
                    End If
                End If
            End If

            ' An m:Media element, if present, overrides the markers read above. Each attribute
            ' value is read with Val as seconds and is ignored when zero, negative or not a
            ' number.
            Dim productXml As String = GetStringSection2(tagText, "<m:Media", " ", False, "/>")
            If productXml > "" Then
                Dim startText As String = ""
                Dim durationText As String = ""
                startText = "trimStart"
                durationText = GetStringSection2(productXml, startText, "=", False, " ", True)
                Dim myStart As TimeSpan

                ' trimStart is read first because the later offsets are relative to the new media
                ' start. For example, trimStart 1.5 and hookStart 30 give a hook start of 31.5 s,
                ' passed through ToRange with the media start and TotalLength.
                If Val(durationText) > 0 Then
                    myStart = TimeSpan.FromSeconds(Val(durationText))
                    Me.MediaLength.Start = myStart.ToRange(TimeSpan.Zero, TotalLength)
                End If

                startText = "trimEnd"
                durationText = GetStringSection2(productXml, startText, "=", False, " ", True)
                If Val(durationText) > 0 Then
                    myStart = TimeSpan.FromSeconds(Val(durationText))
                    ' The end's lower bound is the media start, not zero.
                    Me.MediaLength.End = myStart.ToRange(MediaLength.Start, TotalLength)
                End If

                startText = "runTime"
                durationText = GetStringSection2(productXml, startText, "=", False, " ", True)
                If Val(durationText) > 0 Then
                    myStart = TimeSpan.FromSeconds(Val(durationText))
                    ' runTime is a length from the media start, so the extro start becomes media
                    ' start plus run time.
                    Me.Extro.Start = (Me._MediaLength.Start + myStart).ToRange(MediaLength.Start, TotalLength)
                End If

                startText = "hookStart"
                durationText = GetStringSection2(productXml, startText, "=", False, " ", True)
                If Val(durationText) > 0 Then
                    myStart = TimeSpan.FromSeconds(Val(durationText))
                    Me.Hook.Start = (Me._MediaLength.Start + myStart).ToRange(MediaLength.Start, TotalLength)
                End If

                startText = "hookEnd"
                durationText = GetStringSection2(productXml, startText, "=", False, " ", True)
                If Val(durationText) > 0 Then
                    myStart = TimeSpan.FromSeconds(Val(durationText))
                    ' hookEnd must be read after hookStart, because its lower bound is the hook
                    ' start just set.
                    Me.Hook.End = (Me._MediaLength.Start + myStart).ToRange(Hook.Start, TotalLength)
                End If

                startText = "intro1"
                durationText = GetStringSection2(productXml, startText, "=", False, " ", True)
                If Val(durationText) > 0 Then
                    myStart = TimeSpan.FromSeconds(Val(durationText))
                    Me.Intro.Start = (Me._MediaLength.Start + myStart).ToRange(MediaLength.Start, TotalLength)
                End If
                startText = "intro2"
                durationText = GetStringSection2(productXml, startText, "=", False, " ", True)
                If Val(durationText) > 0 Then
                    myStart = TimeSpan.FromSeconds(Val(durationText))
                    ' intro2 takes zero as its lower bound, not the media start.
                    Me.Intro.Middle = (Me._MediaLength.Start + myStart).ToRange(TimeSpan.Zero, TotalLength)
                End If

                startText = "intro3"
                durationText = GetStringSection2(productXml, startText, "=", False, " ", True)
                If Val(durationText) > 0 Then
                    myStart = TimeSpan.FromSeconds(Val(durationText))
                    ' intro3 takes as its lower bound the intro start, set from intro1 or earlier
                    ' from the post timers.
                    Me.Intro.End = (Me._MediaLength.Start + myStart).ToRange(Intro.Start, TotalLength)
                End If


                ' Finding the element counts as advanced metadata even if no attribute was usable.
                myResult = ReadFromFileResultEnum.AdvancedMetadata
            End If
        End If

        Return myResult

    End Function

End Class
