' Connects the smooth edit window's timing editor panes to the waveform markers, and handles
' switching a media item's content type. Each timing editor's TimingChangedEvent refreshes one
' marker through UpdateMarker. MediaTimingEditorControl_SetTimingEvent first writes the current
' playback position or selection into a timing, then refreshes its marker the same way.
' UpdateMarker and UpdateMarkers write into the _AxEditor marker list in cart mode and otherwise
' redraw WaveformDisplayView; both honour InhibitUpdatingMarkers and hold
' _EditorMarkersBeingUpdated True while they run. The two content type commands share one
' can-execute rule, and selecting a type refuses to leave a type that already holds content.
Imports System.ComponentModel
Imports System.Drawing
Imports Prism.Commands
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports System.Windows
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports System.Windows.Threading
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.Localisation

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements IJogable

#Region "Timing Editor tabs"

    ''' <summary>
    ''' Declared WithEvents so the handler below can react to hook edits; each change redraws only
    ''' the hook marker, not the full set.
    ''' </summary>
    Private WithEvents _HookTimingEditor As MediaTimingEditor

    Public Property HookTimingEditor As MediaTimingEditor
        Get
            Return _HookTimingEditor
        End Get
        Private Set(value As MediaTimingEditor)
            ' The change test only runs once the field is set; while it is still Nothing the value
            ' is assigned and the notification raised every time, even when the new value is also
            ' Nothing.
            If _HookTimingEditor Is Nothing OrElse Not _HookTimingEditor.Equals(value) Then
                _HookTimingEditor = value
                NotifyPropertyChanged("HookTimingEditor")
            End If
        End Set
    End Property

    Private Sub _HookTimingEditor_TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _HookTimingEditor.TimingChangedEvent
        UpdateMarker(MediaItemTimingPointsEnum.HookInfo)
    End Sub

    Private WithEvents _LoopInfoTimingEditor As MediaTimingEditor

    Public Property LoopInfoTimingEditor As MediaTimingEditor
        Get
            Return _LoopInfoTimingEditor
        End Get
        Private Set(value As MediaTimingEditor)
            If _LoopInfoTimingEditor Is Nothing OrElse Not _LoopInfoTimingEditor.Equals(value) Then
                _LoopInfoTimingEditor = value
                NotifyPropertyChanged("LoopInfoTimingEditor")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passes the base LoopInfo id, which UpdateMarker reads as loop index 0, so only the first
    ''' loop's marker is refreshed from this editor.
    ''' </summary>
    Private Sub _LoopInfoTimingEditor_TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _LoopInfoTimingEditor.TimingChangedEvent
        UpdateMarker(MediaItemTimingPointsEnum.LoopInfo)
    End Sub

    Private WithEvents _ExtroTimingEditor As MediaTimingEditor

    Public Property ExtroTimingEditor As MediaTimingEditor
        Get
            Return _ExtroTimingEditor
        End Get
        Private Set(value As MediaTimingEditor)
            If _ExtroTimingEditor Is Nothing OrElse Not _ExtroTimingEditor.Equals(value) Then
                _ExtroTimingEditor = value
                NotifyPropertyChanged("ExtroTimingEditor")
            End If
        End Set
    End Property

    Private Sub _ExtroTimingEditor_TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _ExtroTimingEditor.TimingChangedEvent
        ' The extro editor drives the EndPoint marker, which UpdateMarker places at Extro.Start
        ' with zero length.
        UpdateMarker(MediaItemTimingPointsEnum.EndPoint)
    End Sub


    ''' <summary>
    ''' Same change test as the editor properties above, but this setter is public so the selection
    ''' can be changed from outside the class.
    ''' </summary>
    Public Property SelectedTimingEditor As MediaTimingEditor
        Get
            Return _SelectedTimingEditor
        End Get
        Set(value As MediaTimingEditor)
            If _SelectedTimingEditor Is Nothing OrElse Not _SelectedTimingEditor.Equals(value) Then
                _SelectedTimingEditor = value
                NotifyPropertyChanged("SelectedTimingEditor")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stamps the transport position into the sender's timing. It first works out three times
    ''' (currentPosition, start and endTime) from either the cart editor or the player. It then
    ''' writes one or two of them into the timing according to TimingParam, and finally redraws the
    ''' affected marker.
    ''' </summary>
    Private Sub MediaTimingEditorControl_SetTimingEvent(sender As MediaTimingEditorControl, e As EventArgs)
        If sender Is Nothing Then
            Exit Sub
        End If

        ' None of the branches below sets these when the player status is Ready, so in that case
        ' all three stay at their default of TimeSpan.Zero.
        Dim currentPosition As TimeSpan
        Dim start As TimeSpan
        Dim endTime As TimeSpan

        If _OpenEditorMode = EditMediaTypeEnum.CartEditor Then
            With _AxEditor.Editor
                ' When paused, or with no selection, all three times collapse to the playhead, so
                ' the Start/End case below sets a single side. Otherwise the selection's sample
                ' range is converted to times.
                If _TransportStatus = SmoothEditTransportStatusEnum.Paused Or Not .Position.Selected Then
                    currentPosition = _AxEditor.GetCurrentPosition()
                    start = currentPosition
                    endTime = currentPosition
                Else
                    start = _AxEditor.GetTimeFromSamples(.Position.StartSelect)
                    endTime = _AxEditor.GetTimeFromSamples(.Position.EndSelect)
                    currentPosition = _AxEditor.GetCurrentPosition
                End If
            End With
        Else
            With _Player
                If .State.Status <> MediaPlayerState.StatusEnum.Ready Then

                    ' smooth edit always initially creates a selection so it need to be honoured here
                    ' in this case we need to stop
                    If (_OpenEditorMode = EditMediaTypeEnum.SegueEditor) _
                        And Not (.State.Status = MediaPlayerState.StatusEnum.Playing) Then
                        ' In a stopped segue editor the waveform highlight gives the range,
                        ' clamped so a negative start becomes zero. For example, highlight start
                        ' 3s and length 2s give start 3s and end 5s when there is a selection, or
                        ' 3s for both when there is not.
                        With WaveformDisplayView

                            start = Max(.HighlightStartTime, TimeSpan.Zero)
                            If HasMediaSelection Then
                                endTime = Max(.HighlightStartTime + .HighlightLength, TimeSpan.Zero)
                            Else
                                endTime = start
                            End If

                        End With
                        currentPosition = Max(.State.PlayedTimeActual, TimeSpan.Zero)
                        ' if smooth edit then we want it as though we stopped the media to mark this position in it
                    Else
                        ' Playing, or a non-segue editor that isn't Ready: the played time,
                        ' clamped at zero, is used for all three values.
                        start = Max(.State.PlayedTimeActual, TimeSpan.Zero)
                        endTime = Max(.State.PlayedTimeActual, TimeSpan.Zero)
                        currentPosition = Max(.State.PlayedTimeActual, TimeSpan.Zero)
                    End If
                End If
            End With
        End If

        With sender.MediaTiming.Timing
            ' Single and Middle take only currentPosition and ignore any selection. It is clamped
            ' into OverallMediaLength when that is known and used as is when it is Nothing.
            Select Case sender.TimingParam
                Case TimingParamEnum.Single
                    If sender.MediaTiming.OverallMediaLength IsNot Nothing Then
                        .Start = ToRange(currentPosition, sender.MediaTiming.OverallMediaLength.Start, sender.MediaTiming.OverallMediaLength.End)
                    Else
                        .Start = currentPosition
                    End If

                Case TimingParamEnum.Middle
                    If sender.MediaTiming.OverallMediaLength IsNot Nothing Then
                        .Middle = ToRange(currentPosition, sender.MediaTiming.OverallMediaLength.Start, sender.MediaTiming.OverallMediaLength.End)
                    Else
                        .Middle = currentPosition
                    End If

                Case TimingParamEnum.Start, TimingParamEnum.End
                    ' The start point itself is never clamped to the overall length; every other
                    ' timing is, when a length is known.
                    If sender.MediaTiming.TimingType <> MediaItemTimingPointsEnum.StartPoint Then
                        If sender.MediaTiming.OverallMediaLength IsNot Nothing Then
                            start = ToRange(start, sender.MediaTiming.OverallMediaLength.Start, sender.MediaTiming.OverallMediaLength.End)
                            endTime = ToRange(endTime, sender.MediaTiming.OverallMediaLength.Start, sender.MediaTiming.OverallMediaLength.End)
                        End If
                    End If
                    ' Keeps this timing's start before it changes, so intro points that sat on the
                    ' old start point can follow it below.
                    Dim introStart As TimeSpan = .Start

                    ' A real range sets both ends at once. A zero-length one sets only the side
                    ' this control edits, so marking an end with no selection leaves the start
                    ' where it was.
                    If endTime <> start Then
                        .SetStartAndEnd(start, endTime)
                    Else
                        Select Case sender.TimingParam
                            Case TimingParamEnum.Start
                                .Start = start

                            Case TimingParamEnum.End
                                .End = endTime
                        End Select

                    End If

                    ' Intro points that coincided with the old start point move with it. For
                    ' example, old start 2s, new start 5s, intro start 2s and intro end 10s: the
                    ' end check fails and the Start check moves Intro.Start to 5s.
                    If sender.MediaTiming.TimingType = MediaItemTimingPointsEnum.StartPoint Then
                        ' The end check runs first and collapses the intro to a zero-length point
                        ' at the new start. The Start and Middle checks after it still compare
                        ' against the old start, so they only fire for values that SetStartAndEnd
                        ' left unchanged.
                        If MediaItem.Intro.End.Equals(introStart) Then
                            MediaItem.Intro.SetStartAndEnd(.Start, .Start)
                        End If
                        If MediaItem.Intro.Start.Equals(introStart) Then
                            MediaItem.Intro.Start = .Start
                        End If
                        If MediaItem.Intro.Middle.Equals(introStart) Then
                            MediaItem.Intro.Middle = .Start
                        End If

                        ' Called only for the start point, after the intro has followed it.
                        MediaItem.CheckTimings()
                    End If
            End Select

        End With

        ' The intro's middle has its own marker id, so a Middle edit of the intro redraws
        ' IntroMidTimingInfo rather than the intro range.
        If sender.MediaTiming.TimingType = MediaItemTimingPointsEnum.IntroTimingInfo And sender.TimingParam = TimingParamEnum.Middle Then
            ' set the intro middle marker instead
            UpdateMarker(MediaItemTimingPointsEnum.IntroMidTimingInfo)
        Else
            UpdateMarker(sender.MediaTiming.TimingType)
            Dispatcher.BeginInvoke(DirectCast(Sub()
                                              End Sub, [Delegate]))
        End If
    End Sub


    ''' <summary>
    ''' While True, both UpdateMarker and UpdateMarkers return immediately and markers keep their
    ''' old positions until a later call runs with the flag False.
    ''' </summary>
    Public Property InhibitUpdatingMarkers As Boolean
        Get
            Return _InhibitUpdatingMarkers
        End Get
        Set(value As Boolean)
            If Not _InhibitUpdatingMarkers.Equals(value) Then
                _InhibitUpdatingMarkers = value

                NotifyPropertyChanged("InhibitUpdatingMarkers")
            End If
        End Set

    End Property

    ''' <summary>
    ''' Redraws the marker for one timing type. In cart mode only that marker is added, moved or
    ''' removed in _AxEditor; in the other modes the whole waveform display is redrawn whatever the
    ''' type.
    ''' </summary>
    Private Sub UpdateMarker(timingType As MediaItemTimingPointsEnum)
        ___BRDebug.EnterMethod()

        If _InhibitUpdatingMarkers Then
            ___BRDebug.ExitMethod("update inhibited")
            Exit Sub
        End If

        ' _EditorUpdatingTiming names the timing the editor is currently writing, and that marker
        ' is not rewritten from the media item.
        If _EditorUpdatingTiming = timingType Then
            ___BRDebug.ExitMethod("editor marker is updating that item")
            ' we know the marker is up to date
            Exit Sub
        End If

        ' Stays True only while markers are written here, and is cleared again after the Select
        ' whichever branch ran.
        _EditorMarkersBeingUpdated = True
        Select Case _OpenEditorMode
            Case EditMediaTypeEnum.CartEditor
                With _AxEditor
                    Select Case timingType
                        ' The start point has no marker of its own, so nothing is drawn for it.
                        Case MediaItemTimingPointsEnum.StartPoint

                        Case MediaItemTimingPointsEnum.IntroTimingInfo
                            ' When SetToMarker returns 0 a new marker with this id, label and
                            ' colour is added. Either way, SetCurrentMarkerTo then writes the
                            ' intro's start and length into the current marker.
                            If .SetToMarker(MediaItemTimingPointsEnum.IntroTimingInfo) = 0 Then
                                .AddMarker("Intro", MediaItemTimingPointsEnum.IntroTimingInfo, ColorTranslator.ToOle(MyriadTimingColors.IntroWinforms))
                            End If
                            With _MediaItem
                                _AxEditor.SetCurrentMarkerTo(.Intro.Start, .Intro.Length)
                            End With
                        Case MediaItemTimingPointsEnum.IntroMidTimingInfo
                            If _AxEditor.SetToMarker(MediaItemTimingPointsEnum.IntroMidTimingInfo) = 0 Then
                                _AxEditor.AddMarker("IntroMid", MediaItemTimingPointsEnum.IntroMidTimingInfo, ColorTranslator.ToOle(MyriadTimingColors.IntroMidWinforms))
                            End If
                            With _MediaItem
                                _AxEditor.SetCurrentMarkerTo(.Intro.Middle, TimeSpan.Zero)
                            End With
                        Case MediaItemTimingPointsEnum.EndPoint
                            If .SetToMarker(MediaItemTimingPointsEnum.EndPoint) = 0 Then
                                .AddMarker("Extro", MediaItemTimingPointsEnum.EndPoint, ColorTranslator.ToOle(MyriadTimingColors.ExtroWinforms))
                            End If
                            With _MediaItem
                                _AxEditor.SetCurrentMarkerTo(.Extro.Start, TimeSpan.Zero)
                            End With
                        ' A hook without length has its marker deleted rather than drawn at zero
                        ' length.
                        Case MediaItemTimingPointsEnum.HookInfo
                            If _MediaItem.Hook.HasLength Then
                                If .SetToMarker(MediaItemTimingPointsEnum.HookInfo) = 0 Then
                                    .AddMarker("Hook", MediaItemTimingPointsEnum.HookInfo, ColorTranslator.ToOle(MyriadTimingColors.HookWinforms))
                                End If
                                With _MediaItem
                                    _AxEditor.SetCurrentMarkerTo(.Hook.Start, .Hook.Length)
                                End With

                            Else
                                .DeleteMarker(MediaItemTimingPointsEnum.HookInfo)
                            End If

                        ' Loop markers use ids LoopInfo to LoopInfo+999, and the offset is the
                        ' loop index. For example, LoopInfo+2 reads Loops(2) and is drawn only
                        ' when there are at least three loops; otherwise nothing happens and no
                        ' stale marker is removed.
                        Case MediaItemTimingPointsEnum.LoopInfo To MediaItemTimingPointsEnum.LoopInfo + 999
                            ' loop info
                            Dim loopIndex As Integer = timingType - MediaItemTimingPointsEnum.LoopInfo
                            If _MediaItem.Loops.Count > 0 And loopIndex <= (_MediaItem.Loops.Count - 1) Then
                                If .SetToMarker(timingType) = 0 Then
                                    .AddMarker("Loop", timingType, ColorTranslator.ToOle(MyriadTimingColors.LoopInfoWinforms))
                                End If
                                With _MediaItem.Loops(loopIndex)
                                    _AxEditor.SetCurrentMarkerTo(.Start, .Length, .Caption)

                                End With
                            End If

                        ' Same id scheme as loops, with the item title as the marker caption; an
                        ' index past the end of NowPlayingItems does nothing.
                        Case MediaItemTimingPointsEnum.NowPlayingInfo To MediaItemTimingPointsEnum.NowPlayingInfo + 999
                            ' now playing info
                            Dim itemIndex As Integer = timingType - MediaItemTimingPointsEnum.NowPlayingInfo
                            If _MediaItem.NowPlayingItems.Count > 0 And itemIndex <= (_MediaItem.NowPlayingItems.Count - 1) Then
                                If .SetToMarker(timingType) = 0 Then
                                    .AddMarker("Now Playing Item", timingType, ColorTranslator.ToOle(MyriadTimingColors.NowPlayingInfoWinforms))
                                End If
                                With _MediaItem.NowPlayingItems(itemIndex)
                                    _AxEditor.SetCurrentMarkerTo(.Start, .Length, .ItemTitle)
                                End With
                            End If
                    End Select
                End With

            ' Outside cart mode every timing type leads to the same full waveform redraw.
            Case Else
                ' segue or sweeper

                WaveformDisplayView.UpdateDisplay(True)

        End Select

        _EditorMarkersBeingUpdated = False

        ___BRDebug.ExitMethod()
    End Sub

    ''' <summary>
    ''' Update all markers according to the current values of the IJogables
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub UpdateMarkers()
        ___BRDebug.EnterMethod()

        If _InhibitUpdatingMarkers Then
            ___BRDebug.ExitMethod("update inhibited")
            Exit Sub
        End If

        ' Full refresh of every marker from the current media item, guarded by the same inhibit
        ' flag and busy flag as UpdateMarker.
        _EditorMarkersBeingUpdated = True
        Select Case _OpenEditorMode
            Case EditMediaTypeEnum.CartEditor
                With _AxEditor
                    ' With no audio, every marker is removed by deleting the highest-numbered one
                    ' until the list is empty, and none are added.
                    If _MediaItem.TotalLength <= TimeSpan.Zero Then
                        ' just remove Markers as there are none
                        With .Editor.Markers
                            While .Count <> 0
                                .Num = .Count
                                .Delete()
                            End While
                        End With

                    Else


                        ' The intro, intro middle and extro markers are created if absent and
                        ' repositioned on every call; the hook follows the same has-length rule as
                        ' UpdateMarker.
                        If .SetToMarker(MediaItemTimingPointsEnum.IntroTimingInfo) = 0 Then
                            .AddMarker("Intro", MediaItemTimingPointsEnum.IntroTimingInfo, ColorTranslator.ToOle(MyriadTimingColors.IntroWinforms))
                        End If
                        With _MediaItem
                            _AxEditor.SetCurrentMarkerTo(.Intro.Start, .Intro.Length)
                        End With

                        If .SetToMarker(MediaItemTimingPointsEnum.IntroMidTimingInfo) = 0 Then
                            .AddMarker("IntroMid", MediaItemTimingPointsEnum.IntroMidTimingInfo, ColorTranslator.ToOle(MyriadTimingColors.IntroMidWinforms))
                        End If
                        With _MediaItem
                            _AxEditor.SetCurrentMarkerTo(.Intro.Middle, TimeSpan.Zero)
                        End With


                        If .SetToMarker(MediaItemTimingPointsEnum.EndPoint) = 0 Then
                            .AddMarker("Extro", MediaItemTimingPointsEnum.EndPoint, ColorTranslator.ToOle(MyriadTimingColors.ExtroWinforms))
                        End If
                        With _MediaItem
                            _AxEditor.SetCurrentMarkerTo(.Extro.Start, TimeSpan.Zero)
                        End With

                        ' hook info
                        If _MediaItem.Hook.HasLength Then
                            If .SetToMarker(MediaItemTimingPointsEnum.HookInfo) = 0 Then
                                .AddMarker("Hook", MediaItemTimingPointsEnum.HookInfo, ColorTranslator.ToOle(MyriadTimingColors.HookWinforms))
                            End If
                            With _MediaItem
                                _AxEditor.SetCurrentMarkerTo(.Hook.Start, .Hook.Length)
                            End With
                        Else
                            .DeleteMarker(MediaItemTimingPointsEnum.HookInfo)
                        End If

                        ' loop info
                        For i As Integer = 0 To _MediaItem.Loops.Count - 1
                            ' Loop markers get contiguous ids from LoopInfo, one per loop in list
                            ' order.
                            Dim j As Integer = MediaItemTimingPointsEnum.LoopInfo + i
                            If .SetToMarker(j) = 0 Then
                                .AddMarker("Loop", j, ColorTranslator.ToOle(MyriadTimingColors.LoopInfoWinforms))
                            End If
                            With _MediaItem.Loops(i)
                                _AxEditor.SetCurrentMarkerTo(.Start, .Length, .Caption)

                            End With
                        Next

                        ' remove any loops that are not there
                        For k As Integer = MediaItemTimingPointsEnum.LoopInfo + _MediaItem.Loops.Count To MediaItemTimingPointsEnum.LoopInfo + 999
                            ' Deletes left-over loop markers above the current count and stops at
                            ' the first id with no marker, so the ids must be contiguous. For
                            ' example, with 2 loops after 4: ids +2 and +3 are deleted, +4 fails
                            ' and the loop ends.
                            If Not .DeleteMarker(k) Then
                                Exit For
                            End If
                        Next


                        ' now playing info items
                        For i As Integer = 0 To _MediaItem.NowPlayingItems.Count - 1
                            ' Now-playing markers follow the same contiguous-id pattern as loops,
                            ' captioned with each item's title.
                            Dim j As Integer = MediaItemTimingPointsEnum.NowPlayingInfo + i
                            If .SetToMarker(j) = 0 Then
                                .AddMarker("NowPlayingItem", j, ColorTranslator.ToOle(MyriadTimingColors.NowPlayingInfoWinforms))
                            End If
                            With _MediaItem.NowPlayingItems(i)
                                _AxEditor.SetCurrentMarkerTo(.Start, .Length, .ItemTitle)
                            End With
                        Next

                        ' remove any that are not there
                        For k As Integer = MediaItemTimingPointsEnum.NowPlayingInfo + _MediaItem.NowPlayingItems.Count To MediaItemTimingPointsEnum.NowPlayingInfo + 999
                            ' Same stop-at-first-gap cleanup as for loops.
                            If Not .DeleteMarker(k) Then
                                Exit For
                            End If
                        Next
                    End If
                End With
            ' In segue or sweeper mode a single full redraw stands in for all per-marker work.
            Case Else
                ' segue or sweeper

                WaveformDisplayView.UpdateDisplay(True)

        End Select
        _EditorMarkersBeingUpdated = False

        ___BRDebug.ExitMethod()

    End Sub



#End Region

#Region "Java API Functionality"

#End Region
#Region "Content type"

#Region "new content type command"

    ''' <summary>
    ''' Takes a nullable content type; its can-execute rule is CanExecuteNewContentType below.
    ''' </summary>
    Public ReadOnly Property NewContentTypeCommand As DelegateCommand(Of MediaContentTypesEnum?)
        Get
            Return _NewContentTypeCommand
        End Get
    End Property

    ''' <summary>
    ''' Disabled while loading, while the editor is doing an action, or while working. Otherwise
    ''' only a missing edit permission can disable it.
    ''' </summary>
    Private Function CanExecuteNewContentType(newContentType As MediaContentTypesEnum?) As Boolean
        If IsLoading Then
            Return False
        ElseIf _EditorDoingAction Then
            Return False
        ElseIf _IsWorking Then
            Return False
        Else
            ' A null type skips the permission check. When the user or permission objects are
            ' missing the command stays enabled; only an explicit CanEditMediaItemDetails of False
            ' disables it.
            If newContentType IsNot Nothing Then
                If CurrentUser?.MyriadPermissions?.MediaItems IsNot Nothing Then
                    If Not CurrentUser.MyriadPermissions.MediaItems.CanEditMediaItemDetails Then
                        Return False
                    End If
                End If
            End If
            Return True
        End If
    End Function
