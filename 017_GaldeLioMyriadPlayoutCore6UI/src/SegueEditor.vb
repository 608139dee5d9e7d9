Option Explicit On
Option Strict On
Option Infer Off
Imports System.Linq.Expressions
Imports System.Windows.Threading
Imports GaldeLio.AudioMonitorCore6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.NumericConverter
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Utilities.Network
Imports GaldeLio.Common6.UI.ControlExtensions
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.Common
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DataConverters
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabase.QaeModuleData
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadPlayoutCore6.SegmentFlags
Imports Xceed.Wpf.Toolkit
Imports Xceed.Wpf
Imports CsvHelper
Imports System.Windows.Media.Media3D
Imports Dropbox.Api.Team
Imports System.Windows.Controls.Primitives
Imports Newtonsoft.Json.Bson
Imports System.Runtime.InteropServices
Imports GaldeLio.MyriadPublicData.Core.ResponseModels.InventoryService
Imports Xceed.Wpf.DataGrid
Imports System.Text.RegularExpressions

Partial Public Class SegueEditor
    Implements GongSolutions.Wpf.DragDrop.IDropTarget
    Implements System.ComponentModel.INotifyPropertyChanged
    Implements IDisposable

#Region "Locals"
#Region "QAE event handlers"
#Region "Preview QAE"
    Private Async Sub _PreviewQae_ModeChangedEvent(sender As QnxtAudioEngine,
                                                   e As QnxtAudioEngine.ModeChangedEventArgs) Handles _PreviewQae.ModeChangedEvent
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        NotifyPropertyChanged("CanStartNextItem")

        Select Case e.NewMode
            Case DbCoreShared.QaeModeEnum.Idle
                ' reset QAE item for editor controls
                For Each iitem As SegueEditorItem In SegueItems
                    ' Editor items no longer refer to any engine item once the engine is idle.
                    iitem.QaeLogItemViewModel.QaeItem = Nothing
                Next

                ' Reaching the end while recording finishes the recording. Any other return to
                ' Idle just clears the editor state.
                If Status = StatusEnum.Recording And e.ChangeReason = IQae.ChangeModeReasonEnum.RECPLAYEND Then
                    Await StopRecordingAsync()
                Else
                    ClearState()

                    If e.ChangeReason = IQae.ChangeModeReasonEnum.RECPLAYEND Then
                        ' We think playback has stopped, but check anyway that it has by telling the media player 
                        ' object to stop - if it has failed to stop, it'll also have raised an "unexpected stop" 
                        ' event which is the real reason it didn't stop. What this does is ensure that the states 
                        ' of the media players match the state of QAE - that'll help avoid state sync problems 
                        ' further down the line.
                        For Each player As MediaPlayerBase In _PreviewMediaEngine.MediaPlayers.Players.Values.Where(Function(p) CInt(p.State.Status) <> CInt(MediaPlayerState.StatusEnum.Stopped))
                            Await player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Code)
                        Next
                        ' If we got here, the media player object and QAE should now both be stopped
                    End If
                End If

                ' Status becomes Stopped on every Idle transition, and only after any awaited
                ' stop or close has finished.
                Status = StatusEnum.Stopped
        End Select
    End Sub

    Private Async Sub _QaeCurrentItem_StateChangeEvent(sender As QaeBaseItem, e As QaeBaseItem.StateChangeEventArgs) Handles _QaeCurrentItem.StateChangeEvent
        ' Every state change is dropped while playback is starting, including position updates
        ' and outro edits.
        If _StartPlaybackInProgress Then
            ' Don't race Playback Events
            Exit Sub
        End If
        Select Case e.ChangeType
            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.PLAYBACK_PLAY_TO_SEGUE
                ' The index bounds guarantee that index - 1 names a valid previous item.
                If sender.SecondaryPlayFirst AndAlso sender.SecondaryQaeItem IsNot Nothing AndAlso Not sender.SecondaryQaeItem.IsNextItemStarted AndAlso _QaeCurrentItemSegueItemIndex > 0 AndAlso _QaeCurrentItemSegueItemIndex < SegueItems.Count Then
                    ' We should be playing the first of the player secondaries now, so it's the end of the
                    ' previous player on this channel rather than the current player that's starting
                    Dim e1 As QaeBaseItem.StateChangePositionEventArgs = CType(e, QaeBaseItem.StateChangePositionEventArgs)
                    Dim pSegueItem As SegueEditorItem = SegueItems(_QaeCurrentItemSegueItemIndex - 1)
                    If pSegueItem?.LogItem IsNot Nothing Then
                        ' Position in the segue is the item's segue start plus the time played
                        ' past its media start. For example, a segue start of 10 s, 5 s played
                        ' and a media start of 2 s give 13 s.
                        CurrentPosition = pSegueItem.StartTimeInSegue +
                            e1.PlayedTimeActual - If(pSegueItem?.LogItem?.MediaItem?.MediaLength?.Start, TimeSpan.Zero)
                    End If
                End If
            ' Start events need no handling and fall through.
            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.STARTED_EVENT
            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.PLAY_TO_START_NEXT_ITEM
                ' This only records the request; nothing else is done here.
                _StartNextItemRequested = True
            Case QaeBaseItem.StateChangeEventArgs.ChangeTypeEnum.PLAY_TO_POSITION
                ' A stale or unset index leaves the position unchanged.
                If _QaeCurrentItemSegueItemIndex < 0 Or _QaeCurrentItemSegueItemIndex >= SegueItems.Count Then Exit Select
                Dim myCurrentSegueItem As SegueEditorItem = SegueItems(_QaeCurrentItemSegueItemIndex)

                If myCurrentSegueItem?.LogItem?.MediaItem Is Nothing Then Exit Select

                Dim myQaeItem As QaeBaseItem = sender
                CurrentPosition = myCurrentSegueItem.StartTimeInSegue + myQaeItem.PlayedTime -
                    If(myCurrentSegueItem?.LogItem?.MediaItem?.MediaLength?.Start, TimeSpan.Zero)
                myQaeItem = Nothing

                ' Only the first item's outro is adjusted, because that is the item the segue
                ' leaves from.
                If _QaeCurrentItemSegueItemIndex = 0 Then
                    ' On next (first) item in segue (if we are recording) - check if we are at outro and
                    ' adjust segue item length to Outro trigger time.
                    If Status = StatusEnum.Recording AndAlso IsTimingEditable Then
                        ' The view window is captured before timings are recomputed so that
                        ' SetViewTiming can restore the same visible range afterwards.
                        Dim cacheFirstVisibleTime As TimeSpan = FirstVisibleTime
                        Dim cacheVisibleLength As TimeSpan = VisibleLength

                        ' The outro only ever moves later: an offset is recorded only once
                        ' playback passes the stored outro start. For example, an outro start
                        ' of 3:20 and a played time of 3:24.5 give an ExtroOffset of 4.5 s.
                        If sender.PlayedTime > myCurrentSegueItem.LogItem.MediaItem.Extro.Start Then
                            myCurrentSegueItem.LogItem.ExtroOffset = sender.PlayedTime - myCurrentSegueItem.LogItem.MediaItem.Extro.Start
                            ' The edited log item is flagged so that the new offset gets
                            ' persisted.
                            myCurrentSegueItem.LogItem.SaveNeeded = True
                            Await UpdateSegueItemTimingsAsync(SegueItems.ToList())
                            ' The overall segue length is the latest EndTimeInSegue among all
                            ' items.
                            SetViewTiming(SegueItems.Select(Function(i) i.EndTimeInSegue).Max(), cacheFirstVisibleTime, cacheVisibleLength)
                        End If
                    End If
                End If
        End Select
    End Sub

