' Builds a multitrack audio session from a radio log and hands it to an export provider, which
' writes the output file; a cue sheet can be written beside it. CreateSession runs the steps in a
' fixed order: read station and database settings, turn each usable log item into a track, compute
' each track's start time and automatic volume points, lay out the items, check audio formats and
' an optional length cap, copy points onto items, then call the provider. The log, database,
' volume levels and fade timings stored during setup are read by every later step, so none of
' those steps works before CreateSession has set them. UpdateSegueItemTimings gives each track its
' start, and AddTrackToLayout then places the track's items end to end from that start while
' collecting now-playing entries for the cue sheet.
Imports System.ComponentModel
Imports System.Text
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MultiTrackExport
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Only stores the title and target path; nothing is read or checked until CreateSession is
    ''' called.
    ''' </summary>
    Public Sub New(sessionTitle As String, outputFile As String)
        Me._Title = sessionTitle
        Me._OutputFile = outputFile
    End Sub

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Callers pass the property name as a literal string, so renaming a property also means
    ''' updating the string passed here.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Tracks in session order. CreateAudioLayout replaces this with an empty list and
    ''' AddTrackToLayout appends to it one track at a time. The duration check, FinaliseAudioLayout,
    ''' the provider and the metrics read it afterwards.
    ''' </summary>
    Private _SessionTracks As List(Of MultiTrackTrack)
    ''' <summary>
    ''' Cue-sheet entries gathered by AddTrackToLayout. They are replaced with an empty list at each
    ''' CreateAudioLayout and read only when the cue file is written.
    ''' </summary>
    Private _NowPlaying As List(Of MediaNowPlayingItem)
    Private _OutputFile As String
    Private _Title As String
    ''' <summary>
    ''' Set by CreateSession and reset to Nothing when it fails; the volume and timing steps read
    ''' the same settings through _MyriadDatabaseBase instead.
    ''' </summary>
    Private _DbSettings As DatabaseSettings
    Private _Progress As Common6.ProgressClass
    Private _Log As MyriadLog
    Private _baseHour As Date
    Private _Provider As IMultiTrackExportProvider

    ''' <summary>
    ''' Returns the same list object as _SessionTracks, so callers see tracks as they are appended.
    ''' </summary>
    Private ReadOnly Property SegueItems As List(Of MultiTrackTrack)
        Get
            Return _SessionTracks
        End Get
    End Property

    ''' <summary>
    ''' Pairs a volume point with its index in the track's list, so
    ''' NudgeVolumePointsWithSamePosition can order points that share a time by where they were
    ''' first listed.
    ''' </summary>
    Private Class VPIndex
        Public Property Index As Integer
        Public Property VP As MediaVolumePoint
    End Class

    ''' <summary>
    ''' Indicates the session contains edits that need to be saved.
    ''' </summary>
    Public Property HasEdits As Boolean
        Get
            Return _HasEdits
        End Get
        Set(value As Boolean)
            ' PropertyChanged is raised only on a real change, so assigning the same value again
            ' does not notify listeners.
            If _HasEdits.Equals(value) = False Then
                _HasEdits = value
                NotifyPropertyChanged("HasEdits")
            End If
        End Set
    End Property

    Public Property IsDeletable As Boolean
        Get
            Return _IsDeletable
        End Get
        Set(value As Boolean)
            If Not _IsDeletable.Equals(value) Then
                _IsDeletable = value
                NotifyPropertyChanged("IsDeletable")
            End If
        End Set
    End Property

    Public Property Status As StatusEnum
        Get
            Return _Status
        End Get
        Private Set(value As StatusEnum)
            ' On change, StatusChanged is raised first, then PropertyChanged for Status and for
            ' IsRunning, because IsRunning is computed from Status.
            If Not _Status.Equals(value) Then
                _Status = value
                RaiseEvent StatusChanged(Me, _Status)
                NotifyPropertyChanged("Status")
                NotifyPropertyChanged("IsRunning")
            End If
        End Set
    End Property

    Public Event StatusChanged(sender As Object, newStatus As StatusEnum)
    Public ReadOnly Property IsRunning As Boolean
        Get
            ' True for Playing and Recording, false for Stopped; Or evaluates both comparisons.
            Return _Status = StatusEnum.Playing Or _Status = StatusEnum.Recording
        End Get
    End Property

    Public ReadOnly Property DatabaseSettings As DatabaseSettings
        Get
            Return _DbSettings
        End Get
    End Property

    ''' <summary>
    ''' Runs the whole export in one call. maxDuration, when given, caps the summed AudioDuration of
    ''' all tracks. Any failure is logged and rethrown unchanged, except a failure while writing the
    ''' cue file, which is ignored.
    ''' </summary>
    Public Sub CreateSession(logItems As LogItems, myriadLog As MyriadLog, baseHour As Date, progress As Common6.ProgressClass, provider As IMultiTrackExportProvider, maxDuration As TimeSpan?)

        EnterMethod2()
        Dim sWatch As Stopwatch = Stopwatch.StartNew
        Try

            ' All argument checks run before any field is assigned, so a rejected call leaves the
            ' object's state untouched.
            If IsNothing(logItems) OrElse Not logItems.Any Then
                Throw New ArgumentException(My.Resources.DatabaseResources.ThereAreNoLogItemsToExportText)
            End If

            ' Through the null-conditional chain, a missing log, a log without a database and a
            ' database without settings all end in the same ArgumentException.
            If IsNothing(myriadLog?.MyriadDatabase?.DatabaseSettings) Then
                Throw New ArgumentException(My.Resources.DatabaseResources.ThereNoLogOrDatabaseText)
            End If

            If IsNothing(provider) Then
                Throw New ArgumentException(My.Resources.DatabaseResources.CannotExportMultitrackSessionWithoutProviderText)
            End If

            _Log = myriadLog
            _MyriadDatabaseBase = _Log.MyriadDatabase
            _DbSettings = myriadLog.MyriadDatabase.DatabaseSettings
            _Progress = progress
            _baseHour = baseHour
            _Provider = provider
            ' The provider receives this exporter, the title and the progress reporter before any
            ' layout work starts.
            _Provider.Exporter = Me
            _Provider.SessionTitle = _Title
            _Provider.Progress = progress
            ' ReadSettings must come before CreateAudioLayout, because the layout reads
            ' _applyFading, _SessionVolume and the fade timings it fills.
            ReadSettings()

            CreateAudioLayout(logItems)
            ' Runs on the finished layout, so every item of every kept track goes through the
            ' provider's check; a provider that throws stops the export before the duration check.
            ValidateAudioFormats()
            If maxDuration.HasValue Then
                ' Ticks are summed and then turned back into a TimeSpan. Tracks of 3 and 4 minutes
                ' against a 6 minute cap throw; against a 7 minute cap they pass, because only a
                ' strictly greater total fails.
                If TimeSpan.FromTicks((From track In _SessionTracks Select track.AudioDuration.Ticks).Sum) > maxDuration.Value Then
                    Throw New Exception(String.Format(My.Resources.DatabaseResources.AudioItemsInThisMultitrackSessionExceedSpecifiedMaximumDurationOfValueText, maxDuration.Value))
                End If
            End If
            ' Volume points are copied onto items only after the cap check, and CreateOutputFile
            ' then receives the finished track list.
            FinaliseAudioLayout()
            _Provider.CreateOutputFile(_OutputFile, _SessionTracks)

            '------------------------------------------------------------------------------------------------------------------------------
            ' Create cue file if settings dictate and now playing table is built
            '------------------------------------------------------------------------------------------------------------------------------
            Try
                ' The cue file takes the output path with its extension changed to .cue, and the
                ' audio extension without its dot is passed as the file type. Errors in this block
                ' are swallowed, so the audio export still counts as done.
                If Not IsNothing(_NowPlaying) AndAlso _NowPlaying.Count > 0 Then
                    If myriadLog.MyriadDatabase.DatabaseSettings.Media.ExportCueSheetInformation Then
                        MyriadMedia.WriteNowPlayingToCueFile(System.IO.Path.ChangeExtension(_OutputFile, "cue"), myriadLog.MyriadDatabase.DatabaseSettings.Media.ExportCueSheetFileFormat, System.IO.Path.GetExtension(_OutputFile).Replace(".", ""), _Title, "", _NowPlaying)
                    End If
                End If
            Catch ex As Exception
            End Try
            '------------------------------------------------------------------------------------------------------------------------------

            sWatch.Stop()

            ' Both sums are in milliseconds: the first is the audio the tracks hold, the second is
            ' the log items' effective main lengths. The stopwatch stops after the cue step, so
            ' the time taken includes it.
            Dim totalDurationOfAudio As Double = (From t In _SessionTracks Select t.AudioDuration.TotalMilliseconds).Sum
            Dim hourDuration As Double = (From t In _SessionTracks Select t.LogItem.EffectiveMainLength.TotalMilliseconds).Sum

            Dim metrics As New Dictionary(Of String, String) From {
            {"exportProvider", TypeName(provider)}
            }

            Dim metrics2 As New Dictionary(Of String, Double) From {
                {"totalDurationOfAudio", totalDurationOfAudio},
                {"hourDuration", hourDuration},
                {"numberItems", _SessionTracks.Count}
                }
            metrics2.Add("timeTakenDuration", sWatch.ElapsedMilliseconds)

            _MetricsWatcher.TrackEvent("MultiTrackFileExported", metrics, metrics2)

        Catch ex As Exception
            ' Only the settings and progress references are dropped; the provider, log and any
            ' partly built track lists stay as they were.
            _DbSettings = Nothing
            _Progress = Nothing
            AppendException2(ex)
            Throw
        Finally
            ExitMethod2()
        End Try

    End Sub

    ''' <summary>
    ''' Failures are logged and not rethrown. The catch sets volume to 1 and sample rate to 44100.
    ''' Values read before the failure stay as read, and later ones keep their field defaults.
    ''' </summary>
    Private Sub ReadSettings()

        EnterMethod2()
        Try
            _sessionFrequency = _DbSettings.Media.PrimaryAudioFormat.SampleRate
            Append("New Media sample rate:" & _sessionFrequency)
            Append("Reading item colours")
            Dim stationSettings As StationSettings = _Log.StationSettings
            With stationSettings
                ' Only these eight item types get a colour from the station; any other type falls
                ' back to DEFAULT_TRACK_COLOUR through TrackColour.
                _TrackColours(MyriadItemTypes.Song) = .GetMyriadItemTypeBackColor(MyriadItemTypes.Song)
                _TrackColours(MyriadItemTypes.Bed) = .GetMyriadItemTypeBackColor(MyriadItemTypes.Bed)
                _TrackColours(MyriadItemTypes.Link) = .GetMyriadItemTypeBackColor(MyriadItemTypes.Link)
                _TrackColours(MyriadItemTypes.VoiceLink) = .GetMyriadItemTypeBackColor(MyriadItemTypes.VoiceLink)
                _TrackColours(MyriadItemTypes.Advert) = .GetMyriadItemTypeBackColor(MyriadItemTypes.Advert)
                _TrackColours(MyriadItemTypes.AutoHook) = .GetMyriadItemTypeBackColor(MyriadItemTypes.AutoHook)
                _TrackColours(MyriadItemTypes.NewsSegment) = .GetMyriadItemTypeBackColor(MyriadItemTypes.NewsSegment)
                _TrackColours(MyriadItemTypes.NewsCountdown) = .GetMyriadItemTypeBackColor(MyriadItemTypes.NewsCountdown)
            End With
            stationSettings = Nothing

            'Audio settings
            Append("Reading audio settings")

            With _DbSettings.PlayerVolumes
                ' General and ducked volumes arrive as percentages and are stored as fractions (80
                ' becomes 0.8), while the fade-fire value stays a percentage.
                _SessionVolume = CSng(.GetGeneralVolumeAsPercent / 100)
                _FadeFirePercent = CSng(.GetFadeFireVolumeAsPercent)
                _duckedVolume = CSng(.GetDuckedVolumeAsPercent / 100)
            End With
            _NormalFadeDuration = _Log.StationSettings.AutoTrim.AudioNormalFadeDuration
            ' With a 4 s normal fade and fade-fire at 65, the fade starts 4 × (100 − 65) / 100 =
            ' 1.4 s before the extro point.
            _FadeStartFromExtro = TimeSpan.FromSeconds(_NormalFadeDuration.TotalSeconds * ((100 - _FadeFirePercent) / 100))
            ' Any rule except NoFades lets CreateAudioLayout call AddFadeOut, which then filters
            ' again by rule and item type.
            _applyFading = _Log.StationSettings.AutoTrim.AutoTrimRules <> StationSettings.AutoTrimRulesEnum.NoFades
        Catch ex As Exception
            _SessionVolume = 1
            _sessionFrequency = 44100
            AppendException2(ex)
        Finally
            ExitMethod2()
        End Try

    End Sub

    ''' <summary>
    ''' Has no catch, so a provider's validation error propagates straight to CreateSession.
    ''' </summary>
    Private Sub ValidateAudioFormats()

        EnterMethod2()
        Try

            For Each track In _SessionTracks
                For Each item In track.Items
                    _Provider.ValidateAudioFormat(item)
                Next
            Next

        Finally
            ExitMethod2()
        End Try

    End Sub

    ''' <summary>
    ''' Works in two passes: first one track per usable log item, then timings, layout, fades and
    ''' point clean-up in session order. Any error is rethrown as a new Exception carrying the title
    ''' of the item being laid out (Nothing during the first pass) and the original message.
    ''' Progress always ends at 100.
    ''' </summary>
    Private Sub CreateAudioLayout(LogItems As LogItems)

        EnterMethod2()
        Dim titlePrefix As String = Nothing
        _SessionTracks = New List(Of MultiTrackTrack)
        _NowPlaying = New List(Of MediaNowPlayingItem)
        Try
            If _Progress IsNot Nothing Then
                _Progress.CurrentActionProgress = 0
                _Progress.CurrentActionCaption = My.Resources.DatabaseResources.ReadingLogEllipsisText
            End If

            ' Keeps Good items that are auto hooks, or whose media item is valid at the item's
            ' estimated UTC start. Auto hooks skip the media check because their branch takes
            ' media from the populated hook list.
            Dim q = From li As LogItem In LogItems
                    Where li.ItemStatus = LogItemStatusEnum.Good AndAlso (li.ItemType = MyriadItemTypes.AutoHook OrElse (Not IsNothing(li.MediaItem) AndAlso li.MediaItem.IsValidForDateTime(li.EstimatedStartDateTimeUtc)))

            ' An empty result after filtering gets the same error as an empty log.
            If q Is Nothing OrElse Not q.Any Then
                Throw New ArgumentException(My.Resources.DatabaseResources.ThereAreNoItemsInLogWhichCanBeAddedToThisMultitrackSessionFileText)
            End If

            ' A local list; tracks reach _SessionTracks only through AddTrackToLayout in the
            ' second pass.
            Dim sessionTracks As New List(Of MultiTrackTrack)
            For Each li As LogItem In q

                Dim newTrack As MultiTrackTrack = Nothing

                Select Case li.ItemType

                    Case MyriadItemTypes.AutoHook
                        ' If populating fails or yields no list, no track is made and the hook is
                        ' dropped.
                        If _Log.PopulateAutoHookLogItem(li, True) AndAlso Not IsNothing(li.MediaList) Then
                            newTrack = New MultiTrackTrack(True, False) With {.LogItem = li, .Title = "Auto Hook"}
                            For Each mli As MediaListItem In li.MediaList.Items
                                ' A Blank entry stores its ExtroLength as ExtroOffset.
                                ' AddTrackToLayout subtracts that from the running start, so the
                                ' following entry overlaps it by that amount.
                                If mli.ListItemType = MediaListItem.ListItemTypeEnum.Blank Then
                                    newTrack.Items.Add(New MultitrackItem With {.MediaItem = mli.MediaItem, .ExtroOffset = mli.ExtroLength})
                                Else
                                    newTrack.Items.Add(New MultitrackItem With {.MediaItem = mli.MediaItem})
                                End If
                            Next
                        End If

                    Case Else
                        ' Content types not listed here leave newTrack as Nothing, so the log item
                        ' is dropped without an error; audio whose content is missing is dropped
                        ' the same way.
                        Select Case li.MediaItem.ContentType

                            Case MediaContentTypesEnum.Audio, MediaContentTypesEnum.Bed
                                li.MediaItem.CheckContentExists()
                                If li.MediaItem.ContentExists = ContentExistsEnum.Exists Then
                                    newTrack = New MultiTrackTrack(False, False) With {.Title = li.ItemTitle}
                                    newTrack.Items.Add(New MultitrackItem With {.MediaItem = li.MediaItem})
                                End If

                            Case MediaContentTypesEnum.Playlist
                                ' A playlist is kept only when a list comes back; a resolved
                                ' single item without a list drops the log item.
                                Dim res = MediaEngCoreShared.ResolveActualMediaToPlay(li.MediaItem, _Log.StationId, _Log.AttributesStationId, li.EstimatedStartDateTimeUtc, li.Reference)
                                If Not IsNothing(res.ItemsList) Then
                                    li.MediaItem = res.ItemToPlay
                                    newTrack = New MultiTrackTrack(False, True) With {.Title = li.ItemTitle}
                                    newTrack.Items.AddRange((From mli In res.ItemsList.Items Select New MultitrackItem With {.MediaItem = mli.MediaItem}))
                                End If

                            ' The three list types below are handled the same way. The item is
                            ' dropped only when neither a single item nor a list was resolved. The
                            ' second constructor argument is True when a list came back, and
                            ' IsMediaList then picks between the list's items and the single item.
                            Case MediaContentTypesEnum.UndefinedMediaList
                                Dim res = MediaEngCoreShared.ResolveActualMediaToPlay(li.MediaItem, _Log.StationId, _Log.AttributesStationId, li.EstimatedStartDateTimeUtc, li.Reference)
                                If IsNothing(res.ItemToPlay) AndAlso IsNothing(res.ItemsList) Then
                                    Exit Select
                                End If
                                ' The log item's media is overwritten with the resolved item, so
                                ' later steps such as AddFadeOut and the cue entry see it instead
                                ' of the list.
                                li.MediaItem = res.ItemToPlay
                                newTrack = New MultiTrackTrack(False, Not IsNothing(res.ItemsList)) With {.Title = li.ItemTitle}
                                If newTrack.IsMediaList Then
                                    newTrack.Items.AddRange((From mli In res.ItemsList.Items Select New MultitrackItem With {.MediaItem = mli.MediaItem}))
                                Else
                                    newTrack.Items.Add(New MultitrackItem With {.MediaItem = res.ItemToPlay})
                                End If

                            Case MediaContentTypesEnum.MixesList
                                Dim res = MediaEngCoreShared.ResolveActualMediaToPlay(li.MediaItem, _Log.StationId, _Log.AttributesStationId, li.EstimatedStartDateTimeUtc, li.Reference)
                                If IsNothing(res.ItemToPlay) AndAlso IsNothing(res.ItemsList) Then
                                    Exit Select
                                End If
                                li.MediaItem = res.ItemToPlay
                                newTrack = New MultiTrackTrack(False, Not IsNothing(res.ItemsList)) With {.Title = li.ItemTitle}
                                If newTrack.IsMediaList Then
                                    newTrack.Items.AddRange((From mli In res.ItemsList.Items Select New MultitrackItem With {.MediaItem = mli.MediaItem}))
                                Else
                                    newTrack.Items.Add(New MultitrackItem With {.MediaItem = res.ItemToPlay})
                                End If

                            Case MediaContentTypesEnum.StopList
                                Dim res = MediaEngCoreShared.ResolveActualMediaToPlay(li.MediaItem, _Log.StationId, _Log.AttributesStationId, li.EstimatedStartDateTimeUtc, li.Reference)
                                If IsNothing(res.ItemToPlay) AndAlso IsNothing(res.ItemsList) Then
                                    Exit Select
                                End If
                                li.MediaItem = res.ItemToPlay
                                newTrack = New MultiTrackTrack(False, Not IsNothing(res.ItemsList)) With {.Title = li.ItemTitle}
                                If newTrack.IsMediaList Then
                                    newTrack.Items.AddRange((From mli In res.ItemsList.Items Select New MultitrackItem With {.MediaItem = mli.MediaItem}))
                                Else
                                    newTrack.Items.Add(New MultitrackItem With {.MediaItem = res.ItemToPlay})
                                End If

                        End Select

                End Select

                ' Every kept track takes EffectiveMainLength as its EffectiveExtro and the log
                ' item's VolumePoints as its starting volume points.
                If Not IsNothing(newTrack) Then
                    newTrack.LogItem = li
                    newTrack.EffectiveExtro = li.EffectiveMainLength
                    newTrack.VolumeInstructionPoints = li.VolumePoints
                    sessionTracks.Add(newTrack)
                End If

            Next

            ' All start times and automatic points are set before layout, because AddTrackToLayout
            ' reads StartTimeInSegue and shifts those points.
            UpdateSegueItemTimings(sessionTracks)

            ' tr is 1-based because it becomes the cue track number; the list index is tr − 1.
            For tr As Integer = 1 To sessionTracks.Count

                With sessionTracks(tr - 1)
                    titlePrefix = .LogItem.ItemTitle
                    AddTrackToLayout(tr, sessionTracks(tr - 1))
                    If Not IsNothing(_Progress) Then
                        ' For example, track 3 of 12 sets progress to 3 / 12 × 100 = 25.
                        _Progress.CurrentActionProgress = tr / sessionTracks.Count * 100
                    End If

                    If _applyFading Then
                        AddFadeOut(sessionTracks(tr - 1))
                    End If

                    ' Receives the whole list on every pass, so earlier tracks are nudged again
                    ' each time; tracks with two or fewer points are never touched.
                    NudgeVolumePointsWithSamePosition(sessionTracks)

                    ' Sorting after the nudge gives tracks whose points shared a time a stable
                    ' order.
                    .VolumeInstructionPoints = .VolumeInstructionPoints.OrderBy(Function(v) v.Position).ToList
                End With

            Next

        Catch ex As Exception
            AppendException2(ex)
            Throw New Exception(String.Format(My.Resources.DatabaseResources.ErrorExportingMediaItemValueErrorText, titlePrefix, ex.Message))
        Finally
            If Not IsNothing(_Progress) Then _Progress.CurrentActionProgress = 100
            ExitMethod2()
        End Try

    End Sub

    ''' <summary>
    ''' Rule gate: AlwaysFade and AutoAndForceFade continue only for media whose Ending is Fade or
    ''' FadeAndExtro, AlwaysFadeAll continues for all, and AutoFadeOnly never adds a fade. Any rule
    ''' not named here continues.
    ''' </summary>
    Private Sub AddFadeOut(track As MultiTrackTrack)

        Select Case _Log.StationSettings.AutoTrim.AutoTrimRules
            Case StationSettings.AutoTrimRulesEnum.AlwaysFade
                If Not (track.LogItem.MediaItem.Ending = MediaEndingEnum.Fade Or track.LogItem.MediaItem.Ending = MediaEndingEnum.FadeAndExtro) Then
                    Exit Sub
                End If
            Case StationSettings.AutoTrimRulesEnum.AutoAndForceFade
                If Not (track.LogItem.MediaItem.Ending = MediaEndingEnum.Fade Or track.LogItem.MediaItem.Ending = MediaEndingEnum.FadeAndExtro) Then
                    Exit Sub
                End If
            Case StationSettings.AutoTrimRulesEnum.AlwaysFadeAll 'Do nothing all items have a fade
            Case StationSettings.AutoTrimRulesEnum.AutoFadeOnly
                Exit Sub
        End Select

        ' Auto hooks, items that already fade out, adverts, links and news types never get an
        ' added fade.
        If track.LogItem.ItemType = MyriadItemTypes.AutoHook Then Exit Sub
        If track.LogItem.HasFadeOut Then Exit Sub 'If the item already has a fade then no need to add one
        If track.LogItem.ItemType = MyriadItemTypes.Advert Then Exit Sub
        If track.LogItem.ItemType = MyriadItemTypes.Link Then Exit Sub
        If track.LogItem.ItemType = MyriadItemTypes.NewsCountdown Then Exit Sub
        If track.LogItem.ItemType = MyriadItemTypes.NewsSegment Then Exit Sub
        If track.LogItem.ItemType = MyriadItemTypes.NewsItem Then Exit Sub

        If Not track.VolumeInstructionPoints.Where(Function(vp) vp.IsAutoGenerated = False AndAlso vp.Position >= track.LogItem.MediaItem.Extro.Start - _FadeStartFromExtro).ToList.Any Then 'Item does not have a fade out

            Dim mi As MediaItem = track.LogItem.MediaItem
            ' With an extro start of 25 s, a media start of 1 s, a fade start of 1.4 s and session
            ' volume 1, FadeStart lands at 22.6 s at 100 and FadeEnd at 26.6 s at 0.
            track.VolumeInstructionPoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.FadeStart, mi.Extro.Start - mi.MediaLength.Start - _FadeStartFromExtro, _SessionVolume * 100, MediaVolumePoint.PointTypeEnum.Fade, True))
            Dim pt As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.FadeEnd, mi.Extro.Start - mi.MediaLength.Start - _FadeStartFromExtro + _NormalFadeDuration, 0, MediaVolumePoint.PointTypeEnum.PostFade, True)
            track.VolumeInstructionPoints.Add(pt)
            ' An existing MediaEnd point takes the fade's end volume of 0, so the level stays
            ' silent after the fade.
            Dim normalPoint = track.VolumeInstructionPoints.Where(Function(v As MediaVolumePoint) v.Reference = MediaVolumePoint.ReferenceEnum.MediaEnd).FirstOrDefault
            If Not IsNothing(normalPoint) Then
                normalPoint.Volume = pt.Volume
            End If

            ' The fade would end past the media end, so its end point is moved to the media end.
            ' Its volume is set from the overshoot: with a 4 s fade, volume 1 and an end at 31 s
            ' in 30 s of media, it becomes 1 / 4 × 100 = 25.
            If pt.Position >= mi.MediaLength.Length Then
                'The normal point could be the one at the end of the volume layout
                track.VolumeInstructionPoints.Remove(normalPoint)
                pt.Volume = CSng((pt.Position - mi.MediaLength.Length).TotalSeconds / _NormalFadeDuration.TotalSeconds * _SessionVolume * 100)
                pt.Position = mi.MediaLength.Length
                pt.Reference = MediaVolumePoint.ReferenceEnum.MediaEnd
            Else
                ' The fade ends inside the media, and without a MediaEnd point one is added at the
                ' media length with volume 0.
                If IsNothing(normalPoint) Then
                    track.VolumeInstructionPoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.MediaEnd, mi.MediaLength.Length, 0, MediaVolumePoint.PointTypeEnum.PostFade, False))
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns the position of the first point of the widest gap between neighbours, taken in list
    ''' order and not sorted. Points at 0, 2, 10 and 11 s give gaps of 2, 8 and 1 s, so 2 s is
    ''' returned. Ties keep the earlier gap, and fewer than two points return zero.
    ''' </summary>
    Public Function GetLargestVolumePointGapStartTime(track As MultiTrackTrack) As TimeSpan

        Dim gapStart As TimeSpan = Nothing
        Dim gapLength As TimeSpan = Nothing

        For i As Integer = 0 To track.VolumeInstructionPoints.Count - 2
            Dim vp As MediaVolumePoint = track.VolumeInstructionPoints(i)
            Dim gap = track.VolumeInstructionPoints(i + 1).Position - vp.Position
            If gap > gapLength Then
                gapStart = vp.Position
                gapLength = gap
            End If
        Next

        Return gapStart

    End Function

    ''' <summary>
    ''' Filled by ReadSettings; before CreateSession it is empty, so every lookup returns the
    ''' default colour.
    ''' </summary>
    Private _TrackColours As New Dictionary(Of MyriadItemTypes, Windows.Media.Color)

    ''' <summary>
    ''' Default property, so an item type can index the exporter directly; types without an entry
    ''' get DEFAULT_TRACK_COLOUR.
    ''' </summary>
    Default Public ReadOnly Property TrackColour(LogItemType As MyriadItemTypes) As Windows.Media.Color
        Get
            Return If(_TrackColours.ContainsKey(LogItemType), _TrackColours(LogItemType), DEFAULT_TRACK_COLOUR)
        End Get
    End Property

    Public Shared ReadOnly DEFAULT_TRACK_COLOUR As Windows.Media.Color = Windows.Media.Color.FromArgb(255, 0, 0, 102)


    Public Enum StatusEnum
        Stopped
        Playing
        Recording
    End Enum

    ''' <summary>
    ''' _SessionVolume is a fraction where 1 is full level, while _FadeFirePercent is a percentage.
    ''' These defaults stay in force for any value ReadSettings did not reach.
    ''' </summary>
    Private _SessionVolume As Single = 1
    Private _FadeFirePercent As Single = 65
    Private _duckedVolume As Single = 100
    Private _NormalFadeDuration As TimeSpan = TimeSpan.FromSeconds(4)
    Private _FadeStartFromExtro As TimeSpan
    Private _applyFading As Boolean
    Private _MyriadDatabaseBase As MyriadDatabase

    ''' <summary>
    ''' Separates volume points that share a time by shifting them in 1 ms steps. Points at or
    ''' before the start of the widest gap move later, and points after it move earlier, so the
    ''' shifts head towards the gap.
    ''' </summary>
    Public Sub NudgeVolumePointsWithSamePosition(tracks As List(Of MultiTrackTrack))

        If IsNothing(tracks) Then Exit Sub

        ' A track needs more than two points to be nudged.
        Dim tracksWithPoints = (From tr In tracks Where tr.VolumeInstructionPoints.Count > 2).ToList
        If Not tracksWithPoints.Any Then Exit Sub

        For Each tr In tracksWithPoints.AsParallel

            With tr

                Dim vpList As New List(Of VPIndex)
                For i As Integer = 0 To .VolumeInstructionPoints.Count - 1
                    vpList.Add(New VPIndex With {.VP = tr.VolumeInstructionPoints(i), .Index = i})
                Next

                Dim gapStart As TimeSpan = GetLargestVolumePointGapStartTime(tr)

                ' This group is fixed before any shifting. Each point, in index order, moves every
                ' other point at its time later by 1 ms, 2 ms and so on. Three points at 0 s end
                ' at 0, 1 and 2 ms, because once moved they no longer match each other.
                Dim vpListAfterLargestGap = (From v As VPIndex In vpList Where v.VP.Position <= gapStart Order By v.Index).ToList
                If vpListAfterLargestGap.Count > 1 Then
                    For Each v In vpListAfterLargestGap
                        ' Matches are looked for in the whole point list, not just this group.
                        Dim others = (From vv In vpList Where Not Object.ReferenceEquals(vv, v) AndAlso vv.VP.Position = v.VP.Position).ToList
                        For num As Integer = 0 To others.Count - 1
                            With others(num).VP
                                .Position += TimeSpan.FromMilliseconds(num + 1)
                            End With
                        Next
                    Next
                End If

                ' Walked from the highest index down. Each point pulls the others in this group
                ' that share its time earlier by 1 ms, 2 ms and so on, ordered by descending
                ' index, so duplicates spread backward from the time they shared.
                Dim vpListBeforeLargestGap = (From v As VPIndex In vpList Where v.VP.Position > gapStart Order By v.Index).ToList
                If vpListBeforeLargestGap.Count > 1 Then
                    For num As Integer = vpListBeforeLargestGap.Count - 1 To 0 Step -1
                        Dim v = vpListBeforeLargestGap(num)
                        Dim others = (From vv In vpListBeforeLargestGap Where Not Object.ReferenceEquals(vv, v) AndAlso vv.VP.Position = v.VP.Position Order By vv.Index Descending).ToList
                        For num2 As Integer = 0 To others.Count - 1
                            Dim vp = others(num2).VP
                            With vp
                                .Position -= TimeSpan.FromMilliseconds(num2 + 1)
                            End With
                        Next

                    Next
                End If

            End With

        Next

    End Sub

    ''' <summary>
    ''' Places a track's items one after another from its segue start. It fills each item's title,
    ''' offset, timing, format and path, and adds a cue entry for cue-worthy tracks. It then moves
    ''' the track's points to match the audio start and appends the track to _SessionTracks.
    ''' </summary>
    Private Sub AddTrackToLayout(trackNumber As Integer, track As MultiTrackTrack)

        Dim startTime As TimeSpan = track.StartTimeInSegue
        Dim itemCount As Integer = track.Items.Count
        Dim audioFiles As New List(Of MediaItem)
        ' Caches database reads by MediaId, so an id repeated in one track is read once and each
        ' repeat gets the same object.
        Dim audioFilesList As New Dictionary(Of Integer, MediaItem)

        For Each item As MultitrackItem In track.Items
            If Not audioFilesList.ContainsKey(item.MediaItem.MediaId) Then
                audioFilesList.Add(item.MediaItem.MediaId, _MyriadDatabaseBase.Media.ReadEntireItem(item.MediaItem.MediaId, True))
            End If
            Dim mi = audioFilesList(item.MediaItem.MediaId)
            ' Unreadable media and media of zero length are skipped without moving startTime, so
            ' the next item takes their place in time.
            If IsNothing(mi) Then
                Append2(DebugMode, $"The Media Item {item.MediaItem.MediaId} could not be read from the database.")
                Continue For
            End If
            If mi.MediaLength.Length <= TimeSpan.Zero Then
                Continue For
            End If


            Dim trackLogItem As LogItem = track.LogItem
            ' For auto hooks, a log item is built from the media so the title uses that media's
            ' item type and the track's hour mode.
            If track.LogItem.ItemType = MyriadItemTypes.AutoHook Then
                Dim newLi As LogItem = _Log.GetNewLogItemFromMediaItem(mi)
                If Not IsNothing(newLi) Then
                    newLi.ItemType = MyriadItemTypes.AutoHook
                    newLi.ParentSectionHourMode = track.LogItem.ParentSectionHourMode
                    trackLogItem = newLi

                End If
            End If

            item.Title = GetTrackTitle(trackLogItem, item.MediaItem)
            item.SessionOffset = startTime

            Dim timing As New MediaTiming
            Dim end1 As TimeSpan
            Append($"Adding Media Item {mi.MediaId} (as '{item.Title}')")
            If trackLogItem.ItemType = MyriadItemTypes.AutoHook Then
                ' A hook region with length is played on its own, and the next entry starts the
                ' hook's length later; otherwise the full media plays and the extro start is used.
                If item.MediaItem.Hook.HasLength Then
                    timing.Start = item.MediaItem.Hook.Start
                    timing.End = item.MediaItem.Hook.End
                    end1 = item.MediaItem.Hook.Length
                Else
                    timing.Start = item.MediaItem.MediaLength.Start
                    timing.End = item.MediaItem.MediaLength.End
                    end1 = item.MediaItem.Extro.Start
                End If
            Else
                timing.Start = item.MediaItem.MediaLength.Start
                timing.End = item.MediaItem.MediaLength.End
                end1 = item.MediaItem.Extro.Start
            End If
            ' Timing above comes from the media item the track was built with; format, path and
            ' the stored media item come from the database read.
            item.AudioFormat = mi.AudioFormat
            item.AudioOffset = timing
            item.Extro = end1
            item.AudioPath = mi.MediaLocation
            item.MediaItem = mi

            ' With a start of 60 s and an extro start of 25 s the next item starts at 85 s; a
            ' Blank entry with a 2 s ExtroOffset makes it 83 s.
            startTime += (end1 - item.ExtroOffset)

        Next

        With track.LogItem
            ' Sweeps and non-media item types get no cue entry.
            If .ChainType <> LogItemChainTypeEnum.Sweep AndAlso MediaEngCoreShared.IsMyriadTypeMediaItem(.ItemType, False) Then
                Dim nowPlaying As New MediaNowPlayingItem With {.TrackNumber = trackNumber}
                nowPlaying.ItemTitle = .ItemTitle
                nowPlaying.Artists = (From a In .Artists Select a.ArtistName).ToList
                Select Case .ItemType
                    ' Only these types keep their own type in the cue entry; every other type is
                    ' listed as Advert.
                    Case MyriadItemTypes.Bed, MyriadItemTypes.Link, MyriadItemTypes.Advert, MyriadItemTypes.Song, MyriadItemTypes.VoiceLink, MyriadItemTypes.NewsSegment
                        nowPlaying.ItemType = .ItemType
                        If Not IsNothing(.MediaItem) Then
                            Dim catId As Integer = .MediaItem.GetFirstAttribute(_Log.StationId, AttributeTypeInfo.AttributesTypeEnum.Category)
                            ' The category name is looked up only for a positive id; the
                            ' null-conditional leaves it Nothing when no attribute is found.
                            If catId > 0 Then
                                nowPlaying.CategoryName = _Log.MyriadDatabase.GetStationAttribute(_Log.AttributesStationId, .ItemType, AttributeTypeInfo.AttributesTypeEnum.Category, catId)?.Description
                            End If
                        End If
                    Case Else
                        nowPlaying.ItemType = GaldeLio.MyriadCore6.MediaItemTypes.Advert
                End Select
                ' Cue times use the track's segue start and EffectiveExtro, not the item-level
                ' offsets worked out above.
                nowPlaying.Start = track.StartTimeInSegue
                nowPlaying.End = track.StartTimeInSegue + track.EffectiveExtro
                _NowPlaying.Add(nowPlaying)
            End If
        End With
        ' Each item whose audio starts after zero shifts all of the track's points earlier by that
        ' start. With several such items the shifts add up: starts of 0.2 s and 0.3 s move every
        ' point 0.5 s earlier.
        For Each item As MultitrackItem In track.Items
            If item.AudioOffset.Start > TimeSpan.Zero Then
                For Each vp As MediaVolumePoint In track.VolumeInstructionPoints
                    vp.Position -= item.AudioOffset.Start
                Next
            End If
        Next

        ' Appended only after layout, so _SessionTracks follows the order of calls.
        _SessionTracks.Add(track)

    End Sub
    ''' <summary>
    ''' Copies each track's points onto all of its items. For list tracks, unless the provider is a
    ''' MultiTrackSampleProvider, each item's copy is then swapped for its GetRelativeVolumePoints,
    ''' which runs after the track's points have been copied in.
    ''' </summary>
    Private Sub FinaliseAudioLayout()

        For Each track In _SessionTracks
            For Each item In track.Items
                item.VolumeInstructionPoints.Clear()
                item.VolumeInstructionPoints.AddRange(track.VolumeInstructionPoints)
            Next

            If track.IsMediaList AndAlso TypeOf _Provider IsNot MultiTrackSampleProvider Then
                For Each item In track.Items
                    item.VolumeInstructionPoints.Clear()
                    item.VolumeInstructionPoints.AddRange(item.GetRelativeVolumePoints)
                Next
            End If
        Next

    End Sub


    ''' <summary>
    ''' Builds a display title of a type prefix, the media title and up to three artists. A song
    ''' titled Hello by A, B, C and D gives SONG: Hello - A, B, C.
    ''' </summary>
    Private Function GetTrackTitle(logItem As LogItem, mediaItem As MediaItem) As String

        Dim builder As New StringBuilder()

        Select Case logItem.ItemType
            Case MyriadItemTypes.Link
                builder.Append("LINK: ")
            Case MyriadItemTypes.Advert
                builder.Append("ADVERT: ")
            Case MyriadItemTypes.Song
                builder.Append("SONG: ")
            Case MyriadItemTypes.VoiceLink
                builder.Append("VOICE LINK: ")
            Case MyriadItemTypes.AutoHook
                builder.Append("AUTO-HOOK: ")
            Case MyriadItemTypes.NewsSegment, MyriadItemTypes.NewsItem
                builder.Append("NEWS: ")
            ' Types without a prefix return the log item's title alone, without the media title or
            ' artists.
            Case Else
                Return logItem.ItemTitle
        End Select

        builder.Append(mediaItem.ItemTitle)

        If mediaItem?.Artists IsNot Nothing Then
            If mediaItem?.Artists.Any Then
                Dim artists As String = Join(mediaItem.Artists.Select(Of String)(Function(a As ArtistInfo) a.ArtistName).Take(3).ToArray, ", ")
                ' The integer lengths act as Booleans (non-zero is True), so the separator is
                ' added only when both parts have text.
                If builder.Length AndAlso artists.Length Then builder.Append(" - ")
                builder.Append(artists)
            End If
        End If

        Return builder.ToString
    End Function


    ''' <summary>
    ''' The sample rate read from the database settings; if reading failed it is 44100.
    ''' </summary>
    Public ReadOnly Property SessionFrequency As Integer
        Get
            Return _sessionFrequency
        End Get
    End Property

    Private _MetricsWatcher As New Common6.Metrics.ObjectWatcher(Me)
    Private _UpdateSegueItemTimingsInProgress As Boolean
    Private _RecordingSegueItemIndex As Integer
    Private _HasEdits As Boolean
    Private _IsDeletable As Boolean

    Private _Status As StatusEnum
    Private _sessionFrequency As Integer = 44100

    ''' <summary>
    ''' Walks tracks in order with a running start time. It sets each track's StartTimeInSegue and
    ''' advances by the item's length, or by zero for sweepers laid over the next item. Sweep state
    ''' from a sweeper is carried to the next regular item, which gets duck points under the
    ''' sweeper. Each media item also reworks the previous track's tail with a short dip under an
    ''' overlap or a configured fade.
    ''' </summary>
    Private Sub UpdateSegueItemTimings(items As List(Of MultiTrackTrack))

        ' Offset and length of the sweeper waiting to affect the next regular item. An offset of
        ' −1 s marks a sweeper that starts at or before that item's start.
        Dim updateSweepOffset As TimeSpan
        Dim updateSweepLength As TimeSpan
        Dim updateStartTime As TimeSpan = TimeSpan.Zero
        ' How far the last non-sweeper media item runs past its extro start, passed to
        ' GetSweeperImpact when the next sweeper is placed.
        Dim updatePreviousItemSweepOverlap As TimeSpan = TimeSpan.Zero
        Dim updateSweeperPosition As StationSettings.SweeperPositionEnum = _Log.StationSettings.Qae.SweeperPosition
        Dim updateSweeperImpactFound As Boolean = False
        Dim updatePreviousItemIsVoiceLink As Boolean = False

        For num As Integer = 0 To items.Count - 1

            Dim item As MultiTrackTrack = items(num)
            ' A track without a log item keeps its old start and does not move the running time.
            If item.LogItem Is Nothing Then Continue For

            With item

                .StartTimeInSegue = updateStartTime

                Dim itemLength As TimeSpan = .LogItem.GetEffectiveMainLength(True, False)

                ' Non-media items play in line and advance the running time by their full length.
                If Not MediaEngCoreShared.IsMyriadTypeMediaItem(.LogItem.ItemType, False) Then
                    updateStartTime += itemLength
                Else
                    'item is a media item
                    Dim newItemWantsOverlapPreviousItem As Boolean = False

                    ' A sweeper with a start offset from the log. Both conditions are always
                    ' evaluated because And does not short-circuit.
                    If .LogItem.ChainType = LogItemChainTypeEnum.Sweep And .LogItem.StartOffset IsNot Nothing Then
                        updateSweeperImpactFound = True
                        updatePreviousItemIsVoiceLink = .LogItem.ItemType = MyriadItemTypes.VoiceLink
                        ' With a running start of 120 s and an offset of 5 s, the sweeper starts
                        ' at 125 s. Its length counts as zero, so the next item also starts at 120
                        ' s and is ducked from 5 s in.
                        If .LogItem.StartOffset > TimeSpan.Zero Then
                            .StartTimeInSegue = updateStartTime + If(.LogItem.StartOffset, TimeSpan.Zero)
                            itemLength = TimeSpan.Zero
                            updateSweepOffset = CType(.LogItem.StartOffset, TimeSpan)
                            updateSweepLength = .LogItem.OriginalRelativeExtro
                        Else
                            .StartTimeInSegue = updateStartTime
                            itemLength = .LogItem.EffectiveMainLength
                            updateSweepOffset = TimeSpan.FromSeconds(-1)
                            If item.LogItem.ItemType = MyriadItemTypes.VoiceLink AndAlso item.LogItem.StartOffset IsNot Nothing AndAlso item.LogItem.ExtroOffset = TimeSpan.Zero Then
                                updateSweepLength = item.LogItem.ExtroLength
                            Else
                                updateSweepLength = Max(.LogItem.OriginalRelativeExtro - .LogItem.EffectiveMainLength, TimeSpan.Zero)
                            End If
                            newItemWantsOverlapPreviousItem = True

                        End If
                    ' A sweeper without an offset is placed by GetSweeperImpact, unless the
                    ' station plays sweepers dry.
                    ElseIf .LogItem.ChainType = LogItemChainTypeEnum.Sweep And updateSweeperPosition <> StationSettings.SweeperPositionEnum.Dry Then

                        'get the next item
                        Dim nextItemIndex As Integer = num + 1
                        Dim nextItemHasSweepImpact As Boolean = False
                        Dim nextItem As LogItem = Nothing
                        ' Look-ahead: the first following track with a Good status, not Special
                        ' and not a Link without media decides. A track without a log item ends
                        ' the search with no impact.
                        For x = nextItemIndex To items.Count - 1
                            nextItem = items(x).LogItem
                            If IsNothing(nextItem) Then Exit For
                            With nextItem
                                If .ItemStatus = LogItemStatusEnum.Good _
                                    And .ItemType <> MyriadItemTypes.Special _
                                    And Not (.ItemType = MyriadItemTypes.Link And .MediaItem Is Nothing) Then
                                    If MediaEngCoreShared.IsMyriadTypeSweepableOver(.ItemType, True) And .MediaItem IsNot Nothing And .ChainType <> LogItemChainTypeEnum.Sweep Then
                                        If .MediaItem.HasLength Then
                                            nextItemHasSweepImpact = True
                                        End If
                                    End If
                                    Exit For
                                End If
                            End With
                        Next
                        ' Without a sweep-over next item, or when GetSweeperImpact returns
                        ' Nothing, the sweeper stays in line at its full length.
                        If nextItemHasSweepImpact Then
                            Dim previousMediaItem As New LogItemTiming.MediaItemTimingClass(item.LogItem.MediaItem, _Log.AttributesStationId)
                            Dim nextMediaItem As New LogItemTiming.MediaItemTimingClass(nextItem.MediaItem, _Log.AttributesStationId)
                            Dim sweeperImpact As MyriadLog.GetSweeperImpactResult = MyriadLog.GetSweeperImpact(updatePreviousItemSweepOverlap, nextMediaItem, previousMediaItem)
                            If sweeperImpact IsNot Nothing Then
                                updateSweeperImpactFound = True
                                Select Case sweeperImpact.SweeperStyle
                                    Case MyriadLog.GetSweeperImpactResult.SweeperStyleEnum.PlayDry
                                        .StartTimeInSegue = updateStartTime
                                    ' The sweeper runs before the next item: the running time
                                    ' advances only by the impact length, and the next item
                                    ' overlaps it with ducking for the oversweep duration.
                                    Case MyriadLog.GetSweeperImpactResult.SweeperStyleEnum.StartBeforeItem
                                        .StartTimeInSegue = updateStartTime
                                        itemLength = sweeperImpact.SweeperImpact
                                        updateSweeperImpactFound = True
                                        updateSweepOffset = TimeSpan.FromSeconds(-1)
                                        updateSweepLength = sweeperImpact.SweeperOversweepDuration
                                        newItemWantsOverlapPreviousItem = True
                                    Case MyriadLog.GetSweeperImpactResult.SweeperStyleEnum.StartAfterItem

                                        updateSweeperImpactFound = True

                                        'The previous logic would result in the item being placed after the sweeper.
                                        'We now want to start the media item if it is before the Intro in the item
                                        If updateSweeperPosition = StationSettings.SweeperPositionEnum.AfterOverlapRegion Then
                                            ' If the next item's intro ends 10 s after its media
                                            ' start and the sweeper's main part lasts 3 s, the
                                            ' sweeper starts 7 s into that item and ends as the
                                            ' intro does. Its length counts as zero, so the item
                                            ' starts at the running time.
                                            .StartTimeInSegue = updateStartTime + (nextMediaItem.IntroEnd - nextMediaItem.MediaStart) - previousMediaItem.GetMainLength
                                            updateSweepOffset = nextMediaItem.IntroEnd - nextMediaItem.MediaStart - previousMediaItem.GetMainLength
                                            updateSweepLength = previousMediaItem.GetMainLength
                                        ElseIf updateSweeperPosition = StationSettings.SweeperPositionEnum.IntroStart Then
                                            ' Places the sweeper at the next item's intro start,
                                            ' relative to its media start; any other sweeper
                                            ' position leaves the start at the running time.
                                            .StartTimeInSegue = updateStartTime + nextMediaItem.IntroStart - nextMediaItem.MediaStart
                                            updateSweepOffset = nextMediaItem.IntroStart - nextMediaItem.MediaStart
                                            updateSweepLength = previousMediaItem.GetMainLength
                                        End If

                                        newItemWantsOverlapPreviousItem = False
                                        itemLength = TimeSpan.Zero
                                End Select
                            End If
                        Else
                            ' No sweep impact: only the sweeper's own tail overlap is recorded for
                            ' the next placement.
                            If .LogItem?.MediaItem?.Extro IsNot Nothing Then
                                updatePreviousItemSweepOverlap = .LogItem.MediaItem.MediaLength.End - .LogItem.MediaItem.Extro.Start
                            Else
                                updatePreviousItemSweepOverlap = TimeSpan.Zero
                            End If
                        End If

                    Else
                        If .LogItem.MediaItem IsNot Nothing Then
                            updatePreviousItemSweepOverlap = .LogItem.MediaItem.MediaLength.End - .LogItem.MediaItem.Extro.Start
                        Else
                            updatePreviousItemSweepOverlap = TimeSpan.Zero
                        End If

                        ' A sweeper before this item left an impact. MediaStart and MediaEnd
                        ' points are added if missing, and only count as automatic when the user
                        ' has not edited fades. MediaEnd is added here only if MediaStart was also
                        ' missing.
                        If updateSweeperImpactFound Then

                            Dim hasEditedFades As Boolean = .HasAnyEditedVolumeInstructionPointsByType(MediaVolumePoint.PointTypeEnum.Fade)

                            'Handle the impact of previous item
                            If Not .HasVolumePoint(MediaVolumePoint.ReferenceEnum.MediaStart) Then
                                .VolumeInstructionPoints.Insert(0, New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.MediaStart, .LogItem.EffectiveAbsoluteMediaStart, 100, MediaVolumePoint.PointTypeEnum.Fade, Not hasEditedFades))
                                If Not .HasVolumePoint(MediaVolumePoint.ReferenceEnum.MediaEnd) Then
                                    .VolumeInstructionPoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.MediaEnd, .LogItem.EffectiveAbsoluteMediaEnd, 100, MediaVolumePoint.PointTypeEnum.PostFade, Not hasEditedFades))
                                End If
                            End If

                            ' Without edited fades, old duck points are cleared and rebuilt, so
                            ' running this again does not stack them.
                            If hasEditedFades = False Then
                                'Remove any duck/unduck point
                                .RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.DuckStart)
                                .RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.DuckEnd)
                                .RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.MainEnd)
                                .RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.NormalEnd)

                                Dim r As Integer = 0

                                ' Covers the −1 s marker: the item starts ducked if the sweep
                                ' lasts over 0.5 s, otherwise at general volume.
                                If updateSweepOffset <= TimeSpan.FromSeconds(0.5) Then
                                    Dim mediaStartPoint As MediaVolumePoint = .GetVolumePoint(MediaVolumePoint.ReferenceEnum.MediaStart)
                                    If mediaStartPoint.IsAutoGenerated Then
                                        If updateSweepLength > TimeSpan.FromSeconds(0.5) Then
                                            mediaStartPoint.Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetDuckedVolumeAsPercent
                                        Else
                                            mediaStartPoint.Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                                        End If
                                    End If
                                    mediaStartPoint = Nothing
                                Else
                                    Dim vp = .GetVolumePoint(MediaVolumePoint.ReferenceEnum.MediaStart)
                                    If vp.IsAutoGenerated Then
                                        vp.Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                                    End If
                                    vp = Nothing

                                    r += 1
                                    ' With a media start of 2 s, an offset of 5 s and a sweep of 3
                                    ' s: general at 6.5 s, ducked from 7 s to 10 s, and back to
                                    ' general at 10.5 s. Points are inserted right after
                                    ' MediaStart, in time order.
                                    Dim newUnduckStart As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.DuckStart, True) With {.Position = item.LogItem.EffectiveAbsoluteMediaStart + updateSweepOffset - TimeSpan.FromSeconds(0.5), .Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent}
                                    .VolumeInstructionPoints.Insert(r, newUnduckStart)
                                    r += 1
                                    Dim newUnduckEnd As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.DuckEnd, True) With {.Position = item.LogItem.EffectiveAbsoluteMediaStart + updateSweepOffset, .Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetDuckedVolumeAsPercent}
                                    .VolumeInstructionPoints.Insert(r, newUnduckEnd)
                                End If

                                Dim mainEnd As TimeSpan = item.LogItem.EffectiveAbsoluteMediaStart + Max(updateSweepOffset, TimeSpan.Zero) + updateSweepLength
                                If updateSweepLength > TimeSpan.FromSeconds(0.5) Then
                                    r += 1
                                    ' Both end points are clamped to the item's absolute media
                                    ' start and end, so a long sweep cannot place points outside
                                    ' the audio.
                                    Dim newDuckEnd As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.MainEnd, True) With {.Position = ToRange(mainEnd, item.LogItem.EffectiveAbsoluteMediaStart, item.LogItem.EffectiveAbsoluteMediaEnd), .Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetDuckedVolumeAsPercent}
                                    .VolumeInstructionPoints.Insert(r, newDuckEnd)

                                    r += 1
                                    Dim newReDuckStart As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.NormalEnd, True) With {.Position = ToRange(mainEnd + TimeSpan.FromSeconds(0.5), item.LogItem.EffectiveAbsoluteMediaStart, item.LogItem.EffectiveAbsoluteMediaEnd), .Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent}
                                    .VolumeInstructionPoints.Insert(r, newReDuckStart)

                                End If
                            End If

                        ' With no sweeper impact, an item with length still gets full-volume
                        ' MediaStart and MediaEnd points if they are missing.
                        ElseIf .LogItem.HasLength AndAlso .VolumeInstructionPoints IsNot Nothing Then
                            If Not .HasVolumePoint(MediaVolumePoint.ReferenceEnum.MediaStart) Then
                                .VolumeInstructionPoints.Insert(0, New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.MediaStart, .LogItem.EffectiveAbsoluteMediaStart, 100, MediaVolumePoint.PointTypeEnum.Fade, True))
                            End If
                            If Not .HasVolumePoint(MediaVolumePoint.ReferenceEnum.MediaEnd) Then
                                .VolumeInstructionPoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.MediaEnd, .LogItem.EffectiveAbsoluteMediaEnd, 100, MediaVolumePoint.PointTypeEnum.PostFade, True))
                            End If
                        End If

                        ' The sweep state is cleared so the impact reaches only the first regular
                        ' item after a sweeper.
                        updateSweeperImpactFound = False
                        updatePreviousItemIsVoiceLink = False
                        updateSweepOffset = TimeSpan.FromSeconds(-1)
                        updateSweepLength = TimeSpan.Zero
                    End If

                    ' Reworks the previous track's tail against this item, unless that tail has
                    ' user-edited PostFade points.
                    If num > 0 Then

                        With items(num - 1)

                            If .LogItem?.MediaItem IsNot Nothing AndAlso Not .HasAnyEditedVolumeInstructionPointsByType(MediaVolumePoint.PointTypeEnum.PostFade) Then
                                'Handle the impact of item
                                If Not .HasVolumePoint(MediaVolumePoint.ReferenceEnum.MediaStart) Then
                                    .VolumeInstructionPoints.Insert(0, New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.MediaStart, .LogItem.EffectiveAbsoluteMediaStart, _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent, MediaVolumePoint.PointTypeEnum.Fade, True))
                                End If
                                If Not .HasVolumePoint(MediaVolumePoint.ReferenceEnum.MediaEnd) Then
                                    .VolumeInstructionPoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.MediaEnd, .LogItem.EffectiveAbsoluteMediaEnd, _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent, MediaVolumePoint.PointTypeEnum.PostFade, True))
                                End If
                                ' Last-second fade points are removed before being re-added below,
                                ' so repeated runs do not stack them.
                                .RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.LastSecondFadeStart)
                                .RemoveVolumeInstructionPoint(MediaVolumePoint.ReferenceEnum.LastSecondFadeEnd)
                                Dim fadeendvp As MediaVolumePoint = .GetVolumePoint(MediaVolumePoint.ReferenceEnum.MediaEnd)
                                If Not fadeendvp Is Nothing Then
                                    If fadeendvp.IsAutoGenerated Then fadeendvp.Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                                End If
                                Dim addFade As Boolean = False
                                Dim autoTrimRules As StationSettings.AutoTrimRulesEnum = _Log.StationSettings.AutoTrim.AutoTrimRules
                                ' Trimmable songs get a real fade-out when the rules allow, and
                                ' that fade replaces any short overlap dip this item asked for.
                                If .LogItem.ItemType = MyriadItemTypes.Song And .LogItem.IsTrimmable Then
                                    Select Case autoTrimRules
                                        Case StationSettings.AutoTrimRulesEnum.AlwaysFadeAll
                                            addFade = True
                                            newItemWantsOverlapPreviousItem = False
                                        Case StationSettings.AutoTrimRulesEnum.AlwaysFade
                                            If .LogItem.MediaItem.Ending = MediaEndingEnum.Fade Or .LogItem.MediaItem.Ending = MediaEndingEnum.FadeAndExtro Then
                                                addFade = True
                                                newItemWantsOverlapPreviousItem = False
                                            End If
                                        Case StationSettings.AutoTrimRulesEnum.AutoAndForceFadeAll
                                            If .LogItem.ParentSectionHourMode = DbCoreShared.QaeModeEnum.AutoFade Then
                                                addFade = True
                                                newItemWantsOverlapPreviousItem = False
                                            End If
                                        Case StationSettings.AutoTrimRulesEnum.AutoAndForceFade
                                            If .LogItem.ParentSectionHourMode = DbCoreShared.QaeModeEnum.AutoFade And (.LogItem.MediaItem.Ending = MediaEndingEnum.Fade Or .LogItem.MediaItem.Ending = MediaEndingEnum.FadeAndExtro) Then
                                                addFade = True
                                                newItemWantsOverlapPreviousItem = False
                                            End If
                                    End Select
                                End If

                                ' This item overlaps the previous one: a 0.5 s dip to ducked
                                ' volume ending at its extro. Both points are inserted before the
                                ' last point, and an automatic last point is lowered to ducked
                                ' too.
                                If newItemWantsOverlapPreviousItem Then
                                    Dim insertIndex As Integer = .VolumeInstructionPoints.Count - 1
                                    If insertIndex = -1 Then insertIndex = 0
                                    Dim autoGenerated As Boolean = True

                                    Dim startFade As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.LastSecondFadeStart, autoGenerated)
                                    startFade.Position = .LogItem.EffectiveAbsoluteExtro - TimeSpan.FromSeconds(0.5)
                                    startFade.Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                                    .VolumeInstructionPoints.Insert(insertIndex, startFade)
                                    insertIndex += 1

                                    Dim endFade As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.LastSecondFadeEnd, autoGenerated)
                                    endFade.Position = .LogItem.EffectiveAbsoluteExtro
                                    endFade.Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetDuckedVolumeAsPercent
                                    .VolumeInstructionPoints.Insert(insertIndex, endFade)

                                    If .VolumeInstructionPoints.Last.IsAutoGenerated Then .VolumeInstructionPoints.Last.Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetDuckedVolumeAsPercent
                                ElseIf Not updatePreviousItemIsVoiceLink OrElse (updatePreviousItemIsVoiceLink AndAlso _Log.StationSettings.AutoTrim.GetFadePreVoiceLinksByItemType(.LogItem.ItemType)) Then
                                    If addFade Then
                                        Dim insertIndex As Integer = .VolumeInstructionPoints.Count - 1
                                        Dim startFade As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.LastSecondFadeStart, True)
                                        Dim vpreStartTime As TimeSpan = TimeSpan.Zero
                                        With _MyriadDatabaseBase.DatabaseSettings
                                            ' The fade starts ahead of the extro by an offset
                                            ' worked out from the normal fade duration and the
                                            ' general and fade-fire volumes.
                                            vpreStartTime = .PlayerVolumes.GetFadePreOffset(_Log.StationSettings.AutoTrim.AudioNormalFadeDuration, .PlayerVolumes.GetGeneralVolumeAsPercent, .PlayerVolumes.GetFadeFireVolumeAsPercent)
                                        End With

                                        startFade.Position = .LogItem.EffectiveAbsoluteExtro - vpreStartTime
                                        startFade.Volume = _MyriadDatabaseBase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                                        .VolumeInstructionPoints.Insert(insertIndex, startFade)
                                        insertIndex += 1

                                        ' The fade lasts the normal fade duration but is cut at
                                        ' the media end; the last point is forced to 0 so the
                                        ' track ends silent.
                                        Dim endFade As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.LastSecondFadeEnd, True) With {.Position = startFade.Position + _Log.StationSettings.AutoTrim.AudioNormalFadeDuration, .Volume = 0}
                                        If endFade.Position > .LogItem.EffectiveAbsoluteMediaEnd Then
                                            endFade.Position = .LogItem.EffectiveAbsoluteMediaEnd
                                        End If

                                        .VolumeInstructionPoints.Insert(insertIndex, endFade)
                                        .VolumeInstructionPoints.Last.Volume = 0
                                    End If
                                End If
                            End If
                        End With

                    End If

                    ' Sweepers laid over the next item add zero here, so that item starts where
                    ' the sweeper's slot began.
                    updateStartTime += itemLength

                End If

            End With

        Next

    End Sub

End Class
