Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Microsoft.Web.WebView2.Core
Imports Prism.Commands
Imports System.Windows
Imports System.Windows.Input

Partial Public Class SmoothEditWindow
    Inherits Window


#Region "View Bound Properties"


    'Copy current Display Artists to Display By
    Public Property CopyArtistToDisplayByCommand As DelegateCommand

    ''' <summary>
    ''' Builds `DisplayBy` from the artist count. For example, A,B gives "A and B"; A,B,C gives "A
    ''' featuring B and C"; A,B,C,D gives "A featuring B, C and D". With one artist or none,
    ''' `ArtistNames` is copied unchanged.
    ''' </summary>
    Private Sub CopyArtistToDisplayBy()
        If _MediaItem Is Nothing Then Exit Sub

        With _MediaItem
            Select Case .Artists.Count
                Case Is <= 1
                    .DisplayBy = .ArtistNames
                Case 2
                    ' `ArtistName > ""` is true only for a non-empty name, so a blank name is
                    ' dropped rather than producing "A and ". If the first artist is blank, the
                    ' result is just the second name.
                    .DisplayBy = String.Join(" and ", .Artists.Where(Function(a) a.ArtistName > "").Select(Function(a) a.ArtistName).ToArray)
                Case 3
                    ' The first artist is used as it stands. Only the names after it are filtered
                    ' for blanks before being joined with " and ".
                    .DisplayBy = .Artists.First.ArtistName + " featuring " + String.Join(" and ", .Artists.Skip(1).Where(Function(a) a.ArtistName > "").Select(Function(a) a.ArtistName).ToArray)
                Case Else
                    ' `Skip(1).Take(Count - 2)` selects the middle artists, excluding the first
                    ' and last. For A..E that is B,C,D, giving "A featuring B, C, D and E". The
                    ' first and last names are not filtered for blanks.
                    .DisplayBy = .Artists.First.ArtistName + " featuring " + String.Join(", ", .Artists.Skip(1).Take(.Artists.Count - 2).Where(Function(a) a.ArtistName > "").Select(Function(a) a.ArtistName).ToArray) _
                        + " and " + .Artists.Last.ArtistName
            End Select

        End With
    End Sub

    'Copy current Title to Copyright Title

    Public Property CopyTitleToCopyrightTitleCommand As DelegateCommand
    Private Sub CopyTitleToCopyrightTitle()
        If _MediaItem Is Nothing Then Exit Sub

        _MediaItem.Copyright.CopyrightTitle = _MediaItem.ItemTitle
    End Sub

    'Copy current Artists to Copyright Performer
    Public Property CopyArtistToPerformerCommand As DelegateCommand
    Private Sub CopyArtistToPerformer()
        If _MediaItem Is Nothing Then Exit Sub

        _MediaItem.Copyright.Performer = _MediaItem.ArtistNames
    End Sub

    'Search for ISRC online
    Public Property SearchForISRCCommand As DelegateCommand
    ''' <summary>
    ''' Returns True when no item is loaded, and the execute method then does nothing. It returns
    ''' False only when both the title and the first artist are blank, so either one alone is enough
    ''' to search.
    ''' </summary>
    Private Function CanSearchForISRC() As Boolean
        If _MediaItem Is Nothing Then Return True
        If String.IsNullOrWhiteSpace(_MediaItem.ItemTitle) And String.IsNullOrWhiteSpace(FirstArtist) Then Return False

        Return True
    End Function
    Private Sub SearchForISRC()
        If _MediaItem Is Nothing Then Exit Sub

        ' The URL comes from the database's media search URL settings, using the ISRC search
        ' entry. `ProcessTags` fills it from this item before the default browser opens it.
        Dim strISRCSearchURL As String = _MyriadDatabase.DatabaseSettings.Media.SearchUrls(DatabaseSettings.MediaWallSettings.SearchUrlsEnum.ISRCSearch).Url
        strISRCSearchURL = _MediaItem.ProcessTags(strISRCSearchURL)
        WebUtilitiesShared.OpenWebpage(strISRCSearchURL)
    End Sub


    ''' <summary>
    ''' The same setter pattern is used by every `Available…` list below. `List(Of T)` does not
    ''' override `Equals`, so the comparison is by reference. Assigning a new list with identical
    ''' contents still notifies, while mutating the current list in place never notifies.
    ''' </summary>
    Public Property AvailableCopyrightTitles As List(Of String)
        Get
            Return _AvailableCopyrightTitles
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightTitles Is Nothing OrElse (Not _AvailableCopyrightTitles.Equals(value)) Then
                _AvailableCopyrightTitles = value
                NotifyPropertyChanged("AvailableCopyrightTitles")
            End If
        End Set
    End Property

    Public Property AvailablePerformers As List(Of String)
        Get
            Return _AvailablePerformers
        End Get
        Set(value As List(Of String))
            If _AvailablePerformers Is Nothing OrElse (Not _AvailablePerformers.Equals(value)) Then
                _AvailablePerformers = value
                NotifyPropertyChanged("AvailablePerformers")
            End If
        End Set
    End Property



    ''' <summary>
    ''' Suggestion list for recording numbers. Replace the whole list to refresh a bound drop-down.
    ''' </summary>
    Public Property AvailableRecordingNumbers As List(Of String)
        Get
            Return _AvailableRecordingNumbers
        End Get
        Set(value As List(Of String))
            If _AvailableRecordingNumbers Is Nothing OrElse (Not _AvailableRecordingNumbers.Equals(value)) Then
                _AvailableRecordingNumbers = value
                NotifyPropertyChanged("AvailableRecordingNumbers")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Suggestion list for ISRC values, using the same reference-compare setter.
    ''' </summary>
    Public Property AvailableISRCs As List(Of String)
        Get
            Return _AvailableISRCs
        End Get
        Set(value As List(Of String))
            If _AvailableISRCs Is Nothing OrElse (Not _AvailableISRCs.Equals(value)) Then
                _AvailableISRCs = value
                NotifyPropertyChanged("AvailableISRCs")
            End If
        End Set
    End Property


    Public Property AvailableRecordLabels As List(Of String)
        Get
            Return _AvailableRecordLabels
        End Get
        Set(value As List(Of String))
            If _AvailableRecordLabels Is Nothing OrElse (Not _AvailableRecordLabels.Equals(value)) Then
                _AvailableRecordLabels = value
                NotifyPropertyChanged("AvailableRecordLabels")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Suggestion list for licence values. Assigning Nothing while the field is Nothing still
    ''' raises a notification, because the Nothing check comes first.
    ''' </summary>
    Public Property AvailableLicenses As List(Of String)
        Get
            Return _AvailableLicenses
        End Get
        Set(value As List(Of String))
            If _AvailableLicenses Is Nothing OrElse (Not _AvailableLicenses.Equals(value)) Then
                _AvailableLicenses = value
                NotifyPropertyChanged("AvailableLicenses")
            End If
        End Set
    End Property


    Public Property AvailableComposers As List(Of String)
        Get
            Return _AvailableComposers
        End Get
        Set(value As List(Of String))
            If _AvailableComposers Is Nothing OrElse (Not _AvailableComposers.Equals(value)) Then
                _AvailableComposers = value
                NotifyPropertyChanged("AvailableComposers")
            End If
        End Set
    End Property


    Public Property AvailableLyricists As List(Of String)
        Get
            Return _AvailableLyricists
        End Get
        Set(value As List(Of String))
            If _AvailableLyricists Is Nothing OrElse (Not _AvailableLyricists.Equals(value)) Then
                _AvailableLyricists = value
                NotifyPropertyChanged("AvailableLyricists")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Suggestion list for publishers, using the same reference-compare setter.
    ''' </summary>
    Public Property AvailablePublishers As List(Of String)
        Get
            Return _AvailablePublishers
        End Get
        Set(value As List(Of String))
            If _AvailablePublishers Is Nothing OrElse (Not _AvailablePublishers.Equals(value)) Then
                _AvailablePublishers = value
                NotifyPropertyChanged("AvailablePublishers")
            End If
        End Set
    End Property


    Public Property AvailablePromoters As List(Of String)
        Get
            Return _AvailablePromoters
        End Get
        Set(value As List(Of String))
            If _AvailablePromoters Is Nothing OrElse (Not _AvailablePromoters.Equals(value)) Then
                _AvailablePromoters = value
                NotifyPropertyChanged("AvailablePromoters")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The name is spelled `AvailableAddresss`. The string passed to `NotifyPropertyChanged` must
    ''' match the property name exactly for bindings to refresh, so a rename must change both.
    ''' </summary>
    Public Property AvailableAddresss As List(Of String)
        Get
            Return _AvailableAddresss
        End Get
        Set(value As List(Of String))
            If _AvailableAddresss Is Nothing OrElse (Not _AvailableAddresss.Equals(value)) Then
                _AvailableAddresss = value
                NotifyPropertyChanged("AvailableAddresss")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Suggestion list for the `AvailablePRSs` field, using the same reference-compare setter.
    ''' </summary>
    Public Property AvailablePRSs As List(Of String)
        Get
            Return _AvailablePRSs
        End Get
        Set(value As List(Of String))
            If _AvailablePRSs Is Nothing OrElse (Not _AvailablePRSs.Equals(value)) Then
                _AvailablePRSs = value
                NotifyPropertyChanged("AvailablePRSs")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The four `Custom` lists follow the same pattern. Each notification string carries its own
    ''' digit and must stay in step with its property name.
    ''' </summary>
    Public Property AvailableCopyrightCustom1s As List(Of String)
        Get
            Return _AvailableCopyrightCustom1s
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightCustom1s Is Nothing OrElse (Not _AvailableCopyrightCustom1s.Equals(value)) Then
                _AvailableCopyrightCustom1s = value
                NotifyPropertyChanged("AvailableCopyrightCustom1s")
            End If
        End Set
    End Property

    Public Property AvailableCopyrightCustom2s As List(Of String)
        Get
            Return _AvailableCopyrightCustom2s
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightCustom2s Is Nothing OrElse (Not _AvailableCopyrightCustom2s.Equals(value)) Then
                _AvailableCopyrightCustom2s = value
                NotifyPropertyChanged("AvailableCopyrightCustom2s")
            End If
        End Set
    End Property

    Public Property AvailableCopyrightCustom3s As List(Of String)
        Get
            Return _AvailableCopyrightCustom3s
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightCustom3s Is Nothing OrElse (Not _AvailableCopyrightCustom3s.Equals(value)) Then
                _AvailableCopyrightCustom3s = value
                NotifyPropertyChanged("AvailableCopyrightCustom3s")
            End If
        End Set
    End Property

    Public Property AvailableCopyrightCustom4s As List(Of String)
        Get
            Return _AvailableCopyrightCustom4s
        End Get
        Set(value As List(Of String))
            If _AvailableCopyrightCustom4s Is Nothing OrElse (Not _AvailableCopyrightCustom4s.Equals(value)) Then
                _AvailableCopyrightCustom4s = value
                NotifyPropertyChanged("AvailableCopyrightCustom4s")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Because the field is `WithEvents`, any `Handles` clause on `_Loops` moves to each newly
    ''' assigned collection.
    ''' </summary>
    Private WithEvents _Loops As TrulyObservableCollection(Of MediaLoopTiming)
    Public Property Loops As TrulyObservableCollection(Of MediaLoopTiming)
        Get
            ' Created on first read so bindings and `AddNewLoop` never see Nothing. The setter
            ' compares against the field directly and does not trigger this creation.
            If _Loops Is Nothing Then _Loops = New TrulyObservableCollection(Of MediaLoopTiming)()

            Return _Loops
        End Get
        Set(value As TrulyObservableCollection(Of MediaLoopTiming))
            If _Loops Is Nothing OrElse (Not _Loops.Equals(value)) Then
                _Loops = value
                NotifyPropertyChanged("Loops")
            End If
        End Set
    End Property

    Public Property AddLoopCommand As DelegateCommand
    ''' <summary>
    ''' Adding is blocked while loading, when no item is loaded, or when the item has no length to
    ''' place a loop in.
    ''' </summary>
    Private Function CanAddLoop() As Boolean
        If _IsLoading Then Return False

        If _MediaItem Is Nothing Then Return False

        Return _MediaItem.HasLength
    End Function
    Private Sub AddNewLoop()
        If _MediaItem Is Nothing Then Exit Sub

        ' The selection is clamped to the media length before it is read, so the new loop cannot
        ' start or end outside the media.
        LimitSelectionToMediaLength()

        Dim stSelectionStartTime = SelectedStartTime
        Dim stSelectionEndTime = SelectedEndTime
        ' With no selection, the loop defaults to two seconds from the playhead. For example, a
        ' position of 1:00 gives a loop from 1:00 to 1:02.
        If Not HasMediaSelection Then
            stSelectionStartTime = CurrentPosition
            stSelectionEndTime = CurrentPosition + TimeSpan.FromSeconds(2)
        End If

        ' The add only proceeds when no existing loop lies wholly inside the chosen range. A loop
        ' that only partly overlaps does not count. If one lies inside, the method ends silently
        ' without a warning.
        If (From l In _MediaItem.Loops Where l.Start >= stSelectionStartTime And l.End <= stSelectionEndTime).Select(Function(l) l).Count <= 0 Then

            ' Any existing loop stops the add with a warning, so an item never holds more than one
            ' loop through this command.
            If _MediaItem.Loops IsNot Nothing AndAlso _MediaItem.Loops.Count >= 1 Then
                MessageBox.Show(PlayoutStringResources.CanOnlyHaveASingleLoopingSectionText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If

            Dim newMediaLoop As New MediaLoopTiming(stSelectionStartTime, stSelectionEndTime)
            ' A zero-length range is stretched up to two seconds, capped at the media end. For
            ' example, a start at 9.5 s in a 10 s file gives an end of 10 s.
            If newMediaLoop.Length = TimeSpan.Zero Then
                'Extend ahead two seconds to get some digital silence - or add last element of material
                newMediaLoop.End = [Min](newMediaLoop.Start + TimeSpan.FromSeconds(2), _MediaItem.MediaLength.End)
            End If

            ' Makes the caption unique among the item's loops. If the default caption X is taken,
            ' "X 2" is tried, then "X 3", and so on.
            Dim nCount As Integer = 1
            Dim strCaption As String = newMediaLoop.Caption

            Do While _MediaItem.Loops.Where(Function(l) l.Caption = strCaption).ToList.Count > 0
                nCount += 1
                strCaption = newMediaLoop.Caption + " " + ToInvariantString(nCount)
            Loop

            newMediaLoop.Caption = strCaption

            ' The same instance is added to the model list and then to the bound `Loops`
            ' collection, so edits made through the view reach the model. `CheckTimings` runs
            ' before the view sees the loop.
            _MediaItem.Loops.Add(newMediaLoop)
            _MediaItem.CheckTimings()

            Loops.Add(newMediaLoop)
            _MediaItem.UpdateLoopMarkers()
            ' The marker enum is offset by the new loop's zero-based index. With one loop this
            ' updates `FirstLoopStart` itself.
            UpdateMarker(MediaItemTimingPointsEnum.FirstLoopStart + _MediaItem.Loops.Count - 1)

            ' The nudge commands' `CanExecute` depends on loop positions, so all four are
            ' re-evaluated after a loop appears.
            NudgeLoopStartLeftCommand.RaiseCanExecuteChanged()
            NudgeLoopStartRightCommand.RaiseCanExecuteChanged()
            NudgeLoopEndLeftCommand.RaiseCanExecuteChanged()
            NudgeLoopEndRightCommand.RaiseCanExecuteChanged()


        End If

    End Sub


    Public Property RemoveLoopCommand As DelegateCommand(Of MediaLoopTiming)
    Public Property PlayLoopCommand As DelegateCommand(Of MediaLoopTiming)

    Public Property ZoomLoopCommand As DelegateCommand(Of MediaLoopTiming)
    ''' <summary>
    ''' Selects the loop's range and then frames it in the waveform. A loop is ignored when either
    ''' it or the item is Nothing.
    ''' </summary>
    Private Sub ZoomLoop(loopItem As MediaLoopTiming)
        If _MediaItem Is Nothing Then Exit Sub
        If loopItem Is Nothing Then Exit Sub

        SetSelection(loopItem.Start, loopItem.Length)

        ' In loop-editing mode, section zoom is used. Otherwise, the view runs from one second
        ' before the start over the length plus two seconds. For example, a loop from 10 s to 14 s
        ' is shown from 9 s to 15 s.
        If OpenEditorMode = EditMediaTypeEnum.MediaLoop Then
            'Will auto extend beyond the loop but allow the user to extend or resize
            ZoomExecute(SmoothEditZoomModeEnum.Section)

        Else
            'Otherwise will display Loop plus a little extra
            WaveformDisplayView?.SetCurrentView(loopItem.Start.Subtract(TimeSpan.FromSeconds(1)), loopItem.Length.Add(TimeSpan.FromSeconds(2)))
        End If

    End Sub


    Public Property NudgeLoopStartLeftCommand As DelegateCommand(Of MediaLoopTiming)
    ''' <summary>
    ''' Disabled once the start is at or before the media start, since a further nudge would be
    ''' clamped anyway.
    ''' </summary>
    Private Function CanNudgeLoopStartLeft(loopItem As MediaLoopTiming) As Boolean
        If loopItem Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False

        If loopItem.Start <= _MediaItem.MediaLength.Start Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Moves the loop start earlier by 20 ms, or by 40 ms with either Shift key held. While the
    ''' item is playing, it restarts loop playback so the change can be heard.
    ''' </summary>
    Private Sub NudgeLoopStartLeft(loopItem As MediaLoopTiming)
        If loopItem Is Nothing Then Exit Sub
        If _MediaItem Is Nothing Then Exit Sub

        ' Playback state is captured before the start changes, so the restart decision reflects
        ' the state when the nudge began.
        Dim bPlaying = (_TransportStatus = SmoothEditTransportStatusEnum.PlayingMediaItem)
        Dim fNudgeSpeed As Single = -0.02F

        If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then fNudgeSpeed *= 2

        Dim newStartTime = loopItem.Start.Add(TimeSpan.FromSeconds(fNudgeSpeed))
        ' The clamp applies only when the media has a length. It keeps the start between the media
        ' start and the loop's own end. For example, a start of 0.01 s with a media start of 0
        ' becomes 0 rather than -0.01.
        If _MediaItem.MediaLength.HasLength Then
            newStartTime = ToRange(newStartTime, _MediaItem.MediaLength.Start, loopItem.End)
        End If
        loopItem.Start = newStartTime

        If bPlaying Then PlayLoop(loopItem)

        ' After the move, the enabled state of all four nudge directions may change, so each is
        ' refreshed.
        NudgeLoopStartLeftCommand.RaiseCanExecuteChanged()
        NudgeLoopStartRightCommand.RaiseCanExecuteChanged()
        NudgeLoopEndLeftCommand.RaiseCanExecuteChanged()
        NudgeLoopEndRightCommand.RaiseCanExecuteChanged()

    End Sub

    Public Property NudgeLoopStartRightCommand As DelegateCommand(Of MediaLoopTiming)
    ''' <summary>
    ''' Disabled once the loop start is at or past the media end. It does not compare against the
    ''' loop's own end.
    ''' </summary>
    Private Function CanNudgeLoopStartRight(loopItem As MediaLoopTiming) As Boolean
        If loopItem Is Nothing Then Return False
        If _MediaItem Is Nothing Then Return False

        If loopItem.Start >= _MediaItem.MediaLength.End Then Return False
        Return True
    End Function


#End Region

End Class