#End Region
#End Region

    ''' <summary>
    ''' Resets Segue, - if Segue is edited - ask to save current Segue, then reloads Segue
    ''' </summary>
    Public Async Function ReReadSegueAsync() As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.MethodTrace, "")
        If _MyriadDatabase Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.MethodTrace, "no database object")
            Return False
        End If
        If SegueItems.Count = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.MethodTrace, "no segue to reload")
            Return False
        End If
        ' A segue joins at least two items, so one item is not enough to reload.
        If SegueItems.Count < 2 Then
            ___BRDebug.ExitMethod2(DebugMode.MethodTrace, "not enough segue to reload (needs 2 items)")
            Return False
        End If
        ' first (From) item must be on program
        Dim fromSeq As LogItemSequence = SegueItems(0).LogItem.ItemSequence
        ' A zero reference means the first item is not on the log, so there is nothing to read
        ' from.
        If fromSeq.Reference = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.MethodTrace, "first item has no reference")
            Return False
        End If
        Dim doNotTypes() As Long = {MyriadItemTypeEnum.BREAK, MyriadItemTypeEnum.Signal_Tone, MyriadItemTypeEnum.HandOver, MyriadItemTypeEnum.Timing_Point}
        ' This builds a filter that excludes every listed type, with the conditions joined by
        ' AND.
        Dim rejectTypesName As String = "([ItemType]<>" & String.Join(" AND [ItemType]<>", doNotTypes) & ")"
        ' Segue rows always pass the filter. Other rows pass only if they are not one of the
        ' excluded types.
        Dim whereFromExactArg As String = $"(([ItemType]={CInt(MyriadItemTypeEnum.Segue)}) OR ({rejectTypesName} ))"
        Dim loadedItems As LogItems = _Log.ReadItems(fromSeq, 10, LogItemAdditionalInfoEnum.SegueInfo, whereFromExactArg, False)
        If loadedItems.Count = 0 Then
            ClearState()
            ' The collection is cleared through the application dispatcher so the change runs
            ' on the UI thread.
            Await System.Windows.Application.Current.Dispatcher.InvokeAsync(Sub() SegueItems.Clear())
            IsEdited = False
            ___BRDebug.ExitMethod2(DebugMode.MethodTrace, "items not found")
            Return False
        End If
        ClearState()
        ' The edited flag is cleared before display, so the reloaded segue starts unedited.
        IsEdited = False
        Dim ret As Boolean = Await DisplaySegueAsync(loadedItems(1), loadedItems, _ReadPeakFilesLastTime, True)
        ___BRDebug.ExitMethod2(DebugMode.MethodTrace, ret.ToString)
        Return ret
    End Function

#End Region
End Class