#End Region

#Region "select content type command"

    Public ReadOnly Property SelectContentTypeCommand As DelegateCommand(Of MediaContentTypesEnum?)
        Get
            Return _SelectContentTypeCommand
        End Get
    End Property

    Private Function CanExecuteSelectContentType(newContentType As MediaContentTypesEnum?) As Boolean
        ' Shares the new-content-type rule, so both commands enable and disable together.
        Return CanExecuteNewContentType(newContentType)
    End Function


    ''' <summary>
    ''' Switches the media item's content type, refusing when the current type already holds content
    ''' that the switch would orphan, and showing an error box in that case.
    ''' </summary>
    Private Sub ExecuteSelectContentType(newContentType As MediaContentTypesEnum?)
        If MediaItem Is Nothing Then
            Exit Sub
        End If

        ' A null argument means Audio, so Audio is also the type that is compared against the
        ' current one below.
        If newContentType Is Nothing Then newContentType = MediaContentTypesEnum.Audio
        If MediaItem.ContentType = newContentType Then
            Exit Sub
        End If

        ' check if we can move
        Select Case MediaItem.ContentType
            ' Audio can't be left once content is loaded. In cart mode that means a positive total
            ' length in the editor; in segue mode it means a player that reports content. Other
            ' editor modes are not checked.
            Case MediaContentTypesEnum.Audio ' media - if loaded we can't go away
                If _OpenEditorMode = EditMediaTypeEnum.CartEditor Then
                    If _AxEditor.GetTotalLength > TimeSpan.Zero Then
                        MessageBox.Show(My.Resources.PlayoutStringResources.CannotChangeContentTypeIfAudioAddedText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                ElseIf _OpenEditorMode = EditMediaTypeEnum.SegueEditor Then
                    If _Player?.State IsNot Nothing Then
                        If _Player.State.HasContent Then
                            MessageBox.Show(My.Resources.PlayoutStringResources.CannotChangeContentTypeIfAudioAddedText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Error)
                            Exit Sub
                        End If
                    End If
                End If

            Case MediaContentTypesEnum.VideoStream
                ' A user stream blocks the change once a stream is selected; any other stream
                ' blocks it once a URL is set.
                If ViewModel.IsUserStream Then
                    ' we must be able to leave this content type
                    If ViewModel.SelectedUserStreamInfo IsNot Nothing Then
                        MessageBox.Show(My.Resources.PlayoutStringResources.CannotChangeContentTypeStreamSetText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                Else
                    ' Visual Basic string comparison treats Nothing as an empty string, so > "" is
                    ' True only for a non-empty value; the same holds for the checks below.
                    If ViewModel.StreamURL > "" Then
                        MessageBox.Show(My.Resources.PlayoutStringResources.CannotChangeContentTypeStreamSetText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Error)
                        Exit Sub
                    End If
                End If

            Case MediaContentTypesEnum.Lyric ' we cannot go away from this detail type if there is any data
                ' Lyric items are blocked while a media location is set.
                If ViewModel.MediaItem.MediaLocation > "" Then
                    MessageBox.Show(My.Resources.PlayoutStringResources.YouCannotChangeContentTypeBecauseThisMediaItemAssociatedWithFileText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Error)
                    Exit Sub
                End If
            Case MediaContentTypesEnum.Command
                ' Command items are blocked while any command text is present.
                If MediaItem.CommandText > "" Then
                    MessageBox.Show(My.Resources.PlayoutStringResources.CannotChangeContentTypeAlreadyHasCommandsText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Error)
                    Exit Sub
                End If
        End Select


        ' Reached only when no guard above fired; current types outside the four cases pass with
        ' no check.
        NewContentTypeAsync(newContentType)
        Exit Sub

    End Sub

#End Region

#End Region

End Class
