' Keeps the segue editor in step with the log and writes edited segue items back to it. Log change
' events either offer to abandon edits, when an item being edited is deleted, or re-read the
' segue, when an item is inserted inside the segue's sequence span while nothing is edited or
' busy. Saving stops playback, then refuses while recording, with no items, or when the hour can't
' be edited. Otherwise it writes every item that needs saving inside one log bulk change, and
' raises SegueSaved only if all writes succeeded. _SaveSegueInProgress brackets the write, with
' property notifications posted before and after.
Imports GaldeLio.Common6
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.MyriadDatabaseCore6
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.MyriadMediaEngineCore6
Imports Telerik.Windows
Imports System.Threading.Tasks
Imports Prism.Interactivity.InteractionRequest
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6.Interfaces
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Interfaces

Partial Public Class SegueEditor
    Implements IDropTarget, INotifyPropertyChanged, IDisposable

#Region "Log handlers"

    Private Async Sub _Log_ItemChangedEvent(sender As ILog, e As ILog.LogItemChangedEventArgs) Handles _Log.ItemChangedEvent
        If IsEdited Then
            ' While edited, only the deletion of a log item held by one of the segue's items
            ' matters; other changes are ignored so unsaved edits are not overwritten by a
            ' re-read.
            If e.ChangeType = ILog.ItemChangeTypeEnum.Deleted AndAlso SegueItems.Where(Function(l As SegueEditorItem) l.LogItem Is e.Value).Any Then
                If Await AbandonEditsAsync() Then

                End If
            End If
        Else
            ' Re-reading is skipped while busy, so changes raised by the editor's own work don't
            ' trigger a reload.
            If Not IsBusy() Then
                Select Case e.ChangeType
                    Case ILog.ItemChangeTypeEnum.Inserted
                        If SegueItems.Count > 0 AndAlso TypeOf e.Value Is LogItem Then
                            Dim li As LogItem = e.Value
                            ' Only inserts whose sequence lies within the span bounded by the
                            ' first and last segue items' sequences, as judged by IsInRange, cause
                            ' a re-read; inserts elsewhere leave the segue untouched.
                            If li.ItemSequence.IsInRange(SegueItems.First.LogItem.ItemSequence, SegueItems.Last.LogItem.ItemSequence) Then
                                If Await ReReadSegueAsync() Then

                                End If
                            End If
                        End If
                    Case ILog.ItemChangeTypeEnum.Updated

                End Select
            End If
        End If
    End Sub

#End Region

