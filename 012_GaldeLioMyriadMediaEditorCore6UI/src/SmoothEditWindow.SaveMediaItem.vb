' Validates the media item open in this editor and then saves it. Changes made during validation
' go straight onto the live item and stay there even when a later check fails. If a check fails,
' the user gets a message box and the method returns False. If every check passes, it sets
' _IsSaving and, when audio was edited, writes the audio file from the editor control. It then
' clamps the timing points, writes the database record and advert lines, and records metrics and a
' history entry. In video mode the player is closed before the record is written and re-cued
' afterwards, so the write happens while the player is closed.
#Region "Imports"

Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerBase
Imports System.Diagnostics.CodeAnalysis
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Directory6
Imports System.Windows

#End Region

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements System.ComponentModel.INotifyPropertyChanged,
    GaldeLio.MyriadPlayoutCore6.UI.IJogable

#Region "Video"

#End Region

#Region "Saving"

    ''' <summary>
    ''' Returns True only after the record and advert lines have been written and history has been
    ''' logged. Every other exit returns False. Validation failures show a message box, except the
    ''' permission check, which only logs a denied history entry. The order matters: all validation
    ''' runs before the re-entry guard, and the audio file is written before the database record, so
    ''' the record refers to a file that already exists.
    ''' </summary>
    Private Async Function SaveMediaItemAsync() As Task(Of Boolean)

        ' The null-conditional check returns False when either the database or its Media accessor
        ' is missing, before any state is touched.
        If (_MyriadDatabase?.Media Is Nothing) Then
            Return False
        End If
        If (_MediaItem Is Nothing) Then
            Return False
        End If

        '#Save metrics
        Dim stringProperties As New Dictionary(Of String, String) From {
            {"openEditorMode", Me._OpenEditorMode.ToString},
            {"edited", Me._IsEdited.ToString},
            {"audioEdited", Me._IsAudioEdited.ToString}
        }
        ' Filled with millisecond timings as each timed step runs, so only the steps that actually
        ' ran contribute keys to the metrics event.
        Dim doubleProperties As New Dictionary(Of String, Double)
        ' Stays False on every exit taken before the re-entry guard, so the Finally block leaves
        ' _IsSaving exactly as it found it on those paths.
        Dim ownsSave As Boolean = False

        ' When the transport is recording, RecordActionAsync is awaited before any validation, so
        ' the checks below see whatever state that call leaves behind.
        If (Me.TransportStatus = SmoothEditTransportStatusEnum.StatusRecording) Then
            Await Me.RecordActionAsync
        End If

        ' Any exception not handled further in is reported through ReportError with a generic
        ' saving message and turned into a False result. The Finally block then runs on every exit
        ' path.
        Try

            ' Audio items in third-party playout mode become AudioFile here, before the
            ' content-type checks further down. That means the location-required check for
            ' AudioFile also applies to them.
            If (Me._MediaItem.ContentType = MediaContentTypesEnum.Audio AndAlso
                Me.MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.ThirdParty) Then
                Me._MediaItem.ContentType = MediaContentTypesEnum.AudioFile
                Me.ViewModel.ShowBigContentTypeSelector = False
            End If

            'Clean the arrays of advert lines
            If (Me._MediaItem.ItemType = MediaItemTypes.Advert) Then
                ' A failed advert validation aborts the save without any further message from this
                ' method.
                If (Not ValidateAdvert()) Then Return False
                ' Applies only when neither per-station attributes nor per-station advert lines
                ' are enabled.
                If (Not Me._MyriadDatabase.DatabaseSettings.Media.EnablePerStationAttributes AndAlso
                    Not Me._MyriadDatabase.DatabaseSettings.Media.EnablePerStationAdvertLines) Then
                    'Single Station media item
                    For Index As Integer = Me.ViewModel.MediaItemPerStationDetails.Count - 1 To 0 Step -1
                        ' In that case every entry with a StationId above 0 has its advert lines
                        ' cleared, so only entries with a StationId of 0 or less keep lines for
                        ' the write at the end.
                        If (Me.ViewModel.MediaItemPerStationDetails(Index).StationInfoViewModel.Model.StationId > 0) Then
                            Me.ViewModel.MediaItemPerStationDetails(Index).AdvertLines.Clear()
                        End If
                    Next
                End If
            Else
                ' A non-advert item has the advert lines of every station entry cleared.
                For Each mediaItemStationDetails In Me.ViewModel.MediaItemPerStationDetails

                    mediaItemStationDetails.AdvertLines.Clear()

                Next
            End If
            For Each mediaItemStationDetails In Me.ViewModel.MediaItemPerStationDetails
                ' ValidatePerStationDetailsForSave runs on every entry, and its outcome is not
                ' checked here.
                mediaItemStationDetails.ValidatePerStationDetailsForSave()
            Next
            ' Without edit rights, the attempt is logged to history with a Denied status and the
            ' method returns False without showing a message.
            If (Not DbCoreShared.CanEditMediaItem(Me._MediaItem.MediaId, Me._CurrentUser, False)) Then
                _MyriadDatabase.Media.LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.MediaItemEdited,
                                                            Me._MediaItem.MediaId,
                                                            "",
                                                            My.Resources.DatabaseResources.DoesNotHaveWritePermissionsToTheMediaItem,
                                                            DirectoryEventStatusEnum.Denied)
                Return False
            End If

            ' Loop rules: at most one looping section is allowed. Its start must be at least one
            ' second after MediaLength.Start; for example, a start of 2.5 s against a media start
            ' of 2.0 s gives 0.5 s and is rejected. A loop that is not Optional must not overlap
            ' any loop in the list.
            With Me._MediaItem
                'Validate and save the Media Item
                If (.Loops IsNot Nothing) Then
                    If (.Loops.Count > 1) Then
                        MessageBox.Show(My.Resources.PlayoutStringResources.CanOnlyHaveSingleLoopingSectionText,
                                        GetApplicationTitle,
                                        MessageBoxButton.OK,
                                        MessageBoxImage.Warning)
                        Return False
                    End If
                    For Each loop1 In .Loops
                        'Check looping not too close to the start of the media item
                        If (loop1.Start - .MediaLength.Start < TimeSpan.FromSeconds(1)) Then
                            MessageBox.Show(My.Resources.PlayoutStringResources.StartOfLoopMustBeAtLeast1SecondIntoAudioText,
                                            GetApplicationTitle,
                                            MessageBoxButton.OK,
                                            MessageBoxImage.Warning)
                            Return False
                        End If
                        'Check no non-optional loops overlap
                        If (loop1.Mode <> MediaLoopTiming.ModeEnum.[Optional]) Then
                            ' Collects every entry in .Loops that loop1 reports as overlapping.
                            ' The warning shows loop1's caption and the size of this list.
                            Dim overlaps = (From l In .Loops Where loop1.Overlaps(l) Select l).ToList
                            If (overlaps.Count > 0) Then

                                MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.LoopValueIsNotSetToOptionalAndOverlapsWithOtherNonOptionalLoopsText,
                                                                                        loop1.Caption,
                                                                                        overlaps.Count),
                                            GetApplicationTitle,
                                            MessageBoxButton.OK,
                                            MessageBoxImage.Warning)
                                Return False

                            End If
                        End If
                    Next
                End If
            End With

            ' Runs after the loop checks and before the title check below, which reads
            ' FirstArtist.
            UpdateMediaItemAdditionalArtists()

            'Validate that we have entered a title
            With Me._MediaItem
                ' And evaluates all three tests. The save is blocked only when title, first artist
                ' and description are all blank; the title box then receives focus.
                If (String.IsNullOrWhiteSpace(.ItemTitle) And String.IsNullOrWhiteSpace(Me.FirstArtist) And String.IsNullOrWhiteSpace(.ItemDescription)) Then
                    MessageBox.Show(My.Resources.PlayoutStringResources.MustFillAtLeastOneTitleArtistOrDescriptionLineText,
                                    GetApplicationTitle,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information)
                    Call Me.ItemTitleTextBox.Focus()
                    Return False
                End If
            End With

            ' When the title is judged bracketable, answering Yes (the default button) swaps every
            ' ( and ) for < and >. For example, "Song (Remix)" becomes "Song <Remix>". The method
            ' then returns False so the user sees the changed title and saves again. Answering No
            ' keeps the title unchanged and continues.
            If (MediaEngCoreShared.IsMediaItemTitleBracketable(Me._MediaItem.ItemTitle)) Then
                Dim message_question = New System.Text.StringBuilder
                message_question.AppendLine(My.Resources.PlayoutStringResources.LooksLikeYouMightBeAddingAnEditOrRemixSongIfYouReplaceBracketsInTitleWouldYouLikeTheseChangesToBeMadeForYouQuestionText)
                If (MessageBox.Show(message_question.ToString,
                                        GetApplicationTitle,
                                        MessageBoxButton.YesNo,
                                        MessageBoxImage.Question,
                                        MessageBoxResult.Yes) = MessageBoxResult.Yes) Then
                    Me._MediaItem.ItemTitle = Me._MediaItem.ItemTitle.Replace("(", "<").Replace(")", ">")
                    Return False
                End If
            End If

            'Check that we don't have any trigger Media Ids for Sweepers if we are playing as sweepers which are hidden
            If (Me._MediaItem.IsSweeper) Then
                ' A sweeper with an intro start or middle trigger ID above 0 asks for
                ' confirmation. No aborts the save; Yes keeps those IDs and continues.
                If (Me._MediaItem.Intro.StartMediaId > 0 OrElse Me._MediaItem.Intro.MiddleMediaId > 0) Then
                    If (MessageBox.Show(My.Resources.PlayoutStringResources.InfoYouHaveMediaIdsAssignedToBeTriggeredAtIntroStartAndOrIntroMidPointsCurrentlyHiddenBecausePlayAsSweeperOptionTurnedOnAreYouSureYouWantToContinueQuestionText,
                                                GetApplicationTitle,
                                                MessageBoxButton.YesNo,
                                                MessageBoxImage.Question,
                                                MessageBoxResult.Yes) = MessageBoxResult.No) Then
                        Return False
                    End If
                End If
            End If

            'Validate timings
            If (Me._MediaItem.Intro.Middle > Me._MediaItem.Intro.End) Then
                ' Shown when Intro.Middle is later than Intro.End. Other timing orderings are not
                ' rejected here and are only clamped further down.
                MessageBox.Show(My.Resources.PlayoutStringResources.IntroMidCannotBeGreaterThanIntroEndText,
                                GetApplicationTitle,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
                Return False
            End If

            'Check that no timing point triggers this media item itself
            For Each timingFromMember As MediaTiming In {Me._MediaItem.Intro, Me._MediaItem.Hook, Me._MediaItem.Extro, Me._MediaItem.MediaLength}
                ' Checks the start, middle and end trigger IDs of the intro, hook, extro and
                ' media-length timings. IDs of 0 or less are ignored. For example, item 42 with
                ' Extro.EndMediaId = 42 is rejected.
                If ((timingFromMember.StartMediaId > 0 AndAlso timingFromMember.StartMediaId = Me._MediaItem.MediaId) OrElse
                    (timingFromMember.MiddleMediaId > 0 AndAlso timingFromMember.MiddleMediaId = Me._MediaItem.MediaId) OrElse
                    (timingFromMember.EndMediaId > 0 AndAlso timingFromMember.EndMediaId = Me._MediaItem.MediaId)) Then
                    MessageBox.Show(My.Resources.PlayoutStringResources.CannotSetThisMediaItemToTriggerItselfFromOwnTimingPointsText,
                                    GetApplicationTitle,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Warning)
                    Return False
                End If
            Next
            ' AudioFile items must have a location when the database setting requires one; note
            ' that this check reads the view model's item. Stream items need either a selected
            ' user stream or a URL, plus a maximum duration of at least one second.
            Select Case Me._MediaItem.ContentType
                Case MediaContentTypesEnum.AudioFile
                    If (Me.MyriadDatabase.DatabaseSettings.Media.ExternalLinkedFilesLocation = ExternalLinkedFilesLocationEnum.LocationRequired AndAlso
                        String.IsNullOrWhiteSpace(Me.ViewModel.MediaItem.MediaLocation)) Then
                        MessageBox.Show(My.Resources.PlayoutStringResources.YouMustEnterLocationAudioFileThatThisMediaItemLinkedToText,
                                        GetApplicationTitle,
                                        MessageBoxButton.OK,
                                        MessageBoxImage.Warning)
                        Return False
                    End If
                Case MediaContentTypesEnum.StreamUrl,
                     MediaContentTypesEnum.StreamAudio
                    If (Me.ViewModel.IsUserStream) Then
                        If (Me.ViewModel.SelectedUserStreamInfo Is Nothing) Then
                            MessageBox.Show(My.Resources.PlayoutStringResources.MustSelectWhichUserStreamYouWantToUseText,
                                            GetApplicationTitle,
                                            MessageBoxButton.OK,
                                            MessageBoxImage.Warning)
                            Return False
                        End If
                    Else
                        ' The URL is taken from the view model rather than from the media item.
                        Dim streamUrl As String = Me.ViewModel.StreamURL
                        If (String.IsNullOrWhiteSpace(streamUrl)) Then
                            MessageBox.Show(My.Resources.PlayoutStringResources.MustEnterTheStreamURLForThisStreamText,
                                            GetApplicationTitle,
                                            MessageBoxButton.OK,
                                            MessageBoxImage.Warning)
                            Return False
                        End If
                        ' Only checks that a colon appears somewhere in the URL, so a URL typed
                        ' without its scheme is rejected.
                        If (streamUrl.IndexOf(":", StringComparison.InvariantCulture) < 0) Then
                            MessageBox.Show(My.Resources.PlayoutStringResources.MustEnterTheProtocolToUseHttpsOrHttpText,
                                            GetApplicationTitle,
                                            MessageBoxButton.OK,
                                            MessageBoxImage.Warning)
                            Return False
                        End If
                    End If
                    'Check that we are at least 1 second long
                    If (Me.ViewModel.MaxStreamDuration.TotalSeconds < 1) Then
                        ' Shown for durations under one second; for example, 0.5 s is rejected.
                        MessageBox.Show(My.Resources.PlayoutStringResources.MustEnterAMaximumDurationOfAtLeast1SecondText,
                                        GetApplicationTitle,
                                        MessageBoxButton.OK,
                                        MessageBoxImage.Warning)
                        Return False
                    End If
                    'Set the gunk
                    Me._MediaItem.TotalLength = Me.ViewModel.MaxStreamDuration
                    ' A stream's length comes entirely from the maximum duration. For example, 90
                    ' s gives TotalLength 90 s and MediaLength 0 to 90 s. CheckTimings then runs
                    ' against those values.
                    Me._MediaItem.MediaLength.SetStartAndEnd(TimeSpan.Zero, Me.ViewModel.MaxStreamDuration)
                    Me._MediaItem.CheckTimings()
            End Select

            'Check category
            If (Me._MediaItem.GetFirstAttribute(0, AttributeTypeInfo.AttributesTypeEnum.Category) < 0) Then
                ' A category below 0 at index 0 is replaced with 0. IngestCategoryName is cleared
                ' on every save that gets this far.
                Me._MediaItem.SetFirstAttribute(0, AttributeTypeInfo.AttributesTypeEnum.Category, 0)
            End If
            Me._MediaItem.IngestCategoryName = Nothing

            ' The end date is compared with the start date only when both are set; And evaluates
            ' both HasValue tests.
            If (Me._MediaItem.StartDateTime.HasValue And Me._MediaItem.EndDateTime.HasValue) Then
                If (Me._MediaItem.EndDateTime.Value < Me._MediaItem.StartDateTime.Value) Then
                    MessageBox.Show(My.Resources.DatabaseResources.YourEndDateCannotBeBeforeYourStartDateText,
                                    GetApplicationTitle,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Warning)
                    Return False
                End If
            End If
            If (Me._MediaItem.DeleteDateTime.HasValue) Then
                If (Me._MediaItem.StartDateTime.HasValue) Then
                    ' A delete date earlier than the start date is rejected when a start date is
                    ' set.
                    If (Me._MediaItem.DeleteDateTime < Me._MediaItem.StartDateTime.Value) Then
                        MessageBox.Show(My.Resources.DatabaseResources.YourDeleteDateCannotBeBeforeYourStartDateText,
                                        GetApplicationTitle,
                                        MessageBoxButton.OK,
                                        MessageBoxImage.Warning)
                        Return False
                    End If
                End If
                If (Me._MediaItem.DeleteDateTime.HasValue) Then
                    ' Lifted comparison: when EndDateTime has no value, the result is Nothing,
                    ' which VB treats as False here, so no message is shown.
                    If (Me._MediaItem.DeleteDateTime < Me._MediaItem.EndDateTime) Then
                        MessageBox.Show(My.Resources.DatabaseResources.YourDeleteDateCannotBeBeforeYourEndDateText,
                                        GetApplicationTitle,
                                        MessageBoxButton.OK,
                                        MessageBoxImage.Warning)
                        Return False
                    End If
                End If
            End If

            ' When references must be unique, only a non-empty reference is looked up.
            If (Me._MyriadDatabase.DatabaseSettings.Media.ExternalReferencesMustBeUnique) Then
                If (Me._MediaItem.ExternalReference > "") Then

                    ' The item's own MediaId is passed along with the reference. Any IDs returned
                    ' are listed, one per tab-indented line, after the warning text.
                    Dim mediaIDsWithExtRef = Await Me._MyriadDatabase.Media.ReadMediaIdsByExternalReferenceAsync(Me._MediaItem.ExternalReference, Me._MediaItem.MediaId, False)
                    If (mediaIDsWithExtRef IsNot Nothing AndAlso mediaIDsWithExtRef.Count > 0) Then

                        MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ExternalReference0AlreadyAssignedToMediaItemsText, Me._MediaItem.ExternalReference) & vbTab & String.Join(vbCrLf & vbTab, mediaIDsWithExtRef),
                                    GetApplicationTitle,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Warning)
                        Return False

                    End If
                End If
            End If

            ' With no bound position, the view model's bound ID is reset to 0. Otherwise the bound
            ' ID must be non-zero and must differ from the item's own MediaId.
            If (Me._MediaItem.BoundItemPosition = MediaItem.BoundItemPositionEnum.NotSet) Then
                Me.ViewModel.BoundItemMediaId = 0
            Else
                If (Me._MediaItem.BoundItemMediaId = 0) Then
                    MessageBox.Show(My.Resources.PlayoutStringResources.NotEnteredTheMediaIDToBindToThisItemText,
                                    GetApplicationTitle,
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Warning)
                    Return False
                End If
                Select Case Me._MediaItem.BoundItemMediaId
                    Case Me._MediaItem.MediaId
                        MessageBox.Show(My.Resources.PlayoutStringResources.CannotBindAMediaItemToItselfText,
                                        GetApplicationTitle,
                                        MessageBoxButton.OK,
                                        MessageBoxImage.Warning)
                        Return False
                End Select
            End If

            ' Runs on every save that passes validation, before the re-entry guard.
            Me.ViewModel.UpdateLevelsFromPlayGain()
            ' This blocks a second save while one is running. The Finally block clears the flag only
            ' when this call set it.
            If (Me._IsSaving) Then Return False

            Me._IsSaving = True
            ownsSave = True
            ' Measures from here until the advert lines are written and is recorded as
            ' totalSaveTimeDuration.
            Dim totalSaveTimer As Stopwatch = Stopwatch.StartNew
            ' Disposed on every exit from this block, including the early returns inside it.
            Using saveWaitCursor As New WaitCursor

                ' And evaluates both tests. A blank title gets NEW_MEDIA_STRING only when
                ' descriptions are not shown.
                If (String.IsNullOrWhiteSpace(Me._MediaItem.ItemTitle) And Not Me._ShowDescriptions) Then Me._MediaItem.ItemTitle = NEW_MEDIA_STRING
                Select Case Me._MediaItem.ContentType
                    Case MediaContentTypesEnum.Audio
                        ' An empty location, which VB also treats as equal to Nothing, gets a
                        ' filename from the item's MediaId and format type. This gives the audio
                        ' write below a path.
                        If (Me._MediaItem.MediaLocation = "") Then
                            Me._MediaItem.MediaLocation = Me._MyriadDatabase.Media.GetItemFilename(Me._MediaItem.MediaId, Me._MediaItem.AudioFormat.FormatType)
                        End If
                    Case MediaContentTypesEnum.SmoothCommand
                        If (Not Me.UseLegacyCommandFormat) Then 'CBA messing with commands
                            ' Searches every line, not only the first. Each line is trimmed (which
                            ' also drops a trailing CR), lowercased and stripped of spaces. For
                            ' example, "Const SCRIPT_VERSION = 6" becomes "constscript_version=6"
                            ' and counts as a match. When no line matches, the header is
                            ' prepended.
                            Dim firstLineIsConstScriptVersion6 = (From s In If(Me._MediaItem.CommandText, "").Split(CChar(vbLf)) Where s.Trim.ToLower.Replace(" ", "") = "constscript_version=6").FirstOrDefault
                            If (firstLineIsConstScriptVersion6 Is Nothing) Then
                                Me._MediaItem.CommandText = "const SCRIPT_VERSION = 6" & vbLf & Me._MediaItem.CommandText
                            End If
                        End If
                    Case MediaContentTypesEnum.ExternalActionPlaylist
                        ' External action playlists copy their related items from the view model
                        ' into the item before it is written.
                        Me.UpdateRelatedItemsFromViewModel()
                End Select


                ' The audio file is written only when the audio was edited and the editor holds at
                ' least one sample. Otherwise, an editor holding zero samples causes the existing
                ' file to be deleted.
                If (Me._OpenEditorMode = EditMediaTypeEnum.Audio) Then
                    If (Me._IsAudioEdited And
                        Me._AxEditor.Editor.Position.TotalSamples > 0) Then
                        Me.DisplayProgressBar(My.Resources.PlayoutStringResources.SavingItemEllipsisText)
                        Using editWaitCursor As New WaitCursor

                            Dim timerToSave As New Stopwatch
                            ' This first interval times the audio write; it is restarted
                            ' afterwards to time the waveform scan.
                            timerToSave = Stopwatch.StartNew

                            'Stop the audio
                            If (Me._AxEditor.Status <> MyriadAXWrappers.PSQAudioEditorAx.PSQAudioEditorStatus.saeStop) Then
                                ' Playback is stopped before the file is written.
                                Me._AxEditor.Stop()
                            End If


                            'Remove the markers before saving
                            For Index As Integer = Me._AxEditor.Editor.Markers.Count To 1 Step -1
                                ' Markers are 1-based and are selected through Num before Delete.
                                ' Counting down keeps each remaining index valid after every
                                ' deletion.
                                Me._AxEditor.Editor.Markers.Num = Index
                                Me._AxEditor.Editor.Markers.Delete()
                            Next

                            'Don't save the markers in audio file
                            Me._AxEditor.Editor.FileInfo.SaveExtraInfoEnabled = False

                            ' Any failure while writing is reported with the file-in-use message,
                            ' clears _IsSaving and returns False. This path returns before the
                            ' markers are restored.
                            Try
                                'Save the file to our media location
                                Select Case Me._MediaItem.AudioFormat.FormatType
                                    Case AudioFormat.FormatTypeEnum.mp2
                                        ___BRDebug.Append(String.Format("Saving as mp2 '{0}'", Me._MediaItem.MediaLocation))
                                        ' MP2 is configured with sample rate, bit rate and
                                        ' channels, in that order.
                                        Me._AxEditor.Editor.FileFormat.SetFormatMP2(Me._MediaItem.AudioFormat.SampleRate, Me._MediaItem.AudioFormat.BitRate, Me._MediaItem.AudioFormat.Channels)
                                        Me._AxEditor.Editor.Save(Me._MediaItem.MediaLocation, False, LanviVia.FormatTypeConstants.saeMP2)
                                    Case AudioFormat.FormatTypeEnum.ogg
                                        ___BRDebug.Append(String.Format("Saving as Ogg '{0}'", Me._MediaItem.MediaLocation))
                                        ' The Ogg Vorbis call takes channels before bit rate,
                                        ' unlike the MP2 call above.
                                        Me._AxEditor.Editor.FileFormat.SetFormatOggVorbis(Me._MediaItem.AudioFormat.SampleRate, Me._MediaItem.AudioFormat.Channels, Me._MediaItem.AudioFormat.BitRate, 0, 0, -1)
                                        Me._AxEditor.Editor.Save(Me._MediaItem.MediaLocation, False, LanviVia.FormatTypeConstants.saeOGG)
                                    Case AudioFormat.FormatTypeEnum.mp3
                                        'Save directly as mp3
                                        ___BRDebug.Append(String.Format("Saving as mp3 '{0}'", Me._MediaItem.MediaLocation))
                                        ' MP3 is configured through a separate encoder object
                                        ' carrying bit rate, channels and frequency, which is then
                                        ' handed to the editor's file format.
                                        Dim lameEncoder As New LanviVia.AudioEditor2LameEnc
                                        lameEncoder.Bitrate = Me._MediaItem.AudioFormat.BitRate
                                        lameEncoder.Channels = Me._MediaItem.AudioFormat.Channels
                                        lameEncoder.Frequency = Me._MediaItem.AudioFormat.SampleRate
                                        Me._AxEditor.Editor.FileFormat.SetFormatMP3Ex(lameEncoder)
                                        Me._AxEditor.Editor.Save(Me._MediaItem.MediaLocation, False, LanviVia.FormatTypeConstants.saeMP3)
                                    Case AudioFormat.FormatTypeEnum.pcm
                                        ___BRDebug.Append(String.Format("Saving as {0} wav '{1}'", Me._MediaItem.AudioFormat.WavFormatTag.ToString, Me._MediaItem.MediaLocation))
                                        ' Plain PCM is written as 16-bit. Any other wav format tag
                                        ' is copied from a temporary sample file created in the
                                        ' item's format. That temporary file is deleted
                                        ' afterwards, and a failed delete is ignored.
                                        If (Me._MediaItem.AudioFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.pcm) Then
                                            Me._AxEditor.Editor.FileFormat.SetFormatPCM(Me._MediaItem.AudioFormat.SampleRate, Me._MediaItem.AudioFormat.Channels, 16)
                                        Else
                                            Dim tempFilename As String = GetTempFilename("wav")
                                            MultimediaMethods.CreateAudioFile(tempFilename, Me._MediaItem.AudioFormat, False)

                                            Me._AxEditor.Editor.FileFormat.SetFormatLikeSample(tempFilename)
                                            Try
                                                System.IO.File.Delete(tempFilename)
                                            Catch

                                            End Try
                                        End If
                                        Me._AxEditor.Editor.Save(Me._MediaItem.MediaLocation, False, LanviVia.FormatTypeConstants.saePCM)
                                    ' Opus is produced in two steps. The editor first writes
                                    ' 16-bit PCM to _TemporaryWavFile, and CopyAudioFileNAudio
                                    ' then converts it into the media location. When
                                    ' _TemporaryWavFile is empty, no file is written for this
                                    ' format.
                                    Case AudioFormat.FormatTypeEnum.opus
                                        're/create the wav file at the 'edited' sample rate
                                        If (Me._TemporaryWavFile > "") Then

                                            ___BRDebug.Append(String.Format("Saving as temporary wav '{0}'", Me._TemporaryWavFile))
                                            Me._AxEditor.Editor.FileFormat.SetFormatPCM(Me._MediaItem.AudioFormat.SampleRate, Me._MediaItem.AudioFormat.Channels, 16)
                                            Me._AxEditor.Editor.Save(Me._TemporaryWavFile, False, LanviVia.FormatTypeConstants.saePCM)

                                            Me.DisplayProgressBar(My.Resources.PlayoutStringResources.CompressingToOpusEllipsisText)
                                            Try
                                                Me._CopyAudioFile = New Multimedia6.CopyAudioFileNAudio
                                                ' The target sample rate is fixed at 48000 whatever
                                                ' the item's own rate. Channels and bit rate come
                                                ' from the item, with the bit rate cast to
                                                ' BitRateEnum.
                                                Dim copyAudioFileParams As New Multimedia6.CopyAudioFileParams With {.DestinationFormat = New AudioFormat(AudioFormat.FormatTypeEnum.opus, 48000, _MediaItem.AudioFormat.Channels, CType(_MediaItem.AudioFormat.BitRate, AudioFormat.BitRateEnum))}
                                                Me._CopyAudioFile.CopyAudioFile(Me._TemporaryWavFile, Me._MediaItem.MediaLocation, copyAudioFileParams, False)
                                            Catch ex As System.Exception
                                                ' The exception is rethrown after the Finally block
                                                ' clears _CopyAudioFile and hides the progress bar,
                                                ' and it is then reported by the surrounding catch.
                                                Throw
                                            Finally
                                                Me._CopyAudioFile = Nothing
                                                Me.HideProgressBar()
                                            End Try
                                        End If
                                End Select

                                ___BRDebug.Append("Save complete.")

                            Catch ex As System.Exception
                                Call ReportError(My.Resources.PlayoutStringResources.SavingTheMediaToTheFileThisCouldBeIfTheFileIsInUseSomewhereText, ex, False, False)
                                Me._IsSaving = False
                                Return False
                            End Try

                            'Restore the markers for displaying
                            Me._AxEditor.Editor.Markers.Insert(0, 0, "Intro", Common6.ModGeneral.ToInvariantString(MediaItemTimingPointsEnum.IntroStart))
                            ' All markers are re-inserted at position 0. UpdateMarkers is called
                            ' at the end of this block.
                            Me._AxEditor.Editor.Markers.Insert(0, 0, "IntroMid", Common6.ModGeneral.ToInvariantString(MediaItemTimingPointsEnum.IntroMid))
                            Me._AxEditor.Editor.Markers.Insert(0, 0, "Extro", Common6.ModGeneral.ToInvariantString(MediaItemTimingPointsEnum.ExtroStart))
                            ' A Hook marker is added only when the hook has a length.
                            If (Me._MediaItem.Hook.HasLength) Then
                                Me._AxEditor.Editor.Markers.Insert(0, 0, "Hook", Common6.ModGeneral.ToInvariantString(MediaItemTimingPointsEnum.HookStart))
                            End If

                            ' The elapsed milliseconds are stored as a Double metric before the
                            ' stopwatch is restarted.
                            doubleProperties.Add("timeToSaveAudio", timerToSave.ElapsedMilliseconds)
                            timerToSave.Restart()

                            ' The waveform is rescanned only when peak files are enabled, and its
                            ' duration is recorded.
                            If (Me._MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled) Then
                                Await Me.ScanWaveformAsync(True, True)
                                doubleProperties.Add("timeToScanWaveform", timerToSave.ElapsedMilliseconds)
                            End If

                            ' Levels are scanned after the save only when import does not already
                            ' process media permanently.
                            If (Not Me._MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport) Then
                                Me.DisplayProgressBar(My.Resources.PlayoutStringResources.ScanningEllipsisText)
                                'Calculate playgain
                                Dim levelsScanner As New Multimedia6.ScanFileForLevels
                                ' The scan gets a threshold converted from 0.5 percent to decibels
                                ' and the first progress action, if any.
                                Dim scanResult = levelsScanner.ScanFile(Me._MediaItem.MediaLocation, Multimedia6.MultimediaApi.ConvertPercentageToDecibels(0.5), Me.Progress.Actions?.FirstOrDefault, Nothing)
                                ' A missing result is accepted the same way as a successful one. A
                                ' Levels object is created when the item has none, and then the
                                ' rounded summary is stored.
                                If (scanResult Is Nothing OrElse scanResult.Result) Then

                                    If (levelsScanner.Levels IsNot Nothing) Then
                                        If (Me._MediaItem.Levels Is Nothing) Then
                                            Me._MediaItem.Levels = New MediaItemLevels
                                        End If
                                        'Round the levels to 1 decimal place - otherwise we get discrepancies between the calculation and the moment we reload it and check it against the calculated value
                                        Me._MediaItem.Levels.LevelsSummary = levelsScanner.Levels.RoundValuesToDecimalPlaces(1)
                                        Me._ViewModel.UpdatePlayGainIndicators()
                                    End If
                                End If
                                Me.HideProgressBar()
                            End If

                            Me.UpdateMarkers()

                        End Using
                    Else
                        If (Me._AxEditor.Editor.Position.TotalSamples = 0) Then
                            'Editor was empty
                            If (GetFileLength(Me._MediaItem.MediaLocation) >= 0) Then
                                Try
                                    System.IO.File.Delete(Me._MediaItem.MediaLocation)
                                Catch

                                End Try
                            End If
                        End If
                    End If
                End If

                ' The timing points are brought into range in a chain. Each bound comes from a
                ' value set just before it: media length inside the total length, intro inside the
                ' media length, intro middle between zero and the intro end, and extro start
                ' between the intro end and the media end. Reordering these lines changes which
                ' bounds apply. The extro end is always set to the media end.
                Me._MediaItem.TotalLength = Max(Me._MediaItem.TotalLength, TimeSpan.Zero)
                Me._MediaItem.MediaLength.Start = ToRange(Me._MediaItem.MediaLength.Start, TimeSpan.Zero, Me._MediaItem.TotalLength)
                Me._MediaItem.MediaLength.End = ToRange(Me._MediaItem.MediaLength.End, Me._MediaItem.MediaLength.Start, Me._MediaItem.TotalLength)
                Me._MediaItem.Intro.Start = ToRange(Me._MediaItem.Intro.Start, Me._MediaItem.MediaLength.Start, Me._MediaItem.MediaLength.End)
                Me._MediaItem.Intro.End = ToRange(Me._MediaItem.Intro.End, Me._MediaItem.Intro.Start, Me._MediaItem.MediaLength.End)
                Me._MediaItem.Intro.Middle = ToRange(Me._MediaItem.Intro.Middle, TimeSpan.Zero, Me._MediaItem.Intro.End)
                Me._MediaItem.Extro.SetStartAndEnd(
                    ToRange(Me._MediaItem.Extro.Start, Me._MediaItem.Intro.End, Me._MediaItem.MediaLength.End),
                    Me._MediaItem.MediaLength.End)

                ' Minus one second marks that no player position was captured. A position is
                ' captured only in video mode with SMX version 6, and only when the player is not
                ' opening; the player is then closed before the record is written.
                Dim playerPaused As TimeSpan = TimeSpan.FromSeconds(-1)
                Dim playerIsPlaying As Boolean = False
                If (Me._OpenEditorMode = EditMediaTypeEnum.Video AndAlso SmoothStream6.AudioPlayer.SMXVersion = SmoothStream6.AudioPlayer.SmxVersionEnum.SmxVersion6) Then
                    playerIsPlaying = Me._Player.State.IsPlaying
                    If (Me._Player.State.Status <> MediaPlayerState.StatusEnum.Opening) Then
                        playerPaused = Me._Player.State.PlayedTimeActual

                        Await Me._Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Program)
                    End If
                End If

                ' Combines the default write flags with UpdateExistingItemsOnly.
                Dim writeMediaItemFlags As MyriadMedia.WriteMediaItemFlags = MyriadMedia.WriteMediaItemFlags.DefaultValue Or MyriadMedia.WriteMediaItemFlags.UpdateExistingItemsOnly
                ' The result is checked only after the player has been re-cued, so the player is
                ' restored even when this write fails.
                Dim itemSaved As Boolean = Me._MyriadDatabase.Media.WriteItem(Me._MediaItem, MediaItemAdditionalInfoEnum.All, writeMediaItemFlags)


                If (Me._OpenEditorMode = EditMediaTypeEnum.Video AndAlso playerPaused >= TimeSpan.Zero) Then

                    ' The item is deep-copied so that widening MediaLength to the full TotalLength
                    ' for the cue does not alter the item just saved.
                    Dim mediaItemCue As MediaItem = Me._MediaItem.DeepCopy()
                    mediaItemCue.MediaLength.Start = TimeSpan.Zero
                    mediaItemCue.MediaLength.End = mediaItemCue.TotalLength

                    ' After a successful cue, playback seeks to the captured position and resumes
                    ' only if the player was playing before the save.
                    If (Await Me._Player.CueItemAsync(mediaItemCue, Nothing)) Then

                        Await Me._Player.SeekActualPositionAsync(playerPaused, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                        If (playerIsPlaying) Then
                            Await Me._Player.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Program)
                        End If

                    End If

                End If

                ' A failed write clears _IsSaving, reports the item's text and returns False.
                If (Not itemSaved) Then
                    Me._IsSaving = False
                    ' CStr(True) passes the string "True" as the third argument.
                    ReportError("saving the media Item " & Me._MediaItem.ToString, "", CStr(True), False)
                    Return False
                End If

                ' Advert lines from every station entry are gathered only for adverts.
                ' WriteAdvertLinesAsync is called for every item, so other types write an empty
                ' list.
                Dim advertLines As New List(Of MyriadDatabaseCore6.Adverts.AdvertLine)
                If (Me.MediaItem.ItemType = MediaItemTypes.Advert) Then
                    For Each mediaItemStationDetail In Me.ViewModel.MediaItemPerStationDetails
                        advertLines.AddRange(mediaItemStationDetail.AdvertLines.ToList)
                    Next
                End If
                Await Me._MyriadDatabase.AdvertsStorage.WriteAdvertLinesAsync(Me._MediaItem, advertLines, False)
                totalSaveTimer.Stop()
                doubleProperties.Add("totalSaveTimeDuration", totalSaveTimer.ElapsedMilliseconds)
            End Using

            ' Metrics are sent once the wait cursor is released, then history is logged as a
            ' success.
            Call Me.MetricsWatcher.TrackEvent("SaveMediaItem", stringProperties, doubleProperties)

            '#Track history
            Me._MyriadDatabase.Media.LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.MediaItemEdited,
                                                            Me._MediaItem.MediaId,
                                                            "",
                                                            "",
                                                            DirectoryEventStatusEnum.Success)

            ' Edits are cleared only after everything above has succeeded.
            Call Me.ClearEdits()

            Return True
        Catch ex As Exception
            ' Catches anything thrown outside the audio-write block, including the validation
            ' steps and the database write.
            Call ReportError(My.Resources.PlayoutStringResources.SavingTheMediaItemText, ex, False, False)
            Return False
        Finally
            ' Clears the flag only when this call set it, so a call turned away by the guard
            ' cannot end another save's protection.
            If ownsSave Then Me._IsSaving = False
        End Try

    End Function


#End Region

#Region "Jogging"

#End Region

#Region "Saving"

#End Region

#Region "Loading File"

#End Region

#Region "Transport"

#End Region

#Region "Menu Commands"


#End Region

#Region "Quick View Command Buttons"
#End Region

End Class
