' Ends the sounds still finishing after playout has moved on, requests split break and group
' lengths from a split manager connection, and retries the mark-done queue on a timer. Both
' completing-item methods read a snapshot from CompletingItems and send media items to their
' engine player, found by media ID and log reference. Any other item is faded or closed through
' its own methods. Split requests return False early unless the database, a connected split
' manager and the full log are all present.
Imports System.Threading
Imports System.Timers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class QnxtAudioEngine
    Inherits QaeBase
    Implements IQae

    '6170
    Public Overrides Async Sub FadeAllCompletingItems(duration As TimeSpan?)
        ___BRDebug.EnterMethod2(DebugMode.Qae, "", "FadeAllCompletingItems", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\QAE\QnxtAudioEngine.vb", 6170)
        Dim allItems = CompletingItems?.GetAllItems
        If allItems Is Nothing OrElse allItems.Count = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Qae, "No completing items left", "FadeAllCompletingItems", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\QAE\QnxtAudioEngine.vb", 6175)
            Exit Sub
        End If

        If Not duration.HasValue Then
            duration = _Log.StationSettings.Qae.GoFadeDuration
        End If
        ' Player fades start without being awaited, so the loop moves straight on. Non-media fades
        ' are awaited one at a time.
        For Each item In allItems
            If item.QaeType = QaeBaseItem.QaeItemTypeEnum.MediaItem Then
                ' A media item without a LogItem has no reference for the player lookup, so it is
                ' skipped.
                If item.LogItem IsNot Nothing Then
                    Dim mediaId As String = item.MediaId
                    Dim reference As String = item.LogItem.Reference

                    Dim player As MediaPlayerBase = MediaEngine.MediaPlayers.GetPlayerByMediaId(mediaId, reference, MediaPlayerState.StatusEnum.Any)

                    If player IsNot Nothing Then
                        ' Fades from the player's actual played position down to 0.0, which is
                        ' silence.
                        player.FadeAsync(player.State.PlayedTimeActual, CType(duration, TimeSpan), 0.0F, MediaPlayerState.VolumeChangeReasonEnum.Fade)
                    End If
                End If
            Else
                ' Fades toward the configured fade-fire volume rather than to zero.
                Await item.FadeOutAsync(item.PlayedTime,
                                        CType(duration, TimeSpan),
                                        MyriadDatabase.DatabaseSettings.PlayerVolumes.GetFadeFireVolumeAsPercent,
                                        MediaPlayerState.VolumeChangeReasonEnum.Fade)
            End If
        Next
        ___BRDebug.ExitMethod2(DebugMode.Qae, "", "FadeAllCompletingItems", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\QAE\QnxtAudioEngine.vb", 6198)
    End Sub

    '6201
    Public Overrides Async Sub CloseAllCompletingItems()
        ___BRDebug.EnterMethod2(DebugMode.Qae, "", "CloseAllCompletingItems", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\QAE\QnxtAudioEngine.vb", 6201)
        Dim allItems = CompletingItems?.GetAllItems
        If allItems Is Nothing OrElse allItems.Count = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Qae, "No completing items left", "CloseAllCompletingItems", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\QAE\QnxtAudioEngine.vb", 6207)
            Exit Sub
        End If

        For Each qaeItem In allItems
            If qaeItem.QaeType = QaeBaseItem.QaeItemTypeEnum.MediaItem Then
                If qaeItem.LogItem IsNot Nothing Then
                    Dim mediaId As String = qaeItem.MediaId
                    Dim reference As String = qaeItem.LogItem.Reference

                    Dim player As MediaPlayerBase = MediaEngine.MediaPlayers.GetPlayerByMediaId(mediaId, reference, MediaPlayerState.StatusEnum.Any)

                    If player IsNot Nothing Then
                        Await player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Automation)
                    End If
                End If
            Else
                qaeItem.Close(MediaListPlayer.CloseItemLevelEnum.All)
            End If
        Next
        ___BRDebug.ExitMethod2(DebugMode.Qae, "", "CloseAllCompletingItems", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\QAE\QnxtAudioEngine.vb", 6224)
    End Sub

    ''' <summary>
    ''' Returns True if at least one of the two requests, break or group, was accepted.
    ''' </summary>
    Private Async Function RequestSplitItemLengthsAsync(startSequence As LogItemSequence, numberOfHours As Short) As Task(Of Boolean)
        If _MyriadDatabase Is Nothing Then
            Return False
        End If

        If _SplitManagerConnection Is Nothing Then
            Return False
        End If

        If Not _SplitManagerConnection.IsConnected Then
            Return False
        End If

        If FullLog Is Nothing Then
            Return False
        End If

        ' Converts the start base to a UTC time and adds numberOfHours. For example, 3 hours from
        ' a 10:00 base gives a 13:00 base. The index is then set to SequenceLastHourIndex, so the
        ' range reaches the end of that base.
        Dim endSequence As LogItemSequence
        Dim endTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(startSequence.SequenceBase)
        endTime = endTime.AddHours(numberOfHours)
        endSequence.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(endTime)
        endSequence.SequenceIndex = MyriadLog.SequenceLastHourIndex

        Dim logItems As LogItems = FullLog.ReadSplitItems(startSequence, endSequence, _SilentMode)
        If logItems Is Nothing Then
            Return False
        End If

        Dim groupIDsRequested As New List(Of Integer)
        Dim breakDateTimeUtcsRequested As New List(Of DateTime)
        Dim itemsRequested As Boolean = False

        For Each logItem In logItems
            Select Case logItem.ItemType
                Case MyriadItemTypes.Group
                    Try
                        ' The group ID comes from Information(1). A value that is missing or not
                        ' numeric throws, and the empty Catch drops that group quietly.
                        Dim groupID As Integer = CInt(logItem.Information(1))
                        ' Each group ID is requested once, although it may appear many times.
                        If Not groupIDsRequested.Contains(groupID) Then
                            groupIDsRequested.Add(groupID)
                        End If
                    Catch ex As Exception

                    End Try
                Case MyriadItemTypes.Break
                    ' Break times are not deduplicated, so repeated breaks are each counted and
                    ' sent.
                    breakDateTimeUtcsRequested.Add(logItem.ReferenceDateTimeUtc.ToUniversalTime)
            End Select
        Next

        If breakDateTimeUtcsRequested.Count > 0 Then
            ' The expected count is stored atomically before the request. This lets it be read
            ' from another thread when replies arrive.
            Interlocked.Exchange(SplitLengthsRequest.NumberBreaksRequested, breakDateTimeUtcsRequested.Count)

            Dim requested As Boolean = Await _SplitManagerConnection.RequestSplitBreakLengthsAsync(breakDateTimeUtcsRequested)
            If requested Then
                itemsRequested = True
            End If
        End If

        If groupIDsRequested.Count > 0 Then
            Interlocked.Exchange(SplitLengthsRequest.NumberGroupsRequested, groupIDsRequested.Count)

            Dim requested As Boolean = Await _SplitManagerConnection.RequestSplitGroupLengthsAsync(groupIDsRequested)
            If requested Then
                itemsRequested = True
            End If
        End If

        Return itemsRequested
    End Function

    ''' <summary>
    ''' Processes the mark-done queue. If items are still left afterwards, it starts the timer again
    ''' so they get another pass. Once the queue is empty the timer is not restarted.
    ''' </summary>
    Private Async Sub MarkDoneTimerElapsed(sender As Object, e As ElapsedEventArgs)
        ___BRDebug.EnterMethod2(DebugMode.QaeVerbose, "", "MarkDoneTimerElapsed", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\QAE\QnxtAudioEngine.vb", 6319)
        If _MarkDoneQueue IsNot Nothing AndAlso Not _MarkDoneQueue.IsEmpty Then
            Await ProcessMarkDoneQueueAsync()
        End If
        If _MarkDoneQueue IsNot Nothing AndAlso Not _MarkDoneQueue.IsEmpty Then
            Try
                ' Any exception from restarting the timer is swallowed.
                _MarkDoneTimer.Start()
            Catch ex As Exception

            End Try
        End If
        ' Reports 0 when the queue itself is null.
        ___BRDebug.ExitMethod2(DebugMode.QaeVerbose, "Items left:" & CStr(If(_MarkDoneQueue?.Count, 0)), "MarkDoneTimerElapsed", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\QAE\QnxtAudioEngine.vb", 6337)
    End Sub

End Class