#Region "Save Segue"

    ''' <summary>
    ''' Returns True only when every item needing a save was written; the early exits return False
    ''' without touching the log or the in-progress flag.
    ''' </summary>
    Private Async Function SaveSegueInternalAsync(setNotDroppableFadeables As Boolean) As Task(Of Boolean)
        Debug.EnterMethod(DebugMode.Normal)

        UpdateUserLastActive()

        Dim metricProperties As New Dictionary(Of String, Double)
        metricProperties.Add("totalSegueLength", TotalSegueLength.TotalMilliseconds)
        metricProperties.Add("numberSegueItems", SegueItems.Count)

        Dim saveSegueStopwatch As Stopwatch = Stopwatch.StartNew

        ' Playback is stopped before writing, recording aborts the save, and a stopped editor
        ' proceeds as is.
        Select Case Status
            Case StatusEnum.Playing
                Await StopPlaybackAsync()
            Case StatusEnum.Recording
                Debug.ExitMethod(DebugMode.Normal, "Still recording")
                Return False
            Case StatusEnum.Stopped

        End Select

        If SegueItems Is Nothing OrElse SegueItems.Count = 0 Then
            Debug.ExitMethod(DebugMode.Normal, "No segue")
            Return False
        End If

        ' Editability is checked only against the hour of the first segue item's sequence base
        ' time.
        If PlayoutCoreShared.CanEditHourResult(_Log, SegueItems(0).LogItem.SequenceBaseDateTimeUtc, False) <> PlayoutCoreShared.CanEditHourResultEnum.OK Then
            Debug.ExitMethod(DebugMode.Normal, "Can't edit hour")
            Return False
        End If

        Dim _result As Boolean = True

        ' The flag is raised before notifying so bound properties see the save in progress, and it
        ' is cleared after the bulk change ends.
        _SaveSegueInProgress = True

        DispatchService.InvokeAsync(AddressOf NotifyPropertiesChanged)

        Using New WaitCursor()
            Using bulkChangeManager As LogBulkChangeManager = _Log.GetBulkChangeManager(LogBulkChangeManager.BulkChangeManagerReasonEnum.SaveSegue)
                ' A snapshot list keeps the index sl stable, since the position rules below depend
                ' on it.
                Dim segueList As List(Of SegueEditorItem) = SegueItems.ToList

                For sl As Integer = 0 To segueList.Count - 1
                    Dim changedItem As SegueEditorItem = segueList(sl)

                    ' A droppable item at segue index 2 is forced not droppable and flagged for
                    ' saving, so it is written even if it was not otherwise edited.
                    If setNotDroppableFadeables AndAlso changedItem.LogItem.IsDroppable And changedItem.IndexInSegue = 2 Then
                        changedItem.LogItem.IsDroppable = False
                        changedItem.LogItem.SaveNeeded = True
                    End If

                    ' Items without SaveNeeded are skipped entirely, including the
                    ' position-specific point handling below.
                    If changedItem.LogItem.SaveNeeded Then
                        changedItem.LogItem.LastEditLocationId = Nothing
                        changedItem.LogItem.LastMajorEditAction = LogItem.LastMajorEditActionEnum.PointsChangedSegueEditor

                        If setNotDroppableFadeables Then
                            changedItem.LogItem.IsDroppable = False

                            ' At index 0, the feed endpoint's resume points are unmarked as
                            ' sync-lock generated before its points are pushed into the log item,
                            ' and the item is made not trimmable.
                            If sl = 0 Then
                                'if the feed endpoint (sl=0) is an auto generated resume point, then remove it from being such... we're going to set it, so it can't be auto generated by sync lock
                                changedItem.SetAllPointsByTypeAutoGeneratedBySyncLock(MediaVolumePoint.PointTypeEnum.Resume, False)

                                Await changedItem.SetVolumePointsIntoLogItemAsync

                                changedItem.LogItem.IsTrimmable = False
                            End If

                            ' With exactly three items, index 1 is the two-way feed point; its
                            ' instruction and resume points are unmarked only when it has edited
                            ' volume instruction points.
                            If sl = 1 And segueList.Count = 3 Then
                                'if there's 3 item in the segue, then (1) is a two way feed point
                                If changedItem.HasAnyEditedVolumeInstructionPoints Then
                                    changedItem.SetAllPointsByTypeAutoGeneratedBySyncLock(MediaVolumePoint.PointTypeEnum.Instruction, False)
                                    changedItem.SetAllPointsByTypeAutoGeneratedBySyncLock(MediaVolumePoint.PointTypeEnum.Resume, False)
                                End If

                                Await changedItem.SetVolumePointsIntoLogItemAsync

                                changedItem.LogItem.IsTrimmable = False
                            End If

                            If sl = 2 Then
                                'the last one is a copy of the feed point (sl = 0/1) but we're going to set again
                                changedItem.LogItem.IsDroppable = False
                                Await changedItem.SetVolumePointsIntoLogItemAsync
                            End If
                        End If

                        Dim changeOk As Boolean
                        ' A Reference of 0 marks an item not yet in the log, so it is written as
                        ' new rather than updated.
                        If changedItem.LogItem.Reference = 0 Then
                            Debug.Append(String.Format("Writing new item '{0}' with ExtroOffset {1}", changedItem.ToString, changedItem.LogItem.ExtroOffset.ToString), DebugMode.Normal)
                            changeOk = _Log.WriteNewItem(changedItem.LogItem, False)
                        Else
                            Debug.Append(String.Format("Writing existing item '{0}' with ExtroOffset {1}", changedItem.ToString, changedItem.LogItem.ExtroOffset.ToString), DebugMode.Normal)
                            changeOk = _Log.WriteItem(changedItem.LogItem, False)
                        End If

                        ' After a successful write, the originals are refreshed so the item no
                        ' longer counts as changed; a failed write clears _result, but the loop
                        ' still writes the remaining items.
                        If changeOk Then
                            changedItem.LogItem.SaveNeeded = False
                            changedItem.UpdateOriginalsFromLogItem()
                        Else
                            _result = False
                        End If
                    End If
                Next
            End Using

            ' On any failure, IsEdited stays set and no SegueSaved event is raised, so the edits
            ' remain pending.
            If _result Then
                IsEdited = False

                Dim itemsToNotify As New LogItems

                ' Copy items are excluded, so listeners are told only about the segue's own log
                ' items.
                itemsToNotify.AddRange(SegueItems.Where(Function(l As SegueEditorItem) l.IsCopy = False).Select(Function(si As SegueEditorItem) si.LogItem))

                RaiseEvent SegueSaved(Me, itemsToNotify)
            End If

            ' The elapsed time is tracked whether or not the save succeeded and includes closing
            ' the bulk change.
            saveSegueStopwatch.Stop()
            metricProperties.Add("timeTakenDuration", saveSegueStopwatch.ElapsedMilliseconds)
            MetricsWatcher.TrackEvent("SaveSegue", Nothing, metricProperties)
        End Using

        _SaveSegueInProgress = False

        DispatchService.InvokeAsync(AddressOf NotifyPropertiesChanged)

        Debug.ExitMethod(DebugMode.Normal, String.Format("result:{0}", _result))

        Return _result
    End Function

#End Region

End Class
