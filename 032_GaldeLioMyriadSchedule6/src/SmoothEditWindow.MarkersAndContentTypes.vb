' Keeps the timing markers of the media item being edited in step with either the audio editor or
' the waveform display, and handles changes to the item's content type. When a timing editor
' control asks to set a time, MediaTimingEditorControl_SetTimingEvent reads the playhead or
' selection from whichever surface is open and writes it into that control's timing. It then calls
' UpdateMarker to redraw only the affected marker, while UpdateMarkers rebuilds the whole set.
' Both redraw methods do nothing while InhibitUpdatingMarkers is set, and both hold
' _EditorMarkersBeingUpdated true while they run. The content-type commands are blocked during
' loading or busy states, and they refuse a change that would leave existing audio, stream or
' command content behind.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports Prism.Commands

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IJogable

    ''' <summary>
    ''' Turns the current playhead or selection into a new value for whichever timing parameter the
    ''' sending control edits, then redraws the matching marker.
    ''' </summary>
    Private Sub MediaTimingEditorControl_SetTimingEvent(sender As MediaTimingEditorControl, e As EventArgs)
        If sender Is Nothing Then Return
        ' TimeSpan Nothing is TimeSpan.Zero, so when the player is stopped in a non-audio mode all
        ' three values stay zero and zero is what gets written. markerStart and markerEnd feed
        ' Start/End edits, and newTime feeds Position/Middle edits.
        Dim markerStart As TimeSpan = Nothing
        Dim markerEnd As TimeSpan = Nothing
        Dim newTime As TimeSpan = Nothing
        Select Case _OpenEditorMode
            Case EditMediaTypeEnum.Audio
                Dim Editor = _AxEditor.Editor
                ' While playing, or with no selection, both marker ends collapse onto the
                ' playhead, so the Start/End branch below sees equal values and moves only the
                ' edited point.
                If _TransportStatus = SmoothEditTransportStatusEnum.Playing Or Editor.Position.Selected = False Then
                    newTime = _AxEditor.GetCurrentPosition
                    markerStart = newTime
                    markerEnd = newTime
                Else
                    ' A selection is held in samples and must be converted to time; newTime still
                    ' follows the playhead so Position/Middle edits ignore the selection.
                    markerStart = _AxEditor.GetTimeFromSamples(Editor.Position.StartSelect)
                    markerEnd = _AxEditor.GetTimeFromSamples(Editor.Position.EndSelect)
                    newTime = _AxEditor.GetCurrentPosition
                End If
            Case Else
                With _Player
                    If .State.Status <> MediaPlayerState.StatusEnum.Stopped Then
                        ' Only video that is not in the Doing state takes its range from the
                        ' waveform highlight; every other case uses the played time for all three
                        ' values.
                        If _OpenEditorMode = EditMediaTypeEnum.Video And .State.Status <> MediaPlayerState.StatusEnum.Doing Then
                            With WaveFormDisplay
                                ' Max against TimeSpan.Zero keeps a negative highlight or played
                                ' time from being written as a marker.
                                markerStart = Max(.HighlightStartTime, TimeSpan.Zero)
                                If HasMediaSelection Then
                                    ' The end is the highlight start plus its length, e.g. a
                                    ' highlight starting at 10s and lasting 4s gives 10s to 14s.
                                    markerEnd = Max(.HighlightStartTime + .HighlightLength, TimeSpan.Zero)
                                Else
                                    markerEnd = markerStart
                                End If
                            End With
                            newTime = Max(.State.PlayedTimeActual, TimeSpan.Zero)
                        Else
                            markerStart = Max(.State.PlayedTimeActual, TimeSpan.Zero)
                            markerEnd = Max(.State.PlayedTimeActual, TimeSpan.Zero)
                            newTime = Max(.State.PlayedTimeActual, TimeSpan.Zero)
                        End If
                    End If
                End With
        End Select

        With sender.MediaTiming.Timing
            Select Case sender.TimingParam
                Case TimingParamEnum.Position
                    If sender.MediaTiming.OverallMediaLength IsNot Nothing Then
                        ' When the overall media length is known, ToRange bounds the playhead by
                        ' its Start and End before it is stored.
                        .Start = ToRange(newTime, sender.MediaTiming.OverallMediaLength.Start, sender.MediaTiming.OverallMediaLength.End)
                    Else
                        .Start = newTime
                    End If
                Case TimingParamEnum.Middle
                    If sender.MediaTiming.OverallMediaLength IsNot Nothing Then
                        .Middle = ToRange(newTime, sender.MediaTiming.OverallMediaLength.Start, sender.MediaTiming.OverallMediaLength.End)
                    Else
                        .Middle = newTime
                    End If
                Case TimingParamEnum.Start, TimingParamEnum.End
                    ' Loop markers are not passed through ToRange; every other timing type is
                    ' bounded by the overall media length when one exists.
                    If sender.MediaTiming.TimingType <> MediaItemTimingPointsEnum.LoopMarker Then
                        If sender.MediaTiming.OverallMediaLength IsNot Nothing Then
                            markerStart = ToRange(markerStart, sender.MediaTiming.OverallMediaLength.Start, sender.MediaTiming.OverallMediaLength.End)
                            markerEnd = ToRange(markerEnd, sender.MediaTiming.OverallMediaLength.Start, sender.MediaTiming.OverallMediaLength.End)
                        End If
                    End If
                    ' The start is captured before any change so intro points that sat on the old
                    ' loop start can be moved with it below.
                    Dim oldStart As TimeSpan = sender.MediaTiming.Timing.Start
                    ' A real range sets both ends in one call; a single point changes only the
                    ' edited end, e.g. editing End with the playhead at 30s sets End to 30s and
                    ' leaves Start alone.
                    If markerEnd <> markerStart Then
                        sender.MediaTiming.Timing.SetStartAndEnd(markerStart, markerEnd)
                    Else
                        Select Case sender.TimingParam
                            Case TimingParamEnum.Start
                                sender.MediaTiming.Timing.Start = markerStart
                            Case TimingParamEnum.End
                                sender.MediaTiming.Timing.End = markerEnd
                        End Select
                    End If
                    ' Any intro point equal to the old loop start follows the loop to its new
                    ' start, e.g. a loop moved from 5s to 8s with Intro End at 5s collapses the
                    ' intro to 8s–8s. CheckTimings then runs over the item.
                    If sender.MediaTiming.TimingType = MediaItemTimingPointsEnum.LoopMarker Then
                        If MediaItem.Intro.End.Equals(oldStart) Then MediaItem.Intro.SetStartAndEnd(.Start, .Start)
                        If MediaItem.Intro.Start.Equals(oldStart) Then MediaItem.Intro.Start = .Start
                        If MediaItem.Intro.Middle.Equals(oldStart) Then MediaItem.Intro.Middle = .Start
                        MediaItem.CheckTimings()
                    End If
            End Select
        End With
        ' Editing the middle of the intro-end timing redraws the intro-mid marker instead.
        ' Otherwise the control's own marker is redrawn, and focus is queued on the dispatcher so
        ' it is given back after this handler finishes.
        If sender.MediaTiming.TimingType = MediaItemTimingPointsEnum.IntroEndMarker And
            sender.TimingParam = TimingParamEnum.Middle Then
            UpdateMarker(MediaItemTimingPointsEnum.IntroMidMarker)
        Else
            UpdateMarker(sender.MediaTiming.TimingType)
            Dispatcher.BeginInvoke(Sub() sender.Focus())
        End If
    End Sub

    ''' <summary>
    ''' The setter raises PropertyChanged only when the value actually changes; while it is True,
    ''' UpdateMarker and UpdateMarkers return without touching any marker.
    ''' </summary>
    Public Property InhibitUpdatingMarkers As Boolean
        Get
            Return _InhibitUpdatingMarkers
        End Get
        Set(value As Boolean)
            If _InhibitUpdatingMarkers.Equals(value) Then Return
            _InhibitUpdatingMarkers = value
            NotifyPropertyChanged(NameOf(InhibitUpdatingMarkers))
        End Set
    End Property

    ''' <summary>
    ''' Redraws one marker from the media item's current timings. Audio mode writes to the editor's
    ''' marker list, and every other mode repaints the whole waveform display.
    ''' </summary>
    Private Sub UpdateMarker(timingType As MediaItemTimingPointsEnum)
        EnterMethod()
        If _InhibitUpdatingMarkers Then
            ExitMethod("update inhibited")
            Return
        End If

        ' When the editor itself is already changing this timing type, the marker is left alone so
        ' the value is not written back into the edit in progress.
        If _EditorUpdatingTiming = timingType Then
            ExitMethod("editor marker is updating that item")
            Return
        End If

        ' This flag is True only while markers are being rewritten here and is cleared again once
        ' the Select finishes.
        _EditorMarkersBeingUpdated = True
        Select Case _OpenEditorMode
            Case EditMediaTypeEnum.Audio
                With Me._AxEditor
                    Select Case timingType
                        Case MediaItemTimingPointsEnum.IntroEndMarker
                            ' For each marker id SetToMarker is called first; a result of 0 leads
                            ' to AddMarker creating it with its label and OLE colour, and
                            ' SetCurrentMarkerTo then writes its start and length.
                            If .SetToMarker(MediaItemTimingPointsEnum.IntroEndMarker) = 0 Then
                                .AddMarker("Intro", MediaItemTimingPointsEnum.IntroEndMarker, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.IntroWinforms))
                            End If
                            With _MediaItem
                                _AxEditor.SetCurrentMarkerTo(.Intro.Start, .Intro.Length)
                            End With
                        Case MediaItemTimingPointsEnum.IntroMidMarker
                            If _AxEditor.SetToMarker(MediaItemTimingPointsEnum.IntroMidMarker) = 0 Then
                                _AxEditor.AddMarker("IntroMid", MediaItemTimingPointsEnum.IntroMidMarker, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.IntroMidWinforms))
                            End If
                            With _MediaItem
                                ' Intro middle and extro start are single points, so they are
                                ' written with zero length.
                                _AxEditor.SetCurrentMarkerTo(.Intro.Middle, TimeSpan.Zero)
                            End With
                        Case MediaItemTimingPointsEnum.ExtroStartMarker
                            If .SetToMarker(MediaItemTimingPointsEnum.ExtroStartMarker) = 0 Then
                                .AddMarker("Extro", MediaItemTimingPointsEnum.ExtroStartMarker, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.ExtroWinforms))
                            End If
                            With _MediaItem
                                _AxEditor.SetCurrentMarkerTo(.Extro.Start, TimeSpan.Zero)
                            End With
                        Case MediaItemTimingPointsEnum.HookMarker
                            ' A hook with no length has no marker, so any existing hook marker is
                            ' removed instead of being redrawn.
                            If _MediaItem.Hook.HasLength Then
                                If .SetToMarker(MediaItemTimingPointsEnum.HookMarker) = 0 Then
                                    .AddMarker("Hook", MediaItemTimingPointsEnum.HookMarker, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.HookWinforms))
                                End If
                                With _MediaItem
                                    _AxEditor.SetCurrentMarkerTo(.Hook.Start, .Hook.Length)
                                End With
                            Else
                                .DeleteMarker(MediaItemTimingPointsEnum.HookMarker)
                            End If
                        ' Ids 1000–1999 address loops by offset, e.g. 1003 maps to Loops(3); an id
                        ' past the end of the list changes nothing.
                        Case 1000 To 1999
                            Dim loopIndex As Integer = timingType - 1000
                            If _MediaItem.Loops.Count > 0 And loopIndex <= (_MediaItem.Loops.Count - 1) Then
                                If .SetToMarker(timingType) = 0 Then
                                    .AddMarker("Loop", timingType, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.LoopInfoWinforms))
                                End If

                                With _MediaItem.Loops(loopIndex)
                                    _AxEditor.SetCurrentMarkerTo(.Start, .Length, .Caption)
                                End With
                            End If
                        ' Ids 2000–2999 address now-playing items the same way, and each one is
                        ' captioned with its ItemTitle.
                        Case 2000 To 2999
                            Dim loopIndex As Integer = timingType - 2000
                            If _MediaItem.NowPlayingItems.Count > 0 And loopIndex <= (_MediaItem.NowPlayingItems.Count - 1) Then
                                If .SetToMarker(timingType) = 0 Then
                                    .AddMarker("Now Playing Item", timingType, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.NowPlayingInfoWinforms))
                                End If

                                With _MediaItem.NowPlayingItems(loopIndex)
                                    _AxEditor.SetCurrentMarkerTo(.Start, .Length, .ItemTitle)
                                End With
                            End If
                    End Select
                End With
            ' Non-audio modes draw markers as part of the waveform display, so the whole display
            ' is refreshed.
            Case Else
                WaveFormDisplay.UpdateDisplay(True)
        End Select
        _EditorMarkersBeingUpdated = False
        ExitMethod()
    End Sub

    ''' <summary>
    ''' Rebuilds every audio-editor marker from the media item, adding missing ones and deleting
    ''' stale loop, now-playing and hook markers; other modes repaint the waveform display.
    ''' </summary>
    Friend Sub UpdateMarkers()
        EnterMethod()

        If _InhibitUpdatingMarkers Then
            ExitMethod("update inhibited")
            Return
        End If

        _EditorMarkersBeingUpdated = True
        Select Case _OpenEditorMode
            Case EditMediaTypeEnum.Audio
                With Me._AxEditor
                    ' With no media length every marker is cleared; the While loop runs as long as
                    ' Count is non-zero.
                    If _MediaItem.TotalLength <= TimeSpan.Zero Then
                        With _AxEditor.Editor.Markers
                            While .Count
                                ' Num is pointed at the last marker on each pass, so markers are
                                ' deleted from the end until Count reaches 0.
                                .Num = .Count
                                .Delete()
                            End While
                        End With
                    Else

                        If .SetToMarker(MediaItemTimingPointsEnum.IntroEndMarker) = 0 Then
                            .AddMarker("Intro", MediaItemTimingPointsEnum.IntroEndMarker, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.IntroWinforms))
                        End If

                        Dim markerToDelete As Integer
                        With _MediaItem
                            _AxEditor.SetCurrentMarkerTo(.Intro.Start, .Intro.Length)
                        End With

                        If .SetToMarker(MediaItemTimingPointsEnum.IntroMidMarker) = 0 Then
                            .AddMarker("IntroMid", MediaItemTimingPointsEnum.IntroMidMarker, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.IntroMidWinforms))
                        End If

                        With _MediaItem
                            _AxEditor.SetCurrentMarkerTo(.Intro.Middle, TimeSpan.Zero)
                        End With

                        If .SetToMarker(MediaItemTimingPointsEnum.ExtroStartMarker) = 0 Then
                            .AddMarker("Extro", MediaItemTimingPointsEnum.ExtroStartMarker, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.ExtroWinforms))
                        End If

                        With _MediaItem
                            _AxEditor.SetCurrentMarkerTo(.Extro.Start, TimeSpan.Zero)
                        End With

                        If _MediaItem.Hook.HasLength Then
                            If .SetToMarker(MediaItemTimingPointsEnum.HookMarker) = 0 Then
                                .AddMarker("Hook", MediaItemTimingPointsEnum.HookMarker, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.HookWinforms))
                            End If
                            With _MediaItem
                                _AxEditor.SetCurrentMarkerTo(.Hook.Start, .Hook.Length)
                            End With
                        Else
                            .DeleteMarker(MediaItemTimingPointsEnum.HookMarker)
                        End If
                        ' Loop markers are numbered from 1000 upward in list order, matching the
                        ' offsets UpdateMarker uses.
                        For i = 0 To _MediaItem.Loops.Count - 1
                            Dim markerNumber As Integer = 1000 + i
                            If .SetToMarker(markerNumber) = 0 Then
                                .AddMarker("Loop", markerNumber, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.LoopInfoWinforms))
                            End If

                            With _MediaItem.Loops(i)
                                _AxEditor.SetCurrentMarkerTo(.Start, .Length, .Caption)
                            End With
                        Next

                        ' Deletes loop markers left over from a longer list, e.g. 2 loops after 4
                        ' deletes 1002 and 1003; the scan stops at the first id for which
                        ' DeleteMarker returns False.
                        markerToDelete = 1000 + _MediaItem.Loops.Count
                        While markerToDelete <= 1999
                            If Not .DeleteMarker(markerToDelete) Then Exit While
                            markerToDelete += 1
                        End While

                        ' Now-playing markers follow the same pattern from 2000, captioned with
                        ' each item's title.
                        For i = 0 To _MediaItem.NowPlayingItems.Count - 1
                            Dim markerNumber As Integer = 2000 + i
                            If .SetToMarker(markerNumber) = 0 Then
                                .AddMarker("NowPlayingItem", markerNumber, System.Drawing.ColorTranslator.ToOle(MyriadTimingColors.NowPlayingInfoWinforms))
                            End If

                            With _MediaItem.NowPlayingItems(i)
                                _AxEditor.SetCurrentMarkerTo(.Start, .Length, .ItemTitle)
                            End With
                        Next

                        ' Trailing now-playing marker ids are removed the same way, stopping at
                        ' the first id that is not deleted.
                        markerToDelete = 2000 + _MediaItem.NowPlayingItems.Count
                        While markerToDelete <= 2999
                            If Not .DeleteMarker(markerToDelete) Then Exit While
                            markerToDelete += 1
                        End While
                    End If
                End With
            Case Else
                WaveFormDisplay.UpdateDisplay(True)
        End Select
        _EditorMarkersBeingUpdated = False

        ExitMethod()
    End Sub

    Public ReadOnly Property NewContentTypeCommand As DelegateCommand(Of MediaContentTypesEnum?)
        Get
            Return _NewContentTypeCommand
        End Get
    End Property
    ''' <summary>
    ''' Disabled while loading, during an editor action or while working. Only Normal is checked
    ''' against the user's media-item permissions, and it is allowed when no permission object is
    ''' present. A Nothing argument compares as Nothing, so the If is skipped and the result is
    ''' True.
    ''' </summary>
    Private Function CanExecuteNewContentType(newContentType As MediaContentTypesEnum?) As Boolean
        If IsLoading Then Return False
        If _EditorDoingAction Then Return False
        If _IsWorking Then Return False

        If newContentType = MediaContentTypesEnum.Normal Then
            If CurrentUser?.MyriadPermissions?.MediaItems IsNot Nothing Then
                If Not CurrentUser.MyriadPermissions.MediaItems.CanEditMediaItemDetails(newContentType) Then
                    Return False
                End If
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Repeats the busy checks because Execute can be reached without CanExecute. Nothing means
    ''' Normal, and choosing Normal also runs ImportFileCommand right after setting the type.
    ''' </summary>
    Private Sub NewContentType(newContentType As MediaContentTypesEnum?)
        If MediaItem Is Nothing Then Return
        If IsLoading Then Return
        If _EditorDoingAction Then Return
        If _IsWorking Then Return
        If newContentType Is Nothing Then newContentType = MediaContentTypesEnum.Normal
        Select Case newContentType
            Case MediaContentTypesEnum.Normal
                MediaItem.ContentType = CType(newContentType, MediaContentTypesEnum)
                ImportFileCommand.Execute()
            Case Else
                MediaItem.ContentType = CType(newContentType, MediaContentTypesEnum)
        End Select
    End Sub

    Public ReadOnly Property SelectContentTypeCommand As DelegateCommand(Of MediaContentTypesEnum?)
        Get
            Return _SelectContentTypeCommand
        End Get
    End Property
    ''' <summary>
    ''' Selecting a type obeys the same enable rules as creating one.
    ''' </summary>
    Private Function CanExecuteSelectContentType(newContentType As MediaContentTypesEnum?) As Boolean
        Return CanExecuteNewContentType(newContentType)
    End Function
    ''' <summary>
    ''' Nothing means Unassigned, and picking the current type does nothing. Otherwise the current
    ''' type decides whether it may be left: Normal with audio or video content, UserStream with a
    ''' stream location, or Text with commands shows a message and keeps the type.
    ''' </summary>
    Private Sub ExecuteSelectContentType(newContentType As MediaContentTypesEnum?)
        If MediaItem Is Nothing Then Return
        If newContentType Is Nothing Then newContentType = MediaContentTypesEnum.Unassigned
        With MediaItem
            If .ContentType = CType(newContentType, MediaContentTypesEnum) Then Return
            Select Case .ContentType
                Case MediaContentTypesEnum.Normal
                    ' Audio counts as present when the editor reports a total length above zero;
                    ' for video the player state must report HasContent.
                    If OpenEditorMode = EditMediaTypeEnum.Audio AndAlso _AxEditor.GetTotalLength > TimeSpan.Zero Then
                        MessageBox.Show("You cannot change the content type if audio has been added, you will need to delete the audio and re-save before trying again.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Return
                    End If
                    If OpenEditorMode = EditMediaTypeEnum.Video Then
                        With _Player
                            If .State IsNot Nothing Then
                                If .State.HasContent Then
                                    MessageBox.Show("You cannot change the content type if audio has been added, you will need to delete the audio and re-save before trying again.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                    Return
                                End If
                            End If
                        End With
                    End If
                Case MediaContentTypesEnum.UserStream
                    ' A user stream is blocked by a selected stream info, and any other stream by
                    ' a non-empty URL; in VB a Nothing string compares as empty, so a null URL
                    ' passes.
                    If ViewModel.IsUserStream Then
                        If ViewModel.SelectedUserStreamInfo IsNot Nothing Then
                            MessageBox.Show("You cannot change the content type because this media item has a stream location set.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Return
                        End If
                    Else
                        If ViewModel.StreamURL > "" Then
                            MessageBox.Show("You cannot change the content type because this media item has a stream location set.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Return
                        End If
                    End If
                Case MediaContentTypesEnum.Text
                    ' The > "" test is true for any non-empty command text and false for Nothing
                    ' or an empty string.
                    If MediaItem.CommandText > "" Then
                        MessageBox.Show("You cannot change the content type because this media item already has Commands.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Return
                    End If
            End Select
            .ContentType = CType(newContentType, MediaContentTypesEnum)
        End With
    End Sub
    ''' <summary>
    ''' Builds a new list on every read, in the order GetValues returns the enum values. Only the
    ''' six types named in the Cases are offered, so Unassigned and any other member are left out.
    ''' </summary>
    Public ReadOnly Property AvailableContentTypes As List(Of EnumerationExtension.EnumerationMember)
        Get
            Dim results = New List(Of EnumerationExtension.EnumerationMember)

            For Each value In [Enum].GetValues(GetType(MediaContentTypesEnum))
                Select Case CType(value, MediaContentTypesEnum)
                    Case MediaContentTypesEnum.Normal,
                         MediaContentTypesEnum.UserStream
                        results.Add(New EnumerationExtension.EnumerationMember(value))
                    Case MediaContentTypesEnum.Audio,
                         MediaContentTypesEnum.Video,
                         MediaContentTypesEnum.Image
                        results.Add(New EnumerationExtension.EnumerationMember(value))
                    Case MediaContentTypesEnum.Text
                        results.Add(New EnumerationExtension.EnumerationMember(value))
                End Select
            Next
            Return results
        End Get
    End Property
    ''' <summary>
    ''' WithEvents lets Handles clauses follow whichever view model is assigned. The setter skips
    ''' only when the current value is non-null and equal, so assigning Nothing over Nothing still
    ''' raises the notification.
    ''' </summary>
    Private WithEvents _RelatedMediaItemsViewModel As MediaItemsViewModel
    Public Property RelatedMediaItemsViewModel As MediaItemsViewModel
        Get
            Return _RelatedMediaItemsViewModel
        End Get
        Private Set(value As MediaItemsViewModel)
            If _RelatedMediaItemsViewModel IsNot Nothing AndAlso _RelatedMediaItemsViewModel.Equals(value) Then Return
            _RelatedMediaItemsViewModel = value
            NotifyPropertyChanged(NameOf(RelatedMediaItemsViewModel))
        End Set
    End Property
End Class
