' Validates and saves the media item open in the smooth edit window, returning True only when
' every step succeeds. Validation and user prompts run first against _MediaItem and the view
' model, and each failure shows a message and returns False without writing anything. After the
' _IsSaving guard is claimed, the editor's audio may be written to disk in the item's format and
' rescanned. The timings are then bounded, the item is written to the database, and advert lines
' are stored. Metrics, the history log and ClearEdits run last, so the edit flags are cleared only
' after a full save.
#Region "Imports"

Imports System.ComponentModel
Imports System.Text
Imports System.Text.Json
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.DBSettings
Imports GaldeLio.MyriadDatabaseCore6.SecurityLogging
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.SmoothStream6
Imports LanviVia

#End Region

Partial Public Class SmoothEditWindow
    Inherits Window


#Region "Save The Media Item"

    ''' <summary>
    ''' Every exit logs through ExitMethod2 with a reason. Failures after the guard is claimed also
    ''' go through the Finally block, so _IsSaving is never left set by this call.
    ''' </summary>
    Private Async Function SaveMediaItemAsync() As Task(Of Boolean)

        EnterMethod2(DebugMode.Media, "")

        ' The null-conditional makes a missing database and a missing Media store both stop here,
        ' before any dictionary or UI work.
        If _MyriadDatabase?.Media Is Nothing Then
            ExitMethod2(DebugMode.Media, "No db/media object")
            Return False
        End If
        If _MediaItem Is Nothing Then
            ExitMethod2(DebugMode.Media, "No media item")
            Return False
        End If

        ' These values are attached to both the success event and any tracked exception, so each
        ' metric records which editor mode was used and whether text or audio had been edited.
        Dim properties = New Dictionary(Of String, String) From {
            {"openEditorMode", _OpenEditorMode.ToString},
            {"edited", _IsEdited.ToString},
            {"audioEdited", _IsAudioEdited.ToString}}
        ' Keys are added with Dictionary.Add, which throws on a duplicate key. Each key is added
        ' at most once per call.
        Dim measurements = New Dictionary(Of String, Double)
        ' This is set only after this call has claimed _IsSaving. The Finally block then resets
        ' the flag only when this call owns it, so an early exit caused by a save already in
        ' progress leaves the other save's flag alone.
        Dim ownsSave As Boolean = False

        ' While the transport is recording, RecordActionAsync is awaited before any validation
        ' reads the item. No other transport state does anything here.
        Select Case TransportStatus
            Case SmoothEditTransportStatusEnum.Recording
                Await RecordActionAsync()
        End Select

        Try

            With _MediaItem

                ' Adverts must pass ValidateAdvert. For any other item type, every per-station
                ' advert line is cleared, so the advert write near the end gets nothing stale from
                ' an item that was switched away from being an advert.
                If .ItemType = MediaItemTypes.Advert Then
                    If Not ValidateAdvert() Then Return False

                    ' When per-station attributes are off, only rows whose StationId is above zero
                    ' lose their advert lines. Rows with station id zero or below keep theirs.
                    If _MyriadDatabase.DatabaseSettings.Media.EnablePerStationAttributes = False Then
                        For n = Me.ViewModel.MediaItemPerStationDetails.Count - 1 To 0 Step -1
                            If Me.ViewModel.MediaItemPerStationDetails(n).StationInfoViewModel.Model.StationId > 0 Then
                                Me.ViewModel.MediaItemPerStationDetails(n).AdvertLines.Clear()
                            End If
                        Next
                    End If
                Else
                    For Each det In Me.ViewModel.MediaItemPerStationDetails
                        det.AdvertLines.Clear()
                    Next
                End If

                ' The permission check runs after the advert lines have been adjusted, and the
                ' refusal is written to the media history with status eNone.
                If Not CanEditMediaItem(.MediaId, _CurrentUser, False) Then
                    _MyriadDatabase.Media.LogActionToHistory(MediaWallEventIdsEnum.SetMediaItem, _MediaItem.MediaId, "", "Does Not have write permissions to the media item", DirectoryEventStatusEnum.eNone)
                    ExitMethod2(DebugMode.Media, "No write permissions")
                    Return False
                End If

                ' More than one loop is rejected outright. A single loop must then start at least
                ' one second after the media start. For example, a media start of 0.5s and a loop
                ' start of 1.2s gives 0.7s, so the save is refused.
                If .Loops IsNot Nothing Then
                    If .Loops.Count > 1 Then
                        MessageBox.Show("You can only have a single Looping section in this release of Myriad", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                        ExitMethod2(DebugMode.Media, "Loops overlapping")
                        Return False
                    Else
                        For Each iMediaLoopTiming In .Loops
                            If iMediaLoopTiming.Start - .MediaLength.Start < TimeSpan.FromSeconds(1) Then
                                MessageBox.Show("The Start of a Loop must be at least 1 second into the audio!", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                                ExitMethod2(DebugMode.Media, "Loops start too soon")
                                Return False
                            End If
                            ' Only loops whose mode is not Always are checked for overlap. Any
                            ' loop that IsOverlappingTimingMethod reports against it blocks the
                            ' save, and the count appears in the message.
                            If iMediaLoopTiming.Mode <> MediaLoopTiming.ModeEnum.Always Then
                                Dim ol As List(Of MediaLoopTiming) = (From l In .Loops Where l.IsOverlappingTimingMethod(iMediaLoopTiming) Select l).ToList()
                                If ol.Count > 0 Then
                                    MessageBox.Show($"Loop '{iMediaLoopTiming.Caption}' is not set to optional and overlaps with {ol.Count} other non-optional loop(s)", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                                    ExitMethod2(DebugMode.Media, "Loops overlapping")
                                    Return False
                                End If
                            End If
                        Next
                    End If
                End If

                ' Update the Artists
                UpdateMediaItemAdditionalArtists()

                ' Make sure there is at least an artist or item title.
                If String.IsNullOrWhiteSpace(.ItemTitle) And String.IsNullOrWhiteSpace(FirstArtist) And String.IsNullOrWhiteSpace(.ItemDescription) Then
                    ' This runs only when title, first artist and description are all blank or
                    ' whitespace. Focus moves to the title box so the user can fill it in.
                    MessageBox.Show("You must fill at least one Title/Artist or Description line", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                    ItemTitleTextBox.Focus()
                    ExitMethod2(DebugMode.Media, "No Titling")
                    Return False
                End If

                ' If the user accepts, every "(" and ")" in the title becomes "<" and ">", so
                ' "Song (Radio Edit)" becomes "Song <Radio Edit>". The method then returns False,
                ' so the corrected title is in place but nothing is saved on this pass. Answering
                ' No lets the save continue with the title unchanged.
                If IsMediaItemTitleBracketable(.ItemTitle) Then
                    ' Item title has brackets.
                    Dim sb = New StringBuilder
                    sb.AppendLine("It looks Like you might be adding an 'edit' or remix of a song.")
                    sb.AppendLine(" ")
                    sb.AppendLine("If you replace the brackets in the Title with '<' and '>' then this 'Edit' information will not be published online, and will help SmartInfo locate the best information.")
                    sb.AppendLine(" ")
                    sb.AppendLine("For example, 'I Should Be So Lucky (Radio Edit)' would be better as 'I Should Be So Lucky <Radio Edit>' which will then show on connected devices as just 'I Should Be So Lucky'.")
                    sb.AppendLine(" ")
                    sb.AppendLine("Would you like these changes to be made for you?")
                    Dim result = MessageBox.Show(sb.ToString, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes)
                    If result = MessageBoxResult.Yes Then
                        .ItemTitle = .ItemTitle.Replace("(", "<").Replace(")", ">")
                        ExitMethod2(DebugMode.Media, "ItemTitle cleaned up")
                        Return False
                    End If
                End If

                ' For sweepers, Intro Start or Intro Middle media ids above zero trigger a
                ' confirmation. Only an explicit No stops the save.
                If .IsSweeper Then
                    If (.Intro.StartMediaId > 0) OrElse (.Intro.MiddleMediaId > 0) Then
                        If MessageBox.Show("Information: you have Media ID's assigned to be triggered at the Intro Start and/or Intro Mid points, but they are currently hidden because the Play As Sweeper option is turned on. " & ControlChars.NewLine & ControlChars.NewLine &
                                           "Are you sure you want to continue and save this item?",
                                           GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then
                            ExitMethod2(DebugMode.Media, "ItemTitle cleaned up")
                            Return False
                        End If
                    End If
                End If

                ' Intro Middle may equal Intro End, but it may not come after it.
                If .Intro.Middle > .Intro.End Then
                    MessageBox.Show("Your Intro Mid cannot be greater than the Intro End", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    ExitMethod2(DebugMode.Media, "Intro Mid>End")
                    Return False
                End If

                Select Case .ContentType

                    ' Stream items need either a selected user stream or a typed URL. A typed URL
                    ' must contain a colon, so a bare host name with no protocol is refused.
                    Case MediaContentTypesEnum.Stream, MediaContentTypesEnum.ScriptStream
                        If ViewModel.IsUserStream Then
                            If ViewModel.SelectedUserStreamInfo Is Nothing Then
                                MessageBox.Show("You must select which user's Stream you want to use for this stream media item.", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                ExitMethod2(DebugMode.Media, "No selected User for stream URL")
                                Return False
                            End If
                        Else
                            Dim streamUrl = ViewModel.StreamURL
                            If String.IsNullOrWhiteSpace(streamUrl) Then
                                MessageBox.Show("You must enter the stream URL for this stream.", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                ExitMethod2(DebugMode.Media, "No stream URL")
                                Return False
                            End If
                            If streamUrl.IndexOf(":", StringComparison.InvariantCulture) < 0 Then
                                MessageBox.Show("You must enter the protocol to use, e.g. https or http", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                ExitMethod2(DebugMode.Media, "No stream protocol")
                                Return False
                            End If
                        End If

                        ' Checks for stream duration
                        If ViewModel.MaxStreamDuration.TotalSeconds < 1 Then
                            MessageBox.Show("You must enter a maximum duration of at least 1 second", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            ExitMethod2(DebugMode.Media, "No max stream duration")
                            Return False
                        End If
                        ' For streams the maximum duration becomes both the total length and the
                        ' playable range. A 3600s maximum gives a MediaLength from zero to 3600s
                        ' before CheckTimings runs.
                        _MediaItem.TotalLength = ViewModel.MaxStreamDuration
                        _MediaItem.MediaLength.SetStartAndEnd(TimeSpan.Zero, ViewModel.MaxStreamDuration)
                        _MediaItem.CheckTimings()

                    Case Else
                        ' Do Nothing

                End Select

                ' Make sure there's at least one value for this
                If .GetFirstAttribute(0, AttributeTypeInfo.AttributesTypeEnum.UseCarts) < 0 Then .SetFirstAttribute(0, AttributeTypeInfo.AttributesTypeEnum.UseCarts, 0)
                ' Wipe the Category (it has moved)
                .IngestCategoryName = Nothing

                ' Both dates must have values before they are compared. Equal start and end dates
                ' are accepted.
                If .StartDateTime.HasValue And .EndDateTime.HasValue Then
                    If .EndDateTime.Value < .StartDateTime.Value Then
                        MessageBox.Show("Your End date cannot be before your Start date", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        ExitMethod2(DebugMode.Media, "EndDate<StartDate")
                        Return False
                    End If
                End If

                ' The delete date is checked against the start date only when a start date exists.
                If .DeleteDateTime.HasValue Then
                    If .StartDateTime.HasValue Then
                        If .DeleteDateTime < .StartDateTime.Value Then
                            MessageBox.Show("Your delete date cannot be before your Start date", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            ExitMethod2(DebugMode.Media, "Delete<Start")
                            Return False
                        End If
                    End If
                    If .DeleteDateTime.HasValue Then
                        ' When EndDateTime has no value, the lifted nullable comparison gives
                        ' Nothing, which If treats as false, so no end-date message is shown.
                        If .DeleteDateTime < .EndDateTime Then
                            MessageBox.Show("Your delete date cannot be before your End date", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            ExitMethod2(DebugMode.Media, "Delete<End")
                            Return False
                        End If
                    End If
                End If

                ' In VB a Nothing string compares equal to "", so the "> """ test passes only for
                ' a non-empty reference. The lookup also receives the item's own MediaId.
                If _MyriadDatabase.DatabaseSettings.Media.ExternalReferencesMustBeUnique Then
                    If .ExternalReference > "" Then
                        'Check the database for items with the same ID.
                        Dim rl = Await _MyriadDatabase.Media.ReadMediaIdsByExternalReferenceAsync(.ExternalReference, .MediaId, False)
                        ' Any returned ids are listed one per tab-indented line, and the save
                        ' stops.
                        If rl IsNot Nothing AndAlso rl.Count > 0 Then
                            MessageBox.Show($"The External Reference '{ .ExternalReference}' is already assigned to Media Item(s):" & ControlChars.NewLine & ControlChars.NewLine &
                                            ControlChars.Tab & String.Join(ControlChars.NewLine & ControlChars.Tab, rl),
                                            GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            ExitMethod2(DebugMode.Media, "Ext Ref in Use")
                            Return False
                        End If
                    End If
                End If

                ' With no bound position, the view model's bound id is zeroed. Otherwise a bound
                ' id must be entered and must differ from the item's own MediaId.
                If .BoundItemPosition = MediaItem.BoundItemPositionEnum.None Then
                    ' Reset these out if necessary
                    ViewModel.BoundItemMediaId = 0
                Else
                    ' Make sure it is entered
                    If .BoundItemMediaId = 0 Then
                        MessageBox.Show("You have not entered the Media ID to bind to this item", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        ExitMethod2(DebugMode.Media, "No Bound Media ID specified")
                        Return False
                    End If
                    ' Make it not match itself
                    If .BoundItemMediaId.Equals(.MediaId) Then
                        MessageBox.Show("You cannot bind a Media item to itself", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        ExitMethod2(DebugMode.Media, "Cannot bind Media item to itself")
                        Return False
                    End If
                End If

                ' Update the Levels
                ViewModel.UpdateLevelsFromPlayGain()

                ' Save it to the media store
                If _IsSaving Then
                    ExitMethod2(DebugMode.Media, "Already saving")
                    Return False
                End If
                ' The flag is claimed and ownership recorded together, so every later exit path
                ' releases it in Finally.
                _IsSaving = True
                ownsSave = True

                ' This stopwatch covers the whole write phase and feeds totalSaveTimeDuration. The
                ' wait cursor stays until the Using block ends.
                Dim sw = Stopwatch.StartNew
                Using w As New WaitCursor

                    ' The earlier check guarantees an artist or description exists here. A blank
                    ' title is filled with NEW_MEDIA_STRING only when descriptions are not being
                    ' shown.
                    If String.IsNullOrWhiteSpace(.ItemTitle) And Not _ShowDescriptions Then
                        .ItemTitle = NEW_MEDIA_STRING
                    End If

                    ' Set the Media path if the item exists, otherwise set the folder.
                    Select Case .ContentType
                        Case MediaContentTypesEnum.Audio
                            ' An audio item with no location gets a filename from GetItemFilename,
                            ' built from its MediaId and format type, before any audio is saved to
                            ' it.
                            If .MediaLocation = "" Then
                                .MediaLocation = _MyriadDatabase.Media.GetItemFilename(.MediaId, .AudioFormat.FormatType)
                            End If
                        Case MediaContentTypesEnum.Script
                            ' Lines are split on LF, and each is trimmed, lower-cased and stripped
                            ' of spaces before comparison. So "Const SCRIPT_VERSION=6" or a CRLF
                            ' line still counts as present. Only when no line matches is the
                            ' version line prepended.
                            If Not UseLegacyCommandFormat Then
                                Const SCRIPT_VERSION_CODE As String = "const SCRIPT_VERSION = 6"
                                ' A Nothing CommandText is treated as empty, which gives one empty
                                ' line, so the version line is added.
                                Dim lines = If(.CommandText, "").Split(vbLf)
                                If lines.FirstOrDefault(Function(s) s.Trim.ToLower.Replace(" ", "") = SCRIPT_VERSION_CODE.ToLower.Replace(" ", "")) Is Nothing Then
                                    .CommandText = SCRIPT_VERSION_CODE & vbLf & .CommandText
                                End If
                            End If
                        Case Else
                            ' Do Nothing
                    End Select

                    ' Audio is written to disk only in SoundFile mode, and only when the audio was
                    ' edited and the editor holds samples. Otherwise the else branch may remove
                    ' the file.
                    If _OpenEditorMode = EditMediaTypeEnum.SoundFile Then
                        If _IsAudioEdited And _AxEditor.Editor.Position.TotalSamples > 0 Then
                            DisplayProgressBar("Saving Item...")
                            Using ww As New WaitCursor

                                Dim sActionText As String
                                Dim swSave = Stopwatch.StartNew

                                ' The editor is stopped before markers are changed or the file is
                                ' written.
                                If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.Stopped Then
                                    _AxEditor.Stop()
                                End If

                                ' Delete ALL Markers
                                For n = _AxEditor.Editor.Markers.Count To 1 Step -1
                                    _AxEditor.Editor.Markers.Num = n
                                    _AxEditor.Editor.Markers.Delete()
                                Next

                                ' refresh the data for Duration, filename and other General info.
                                _AxEditor.Editor.FileInfo.SaveExtraInfoEnabled = False

                                ' Any failure inside the format-specific save is reported here as
                                ' a file error. It clears _IsSaving and returns False before the
                                ' database is touched.
                                Try
                                    Select Case .AudioFormat.FormatType
                                        Case AudioFormat.FormatTypeEnum.Wav
                                            ' Save the file to disk.
                                            sActionText = $"Saving as { .AudioFormat.WavFormatTag.ToString} wav '{ .MediaLocation}'"
                                            Append(sActionText, DebugMode.Media, DebugIndent.None)

                                            ' Setup the file format.
                                            If .AudioFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.Pcm Then
                                                _AxEditor.Editor.FileFormat.SetFormatPCM(.AudioFormat.SampleRate, .AudioFormat.Channels, LanviVia.BitsPerSampleConstants.audPCM16)
                                            Else
                                                Dim tempFilename = GetTempFilename("wav")
                                                MultimediaMethods.CreateAudioFile(tempFilename, .AudioFormat, False)
                                                _AxEditor.Editor.FileFormat.SetFormatLikeSample(tempFilename)
                                                Try
                                                    IO.File.Delete(tempFilename)
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            ' The file is written to MediaLocation, which must
                                            ' already be set, as it is for audio items above.
                                            _AxEditor.Editor.Save(.MediaLocation, False, FormatTypeConstants.audFTWAV)

                                        Case AudioFormat.FormatTypeEnum.Mp2
                                            sActionText = $"Saving as mp2 '{ .MediaLocation}'"
                                            Append(sActionText, DebugMode.Media, DebugIndent.None)

                                            ' MP2 takes rate, bitrate and channels straight from
                                            ' the item's AudioFormat.
                                            _AxEditor.Editor.FileFormat.SetFormatMP2(.AudioFormat.SampleRate, .AudioFormat.BitRate, .AudioFormat.Channels)
                                            _AxEditor.Editor.Save(.MediaLocation, False, FormatTypeConstants.audFTMP2)

                                        Case AudioFormat.FormatTypeEnum.Ogg
                                            ' Save the file to disk.
                                            sActionText = $"Saving as Ogg '{ .MediaLocation}'"
                                            Append(sActionText, DebugMode.Media, DebugIndent.None)

                                            ' Ogg Vorbis uses the item's rate, channels and
                                            ' bitrate, with the remaining arguments passed as
                                            ' fixed values.
                                            _AxEditor.Editor.FileFormat.SetFormatOggVorbis(.AudioFormat.SampleRate, .AudioFormat.Channels, .AudioFormat.BitRate, 0, 0, -1)
                                            _AxEditor.Editor.Save(.MediaLocation, False, FormatTypeConstants.audFTOggVorbis)

                                        Case AudioFormat.FormatTypeEnum.Opus
                                            ' Opus is a two-step save done only when a temporary
                                            ' wav path exists. The editor writes 16-bit PCM to
                                            ' that file, then CopyAudioFileNAudio converts it to
                                            ' Opus at 48 kHz using the item's channels and
                                            ' bitrate. With no temporary path, nothing is written
                                            ' for Opus.
                                            If _TemporaryWavFile > "" Then

                                                ' Copy the file into wav first, 
                                                sActionText = $"Saving as temporary wav '{_TemporaryWavFile}'"
                                                Append(sActionText, DebugMode.Media, DebugIndent.None)

                                                _AxEditor.Editor.FileFormat.SetFormatPCM(.AudioFormat.SampleRate, .AudioFormat.Channels, LanviVia.BitsPerSampleConstants.audPCM16)
                                                _AxEditor.Editor.Save(_TemporaryWavFile, False, FormatTypeConstants.audFTWAV)

                                                ' then compress it to Opus
                                                DisplayProgressBar("Compressing to Opus...")
                                                ' The inner catch rethrows, so a conversion failure
                                                ' reaches the outer save catch. The Finally block
                                                ' still drops the converter reference and hides the
                                                ' progress bar.
                                                Try
                                                    Try
                                                        _CopyAudioFile = New CopyAudioFileNAudio
                                                        Dim ps = New CopyAudioFileParams With {
                                                            .DestinationFormat = New AudioFormat(AudioFormat.FormatTypeEnum.Opus, AudioFormat.SamplerateEnum.SR_48KHZ, _MediaItem.AudioFormat.Channels, _MediaItem.AudioFormat.BitRate)
                                                        }

                                                        _CopyAudioFile.CopyAudioFile(_TemporaryWavFile, .MediaLocation, ps, False)

                                                    Catch ex As Exception
                                                        ' Something went wrong...
                                                        Throw
                                                    End Try
                                                Finally
                                                    _CopyAudioFile = Nothing
                                                    HideProgressBar()
                                                End Try

                                            End If

                                        Case AudioFormat.FormatTypeEnum.Mp3
                                            ' Save the file to disk.
                                            sActionText = $"Saving as mp3 '{ .MediaLocation}'"
                                            Append(sActionText, DebugMode.Media, DebugIndent.None)

                                            ' The MP3 encoder settings come from the item's
                                            ' bitrate, channels and sample rate and are handed to
                                            ' the editor before the save.
                                            Dim LameEnc As New AudioEditor2LameEncClass

                                            LameEnc.Bitrate = .AudioFormat.BitRate
                                            LameEnc.Channels = .AudioFormat.Channels
                                            LameEnc.Frequency = .AudioFormat.SampleRate

                                            _AxEditor.Editor.FileFormat.SetFormatMP3Ex(LameEnc)
                                            _AxEditor.Editor.Save(.MediaLocation, False, FormatTypeConstants.audFTMp3)

                                    End Select

                                    ' This is logged only after the format branch finished without
                                    ' throwing, including a formats that wrote nothing.
                                    sActionText = "Save complete."
                                    Append(sActionText, DebugMode.Media, DebugIndent.None)
                                Catch ex As Exception
                                    ReportError("saving the Media to the file (this could be if the file is in use somewhere)", ex, False)
                                    AppendException2(ex)
                                    MetricsWatcher.TrackException(ex, "Saving media to file", properties, measurements)
                                    _IsSaving = False
                                    ExitMethod2(DebugMode.Media, "Exception during save")
                                    Return False
                                End Try

                                ' The intro, intro middle and extro markers are always inserted,
                                ' and the hook marker only when the hook has a length. All are
                                ' placed at 0.0 and named by the invariant string of their timing
                                ' point; UpdateMarkers is called at the end of this block.
                                _AxEditor.Editor.Markers.Insert(0, 0.0#, "Intro", ToInvariantString(MediaItemTimingPointsEnum.IntroEnd))
                                _AxEditor.Editor.Markers.Insert(0, 0.0#, "IntroMid", ToInvariantString(MediaItemTimingPointsEnum.IntroMiddle))
                                _AxEditor.Editor.Markers.Insert(0, 0.0#, "Extro", ToInvariantString(MediaItemTimingPointsEnum.ExtroEnd))
                                If .Hook.HasLength Then
                                    _AxEditor.Editor.Markers.Insert(0, 0.0#, "Hook", ToInvariantString(MediaItemTimingPointsEnum.HookEnd))
                                End If

                                ' The restart separates audio-write time from waveform-scan time
                                ' in the metrics.
                                measurements.Add("timeToSaveAudio", swSave.ElapsedMilliseconds)
                                swSave.Restart()

                                ' The waveform is rescanned only when peak files are enabled for
                                ' the database.
                                If _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled Then
                                    Await ScanWaveformAsync(True)
                                    measurements.Add("timeToScanWaveform", swSave.ElapsedMilliseconds)
                                End If

                                ' Levels are scanned here only when media is not permanently
                                ' processed during import. The result is rounded to one decimal
                                ' place and stored on the item, with a Levels object created first
                                ' if needed, and the play gain indicators are refreshed.
                                If Not _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then

                                    DisplayProgressBar("Scanning...")

                                    Dim sp As New ScanFileForLevels
                                    ' The threshold is 0.5 converted from a percentage scale to
                                    ' decibels, and progress is reported through the first
                                    ' registered progress action, if any.
                                    Dim err = sp.ScanFile(_MediaItem.MediaLocation, MultimediaApi.ConvertPercentageToDecibels(scale:=0.5), Progress.Actions?.FirstOrDefault, Nothing)

                                    If err?.Result = False Then
                                    Else
                                        If sp.Levels IsNot Nothing Then
                                            If _MediaItem.Levels Is Nothing Then _MediaItem.Levels = New MediaItemLevels
                                            _MediaItem.Levels.LevelsSummary = sp.Levels.RoundValuesToDecimalPlaces(1)
                                            _ViewModel.UpdatePlayGainIndicators()
                                        End If
                                    End If
                                    HideProgressBar()

                                End If

                                UpdateMarkers()

                            End Using
                        Else
                            ' Remove the file when there is no audio.
                            If _AxEditor.Editor.Position.TotalSamples = 0 AndAlso GetFileLength(.MediaLocation) >= 0 Then
                                Try
                                    IO.File.Delete(.MediaLocation)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    End If

                    ' make sure the lower level items are okay
                    .TotalLength = Max(.TotalLength, TimeSpan.Zero)
                    ' The ranges are bounded from the outside in: MediaLength within zero and
                    ' TotalLength, Intro within MediaLength, Intro Middle within zero and Intro
                    ' End, and Extro from Intro End to MediaLength End. Each bound uses the value
                    ' set just before it, so these lines must stay in this order.
                    .MediaLength.Start = ToRange(.MediaLength.Start, TimeSpan.Zero, .TotalLength)
                    .MediaLength.End = ToRange(.MediaLength.End, .MediaLength.Start, .TotalLength)
                    .Intro.Start = ToRange(.Intro.Start, .MediaLength.Start, .MediaLength.End)
                    .Intro.End = ToRange(.Intro.End, .Intro.Start, .MediaLength.End)
                    .Intro.Middle = ToRange(.Intro.Middle, TimeSpan.Zero, .Intro.End)
                    ' The extro end is forced to the media end, and only its start is bounded.
                    .Extro.SetStartAndEnd(ToRange(.Extro.Start, .Intro.End, .MediaLength.End), .MediaLength.End)

                    ' Workaround for FM broadcasting and SmxVersion 6
                    Dim previousPlayPose = TimeSpan.FromSeconds(-1)
                    Dim wasPlaying As Boolean = False
                    ' Check if playing and Smx6, set previousPosition and close
                    If _OpenEditorMode = EditMediaTypeEnum.EditDateTimeMeta AndAlso AudioPlayer.SMXVersion = AudioPlayer.SmxVersionEnum.Version6 Then
                        wasPlaying = _Player.State.IsPlaying
                        If _Player.State.Status <> MyriadMediaEngineCore6.MediaPlayerState.StatusEnum.Closed Then
                            previousPlayPose = _Player.State.PlayedTimeActual
                            Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
                        End If
                    End If

                    ' The write both saves to the server and raises a write event.
                    Const SaveFlags = MyriadMedia.WriteMediaItemFlags.SaveToServer Or MyriadMedia.WriteMediaItemFlags.WriteEvent

                    ' Save the item
                    Dim result As Boolean = _MyriadDatabase.Media.WriteItem(_MediaItem, MediaItemAdditionalInfoEnum.All, SaveFlags)

                    ' The player is re-cued even if WriteItem failed, because the result is
                    ' checked only afterwards. The cued item is the DeepCopy result, with its
                    ' MediaLength opened to the full length so the recorded position can be
                    ' sought, and playback resumes only if it was playing.
                    If _OpenEditorMode = EditMediaTypeEnum.EditDateTimeMeta AndAlso previousPlayPose >= TimeSpan.Zero Then
                        Dim item = _MediaItem.DeepCopy()
                        ' Setup for Cued Play, from now.
                        item.MediaLength.Start = TimeSpan.Zero
                        item.MediaLength.End = item.TotalLength
                        If Await _Player.CueItemAsync(item, Nothing) Then
                            Await _Player.SeekActualPositionAsync(previousPlayPose, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Internal)
                            If wasPlaying Then
                                Await _Player.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
                            End If
                        End If
                    End If

                    ' A failed database write clears _IsSaving, reports the item, and returns
                    ' False without writing advert lines.
                    If result = False Then
                        _IsSaving = False
                        ReportError("saving the media Item " & _MediaItem.ToString, "", True)
                        ExitMethod2(DebugMode.Media, "Failed to save")
                        Return False
                    End If

                    ' Write out the Adverts
                    Dim lines As New List(Of AdvertLine)
                    ' Only adverts contribute lines, collected from every station row. Any other
                    ' type writes an empty list for the item.
                    If Me.MediaItem.ItemType = MediaItemTypes.Advert Then
                        For Each det In ViewModel.MediaItemPerStationDetails
                            lines.AddRange(det.AdvertLines.ToList)
                        Next
                    End If
                    ' Advert lines are written after the item itself, so they are stored against
                    ' the item that was just saved.
                    Await _MyriadDatabase.AdvertsStorage.WriteAdvertLinesAsync(_MediaItem, lines, False)

                    sw.Stop()
                    ' This total covers everything from the guard through the advert write.
                    measurements.Add("totalSaveTimeDuration", sw.ElapsedMilliseconds)
                End Using

            End With

            ' Success is tracked with the edit properties and any timings, then logged to history
            ' with eRecordHasValues.
            MetricsWatcher.TrackEvent("SaveMediaItem", properties, measurements)
            _MyriadDatabase.Media.LogActionToHistory(MediaWallEventIdsEnum.SetMediaItem, _MediaItem.MediaId, "", "", DirectoryEventStatusEnum.eRecordHasValues)

            ' Edits are cleared only here, so any failed path leaves the window still marked as
            ' edited.
            ClearEdits()
            ExitMethod2(DebugMode.Media, "Success")
            Return True

        Catch ex As Exception
            ' This catches failures outside the file-save block, such as database, player or
            ' advert errors, and tracks them under SaveMediaItem.
            ReportError("saving the Media Item", ex, False)
            AppendException2(ex)
            MetricsWatcher.TrackException(ex, "SaveMediaItem", properties, measurements)
            ExitMethod2(DebugMode.Media, "Exception during save")
            Return False
        Finally
            ' The flag is released only when this call claimed it.
            If ownsSave Then _IsSaving = False
        End Try

    End Function

#End Region

End Class
