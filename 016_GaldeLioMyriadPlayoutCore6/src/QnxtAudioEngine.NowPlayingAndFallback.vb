' Sends now-playing and current-hour information to the external connections, the split manager
' connection and a remote media engine, and manages the fallback media list that a remote engine
' can play by itself. UpdateNowPlayingInformationAsync lets only one update run at a time through
' a semaphore. It refreshes the shared data through MyriadConnectionBase, collects each
' connection's send task and awaits them together. SendFallbackListToEngineAsync builds the
' fallback list from the active items and the log from the following hour, guarded by the
' _SendingFallbackListToEngine flag, and ClearFallbackListOnEngineAsync empties it.
' FinishEngineLoopAsync stops the engine loop and resets its pending requests, while
' ExecuteChangeModeAsync runs a mode change on the thread pool.
Imports System.Data.SqlTypes
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.CoreShared
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.dbCoreShared
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngine
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.MyriadPublicData.Core.PublicEnums
Imports SignalRClient
Imports System.Data.SqlClient
Imports System.Linq
Imports Newtonsoft.Json
Imports GaldeLio.Common6.Interop
Imports GaldeLio.MyriadMediaEngineCore6.ProcessApi

Partial Public Class QnxtAudioEngine
    Inherits QaeBase

    ''' <summary>
    ''' As an Async Sub it cannot be awaited, so callers only start the update and never see its
    ''' outcome or errors, which are reported in the Catch below.
    ''' </summary>
    Public Async Sub UpdateNowPlayingInformationAsync(sendNowPlaying As Boolean, sendCurrentHourInfo As Boolean, reason As UpdateReasonEnum)

        ___BRDebug.EnterMethod2(DebugMode.QAE, String.Format("sendNowPlaying: {0}, sendCurrentHourInfo: {1}, reason: {2}", sendNowPlaying, sendCurrentHourInfo, reason.ToString()))

        ' Yielding first hands control back to the caller before the semaphore wait, so the
        ' caller's thread never blocks on a busy update.
        Await Task.Yield()

        ' If another update still holds the semaphore after 5 seconds, this request is dropped,
        ' not queued. The return comes before the Try, so Release is not called for a wait that
        ' failed.
        If Not (Await _UpdateNowPlayingSemaphoreSlim.WaitAsync(TimeSpan.FromSeconds(5))) Then
            ___BRDebug.ExitMethod2(DebugMode.QAE, "Didn't get Semaphore")
            Exit Sub
        End If

        Try

            ' This stays Nothing when sendNowPlaying is False, and that also skips the media
            ' engine push further down.
            Dim engineNowPlaying As List(Of LogItem) = Nothing

            If sendNowPlaying Then
                engineNowPlaying = MyriadConnectionBase.UpdateCurrentAndNextLogItems(Me)
            End If

            If sendCurrentHourInfo Then
                MyriadConnectionBase.UpdatedCurrentHourInfo(Me)
            End If

            Dim tasks = New List(Of Task)

            For Each connection In ExternalConnections
                ' When both flags are set, each connection makes one SendAllInfoAsync call instead
                ' of two separate sends. When neither is set, no connection task is added.
                If sendNowPlaying And sendCurrentHourInfo Then
                    Dim task1 = connection.SendAllInfoAsync()
                    ' A Nothing task means that connection has nothing to send, and it is left out
                    ' because Task.WhenAll throws on a null entry.
                    If task1 IsNot Nothing Then
                        tasks.Add(task1)
                    End If
                ElseIf sendNowPlaying Then
                    Dim task2 = connection.SendCurrentAndNextLogItemsAsync()
                    If task2 IsNot Nothing Then
                        tasks.Add(task2)
                    End If
                ElseIf sendCurrentHourInfo Then
                    Dim task3 = connection.SendCurrentShowInfoAsync()
                    If task3 IsNot Nothing Then
                        tasks.Add(task3)
                    End If
                End If
            Next

            If engineNowPlaying IsNot Nothing Then
                If _MediaEngine?.RemoteMediaEngineClient IsNot Nothing Then
                    ' Comparing the null-propagated chain with True gives Nothing when any part is
                    ' missing, and the If treats that as False.
                    If Log?.StationSettings?.NowPlaying?.SendNowPlayingToMediaEngine = True Then
                        ' A missing on-air control counts as updates being enabled. The engine
                        ' call is not awaited and is not in the task list.
                        If _OnAirControl Is Nothing OrElse _OnAirControl.IsSendingInformationUpdatesEnabled Then
                            _MediaEngine?.RemoteMediaEngineClient?.SetNowPlayingAsync(JsonConvert.SerializeObject(engineNowPlaying))
                        End If
                    End If
                End If
            End If

            ' Unlike the external connections, the split manager gets separate now-playing and
            ' show-info sends, so with both flags set it adds two tasks.
            If _SplitManagerConnection IsNot Nothing AndAlso _SplitManagerConnection.IsConnected Then
                If sendNowPlaying Then
                    Dim taskMp = _SplitManagerConnection.SendCurrentAndNextLogItemsAsync()
                    If taskMp IsNot Nothing Then
                        tasks.Add(taskMp)
                    End If
                End If
                If sendCurrentHourInfo Then
                    Dim task3mp = _SplitManagerConnection.SendCurrentShowInfoAsync()
                    If task3mp IsNot Nothing Then
                        tasks.Add(task3mp)
                    End If
                End If
            End If

            ' An empty task list completes at once. If a send faults, the Await rethrows into the
            ' Catch, and the Finally still releases the semaphore.
            Await Task.WhenAll(tasks)

        Catch ex As Exception
            ___BRDebug.ReportError("updating the now playing information", ex, True, True)
        Finally
            _UpdateNowPlayingSemaphoreSlim.Release()
        End Try

        ___BRDebug.ExitMethod2(DebugMode.QAE, "")

    End Sub

    ''' <summary>
    ''' The _SendingFallbackListToEngine flag keeps overlapping sends from running. Every early
    ''' return after the flag is set clears it again.
    ''' </summary>
    Private Async Sub SendFallbackListToEngineAsync()
        ___BRDebug.EnterMethod2(DebugMode.QAE, "")

        If _SendingFallbackListToEngine Then
            ___BRDebug.ExitMethod2(DebugMode.QAE, "send already in progress")
            Return
        End If

        If _MediaEngine Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.QAE, "no media engine")
            Return
        End If

        If Log Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.QAE, "no Log")
            Return
        End If

        If _MediaEngine.PlayersType <> PlayerTypeEnum.RemoteMediaEngineClient Then
            ___BRDebug.ExitMethod2(DebugMode.QAE, "Not remote Engine")
            Return
        End If

        _SendingFallbackListToEngine = True

        Dim firstItem As QaeBaseItem = _ActiveItems?.Items?.FirstOrDefault()

        If firstItem Is Nothing Then
            _SendingFallbackListToEngine = False
            ___BRDebug.ExitMethod2(DebugMode.QAE, "No items in engine")
            Return
        End If

        ___BRDebug.Append("Sending fallback list to Remote Engine", DebugMode.QAE, DebugIndent.None)

        ' The log is read for the hour after the first item's sequence base, so a base of 14:00
        ' UTC reads the 15:00 hour. The active items cover the time before that.
        Dim sendFromSequence As DateTime = firstItem.LogItem.SequenceBaseDateTimeUtc.AddHours(1)
        Dim includeFirstItem As Boolean = True
        Dim sendFromItem As LogItemSequence = firstItem.LogItem.ItemSequence

        ' A first item with Reference 0 is left out of the list. If it is the only active item,
        ' nothing else has been cued and the send is abandoned.
        If sendFromItem.Reference = 0 Then
            If _ActiveItems.ItemsCount() < 2 Then
                _SendingFallbackListToEngine = False
                ___BRDebug.ExitMethod2(DebugMode.QAE, "haven't cued anything yet")
                Return
            End If
            includeFirstItem = False
        End If

        ' The sequence of the first item is still used as the read position even when that item is
        ' skipped, and a non-positive SequenceBase gives no position to read from.
        If sendFromItem.SequenceBase <= 0 Then
            _SendingFallbackListToEngine = False
            ___BRDebug.ExitMethod2(DebugMode.QAE, "still no joy finding items")
            Return
        End If

        ' The work runs on the thread pool. The Boolean returned by the engine is not checked
        ' after it completes.
        Dim result = Await Task.Run(Async Function() As Task(Of Boolean)
                                        ' The items the engine holds, then the log from the next hour on: what the
                                        ' remote engine plays by itself should it lose this engine.
                                        Dim fallbackList As New MediaList
                                        ' Skip(1) drops the Reference-0 first item decided above.
                                        ' Items without a media item are left out in both loops.
                                        For Each qaeItem In _ActiveItems.Items.Skip(If(includeFirstItem, 0, 1))
                                            If qaeItem.LogItem?.MediaItem IsNot Nothing Then fallbackList.AddItem(qaeItem.LogItem.MediaItem)
                                        Next
                                        Dim readResult = Await Log.ReadItemsAsync(MyriadLog.GetSequenceWithHourStartIndex(sendFromSequence),
                                                                                  MyriadLog.GetSequenceWithLastIndex(sendFromSequence),
                                                                                  LogItemAdditionalInfoEnum.MediaItem, "")
                                        If readResult?.Result?.LogItems IsNot Nothing Then
                                            For Each logItem In readResult.Result.LogItems
                                                If logItem.MediaItem IsNot Nothing Then fallbackList.AddItem(logItem.MediaItem)
                                            Next
                                        End If
                                        Return Await _MediaEngine.RemoteMediaEngineClient.SetFallbackMediaListAsync(fallbackList)
                                    End Function)

        _SendingFallbackListToEngine = False
        ___BRDebug.ExitMethod2(DebugMode.QAE, "")
    End Sub

    ''' <summary>
    ''' Only a remote media engine client holds a fallback list, so every other player type returns
    ''' without a call.
    ''' </summary>
    Private Async Sub ClearFallbackListOnEngineAsync()
        ___BRDebug.EnterMethod2(DebugMode.QAE, "")
        'clear the old list...
        If _MediaEngine.PlayersType <> PlayerTypeEnum.RemoteMediaEngineClient Then
            ___BRDebug.ExitMethod2(DebugMode.QAE, "Not remote Engine")
            Return
        End If
        Await _MediaEngine.RemoteMediaEngineClient.ClearFallbackMediaListAsync()
        ___BRDebug.ExitMethod2(DebugMode.QAE, "")
    End Sub

    Private Async Sub FinishEngineLoopAsync()
        ___BRDebug.EnterMethod2(DebugMode.QAE, "")
        ' The mode is set to Stopped before the loop task is awaited, and the request flags below
        ' are cleared only after it has finished. The next loop therefore starts with no pending
        ' requests from the old one.
        If _QaeState IsNot Nothing AndAlso _QaeState.Mode <> QaeModeEnum.Stopped Then
            SetStateMode(QaeModeEnum.Stopped)
        End If

        If _EngineLoopTask IsNot Nothing Then
            ' Any exception from the loop task is swallowed here, and the task reference is
            ' cleared whether or not it failed.
            Try
                Await _EngineLoopTask
            Catch ex As Exception
            Finally
                _EngineLoopTask = Nothing
            End Try

            _StartNextItemRequested = False
            _RemoveCompletedItemsRequested = False
            _CheckEnoughMediaItemsFullyCuedRequested = False
            _CheckEnoughMediaItemsFullyCuedForceCue = False
            _UpdateLogItemTimingRequested = False
            _UpdateActiveItemsRequested = False
        End If

        ___BRDebug.ExitMethod2(DebugMode.QAE, "")
    End Sub

    Protected Overrides Async Sub ExecuteChangeModeAsync(newMode As QaeModeEnum?)
        ___BRDebug.EnterMethod2(DebugMode.QAE, "")
        ' A missing mode becomes None. The start sequence comes from the current state's main item
        ' sequence, or Nothing when there is no state, and the reason is Command.
        If Not newMode.HasValue Then newMode = QaeModeEnum.None
        Await Task.Run(Async Function() As Task(Of Boolean)
                           Return Await ChangeModeAsync(New IQae.ChangeModeParams With {.NewMode = newMode.Value,
                                                                                       .StartSequence = If(_QaeState IsNot Nothing, _QaeState.MainItemSequence, Nothing),
                                                                                       .Reason = IQae.ChangeModeReasonEnum.Command})
                       End Function)
        ___BRDebug.ExitMethod2(DebugMode.QAE, "")
    End Sub
End Class
