Option Explicit On
Option Infer Off

Imports System.Windows
Imports System.Windows.Media.Animation
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GongSolutions.Wpf.DragDrop

Partial Public Class SegueEditor
    Implements IDropTarget

#Region "IDropTarget"

    ''' <summary>
    ''' Drop - Drop a DragDrop Item into the Log
    ''' </summary>
    Public Async Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop

        If dropInfo Is Nothing OrElse dropInfo.Data Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If

        Dim dropCurrentInfo As IDropInfo = dropInfo

        '' Do not allow drop at end of list
        If SegueItems.Count <> 2 Then
            ' Drops land before the second of exactly two segue items, so any other count refuses
            ' the drop instead of guessing a position.
            dropCurrentInfo.Effects = DragDropEffects.None
            Return
        End If

        ' The second item is the insertion target: whatever is dropped goes in front of it,
        ' between the two adjacent items.
        Dim logItemViewModel As QaeLogItemViewModel = SegueItems(1).QaeLogItemViewModel
        If logItemViewModel Is Nothing Then
            dropCurrentInfo.NotHandled = True
            Return
        End If

        '' Do not allow drop on EOT
        Dim itemType As MyriadItemTypes = logItemViewModel.ItemType
        If itemType = MyriadItemTypes.EndOfTopic Then
            dropCurrentInfo.NotHandled = True
            Return
        End If

        '' Doesn't apply in Preview Mode
        Dim currentLog As ILog = Me._Log

        If currentLog Is Nothing Then '' Preview Mode
            dropCurrentInfo.NotHandled = True
            Return
        End If

        '' Does the user have permission to to a mass edit of the log?
        Dim permApproved As Boolean = True
        ' Permission defaults to True when there is no user or no Log permission set; only an
        ' explicit Log permission can restrict the edit.
        If CurrentUser?.MyriadPermissions?.Log IsNot Nothing Then
            permApproved = CurrentUser.MyriadPermissions.Log.CanMassEditLog
        End If


        Dim logItemBeingCopied As LogItem = DbCoreUIShared.GetLogItemFromObject(dropCurrentInfo.Data)
        If logItemBeingCopied IsNot Nothing Then

            ' Dropping an item onto itself (same Reference) is refused rather than copied or
            ' moved.
            If logItemBeingCopied.Reference = logItemViewModel.LogItem.Reference Then
                '' Can't do a Copy Over an Item of the same Reference.
                dropCurrentInfo.Effects = DragDropEffects.None
            Else
                ' Ctrl held means copy, identified by Reference; any other key state moves the
                ' item, identified by its ItemSequence.
                If (dropCurrentInfo.KeyStates And DragDropKeyStates.ControlKey) = DragDropKeyStates.ControlKey Then
                    '' User requesting copy of item
                    Using WaitCursor As New WaitCursor
                        If currentLog.CopyItem(logItemBeingCopied.Reference, logItemViewModel.LogItem.ItemSequence, permApproved, False) Then
                            dropCurrentInfo.Effects = DragDropEffects.Copy
                            Await ReReadSegueAsync()
                        Else
                            dropCurrentInfo.Effects = DragDropEffects.None
                        End If
                    End Using
                Else
                    '' Shift or no key modifier - Move (saves copy slot contents)
                    Using WaitCursor As New WaitCursor
                        Dim moveResult As LogItemSequence = currentLog.MoveLogItem(logItemBeingCopied.ItemSequence, logItemViewModel.LogItem.ItemSequence, permApproved, False)
                        ' A SequenceBase of zero or less means the move did not happen, so the
                        ' segue is not re-read.
                        If moveResult.SequenceBase > 0 Then
                            dropCurrentInfo.Effects = DragDropEffects.Move
                            Await ReReadSegueAsync()
                        Else
                            dropCurrentInfo.Effects = DragDropEffects.None
                        End If
                    End Using
                End If
            End If
        Else
            Dim mediaItemViewModels As List(Of MediaItemViewModel) = TryCast(dropCurrentInfo.Data, List(Of MediaItemViewModel))
            If mediaItemViewModels IsNot Nothing AndAlso mediaItemViewModels.Count > 0 Then

                If mediaItemViewModels.Count > 1 Then
                    HelperWpf.TopMostMessageBox.Show(My.Resources.PlayoutStringResources.YouCannotDropMoreThan1ItemAtTimeIntoSegueEditorText,
                                                     GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    dropCurrentInfo.Effects = DragDropEffects.None
                    Return
                End If

                Using WaitCursor As New WaitCursor
                    ' Effects starts as None and is only set to Copy after a successful write, so
                    ' an unresolvable media item or a failed write skips the re-read below.
                    dropCurrentInfo.Effects = DragDropEffects.None
                    Dim insertBeforeSequence As LogItemSequence = logItemViewModel.LogItem.ItemSequence
                    Dim listMediaItem As MediaItem = DbCoreUIShared.GetMediaItemFromObject(mediaItemViewModels.First)
                    If listMediaItem IsNot Nothing Then
                        Dim newLogItem As LogItem = currentLog.GetNewLogItemFromMediaItem(listMediaItem)
                        Dim insertSequence As LogItemSequence = currentLog.GetInsertSequenceBefore(insertBeforeSequence, permApproved, False)
                        ' A SequenceBase of 0 means no slot is free before the target, so nothing
                        ' is written.
                        If insertSequence.SequenceBase = 0 Then
                            dropCurrentInfo.Effects = DragDropEffects.None
                            Return
                        End If
                        newLogItem.ItemSequence = insertSequence
                        If currentLog.WriteNewItem(newLogItem, False) Then
                            dropCurrentInfo.Effects = DragDropEffects.Copy
                            insertBeforeSequence = newLogItem.ItemSequence
                        End If
                    End If

                    If dropCurrentInfo.Effects <> DragDropEffects.None Then
                        Await ReReadSegueAsync()
                    End If
                End Using
            Else
                ' A single dropped object that is not a list. Unlike the list path, the new item
                ' also takes the target's estimated start and hour mode.
                Dim droppedMediaItem As MediaItem = DbCoreUIShared.GetMediaItemFromObject(dropCurrentInfo.Data)
                If droppedMediaItem IsNot Nothing Then
                    Using WaitCursor As New WaitCursor
                        Dim newLogItem As LogItem = currentLog.GetNewLogItemFromMediaItem(droppedMediaItem)
                        Dim insertSequence As LogItemSequence = currentLog.GetInsertSequenceBefore(logItemViewModel.LogItem.ItemSequence, permApproved, False)
                        If insertSequence.SequenceBase = 0 Then
                            dropCurrentInfo.Effects = DragDropEffects.None
                            Return
                        End If
                        newLogItem.ItemSequence = insertSequence
                        newLogItem.EstimatedStartDateTimeUtc = logItemViewModel.LogItem.EstimatedStartDateTimeUtc
                        newLogItem.ParentSectionHourMode = logItemViewModel.LogItem.ParentSectionHourMode
                        If currentLog.WriteNewItem(newLogItem, False) Then
                            dropCurrentInfo.Effects = DragDropEffects.Copy
                            Await ReReadSegueAsync()
                        Else
                            dropCurrentInfo.Effects = DragDropEffects.None
                        End If
                    End Using
                End If
            End If
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Flips the item between Chained and NotChained, then rebuilds its own volume instructions and
    ''' the start fade of the item after it.
    ''' </summary>
    Private Async Sub ToggleChainTypeAsync(ByVal item As SegueEditorItem)

        EnterMethod2(DebugMode.Level5)

        UpdateUserLastActive()

        If item Is Nothing OrElse item.LogItem Is Nothing Then
            ExitMethod2(DebugMode.Level5, "No Item specified")
            Return
        End If

        Dim index As Integer = SegueItems.IndexOf(item)
        Append(String.Format("Item: '{0}', index={1}", item.ToString, index), DebugMode.Level5)

        Select Case item.LogItem.ChainType
            Case LogItemChainTypeEnum.Chained   '' Already a link, so unlink it...
                ' Unchaining a voice link needs confirmation; the dialog defaults to No, so
                ' dismissing it keeps the link.
                If (item.LogItem.ItemType = MyriadItemTypes.VoiceLink) Then
                    '' Special case - VLs can NOT be unlinked. They are always linked
                    If (MessageBox.Show(My.Resources.PlayoutStringResources.AreYouSureYouWantToChangeThisVoiceLinkToNoLongerBeSweptBetweenTwoAdjacentItemsQuestionText,
                                       GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No) Then
                        ExitMethod2(DebugMode.Level5, "User cancelled changing the Chain Type")
                        Return
                    End If
                End If
                item.LogItem.ChainType = LogItemChainTypeEnum.NotChained
            Case Else                           '' Must make this a Link i.e. make both Chained
                item.LogItem.ChainType = LogItemChainTypeEnum.Chained
                '' If not at top of list, give the one above this one a chain type
                If index > 0 Then
                    ' When chaining, an unset item above gets an explicit NotChained and is
                    ' flagged for saving.
                    If SegueItems(index - 1).LogItem.ChainType = LogItemChainTypeEnum.NotSet Then
                        SegueItems(index - 1).LogItem.ChainType = LogItemChainTypeEnum.NotChained
                        SegueItems(index - 1).LogItem.SaveNeeded = True
                    End If
                End If
        End Select

        item.LogItem.SaveNeeded = True

        '' Reset any volume instructions in the Item as the Volume Instruction Points will no longer be valid
        Await ResetItemVolumeInstructionsAsync(item)


        '' Update Volume Instruction Points so that following item doesn't have a duking start
        '' Do this for the very last item in case what was a full mix has been chained to the last item
        If index < SegueItems.Count - 1 Then

            ' Only exists when the toggled item is not last, because the check above uses Count -
            ' 1.
            Dim _NextItem As SegueEditorItem = SegueItems(index + 1)
            ' The semaphore serialises access to this item's volume points. Finally releases it
            ' even when an exception is swallowed.
            Await _NextItem.VolumeInstructionPointSemaphore.WaitAsync

            Try
                ' User-edited start points are kept; only automatic ones are removed and the start
                ' point is reset to the general player volume.
                If Not _NextItem.HasAnyEditedVolumeInstructionPointsByType(MediaVolumePoint.PointTypeEnum.Start) Then    '' Do not save if User has edited these points
                    _NextItem.RemoveVolumeInstructionPoint(51)
                    _NextItem.RemoveVolumeInstructionPoint(52)
                    _NextItem.RemoveVolumeInstructionPoint(56)
                    _NextItem.RemoveVolumeInstructionPoint(57)

                    Dim startVolPoint As MediaVolumePoint = _NextItem.GetVolumePoint(MediaVolumePoint.PointTypeEnum.Start)
                    If startVolPoint IsNot Nothing Then startVolPoint.Volume = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent()
                End If

                ' Points are written to the log item and instructions rebuilt even when
                ' user-edited points were kept.
                Await _NextItem.SetVolumePointsIntoLogItemAsync

                _NextItem.CreateVolumeInstructionsFromPoints()

            Catch ex As Exception
                '' Trapped Exception
            Finally
                _NextItem.VolumeInstructionPointSemaphore.Release()
            End Try
        End If

        ' Timings are recalculated after the chain change because soft segues depend on it.
        IsEdited = True

        '' Recalculate Times - Needed to show or remove Soft Segues
        Await UpdateSegueItemTimingsAsync(SegueItems.ToList)

        ExitMethod2(DebugMode.Level5)
    End Sub


    ''' <summary>
    ''' Always starts at segue item 0 and records the total length and item count as metrics first.
    ''' </summary>
    Public Async Sub StartPlayback()

        Dim Metrics As New Dictionary(Of String, Double)()
        Metrics.Add("totalSegueLength", TotalSegueLength.TotalMilliseconds)
        Metrics.Add("numberSegueItems", SegueItems.Count)
        MetricsWatcher.TrackEvent("StartPlayback", Nothing, Metrics)

        ''  Start Playback at the First Segue Item
        Await StartPlaybackInternalAsync(StatusEnum.Playing, 0, True)

        UpdateUserLastActive()
    End Sub

#Region "Button Click"


    ''' <summary>
    ''' Handles the secondary button: start, skip to the next item, or finish, depending on Status.
    ''' </summary>
    Private Async Sub ExecuteSecondaryAction()

        ' Ignored while a link start or playback start is still in progress.
        If _StartNewLinkInProgress Then Return
        If _StartPlaybackInProgress Then Return

        ' A pending confirmation takes priority: the click declines it and does nothing else.
        If ShowConfirmActions Then
            '' End cueing is being confirmed by the user. Clicking QA Next is to abort this (simulate ESC)
            DeclineAction()
            Return
        End If

        ' Ignored while a new recording is being saved.
        If _SavingNewRecordingInProgress Then Return

        Select Case Status
            Case StatusEnum.Stopped
                If Not CanStartPlayback() Then Return

                '' Start Playing at current-current item and continue
                StartPlayback()

            Case StatusEnum.Recording
                '' Button should be disabled - even if it is currently on - prevent on-skip when playing last item
                If Not Me.CanStartNextItem Then Return

                '' Start Recording and continue into next item
                StartNextItemAsync()

            Case StatusEnum.Playing
                '' If last item, open Save prompt. Otherwise start next item
                If _QaeCurrentItemSegueItemIndex = SegueItems.Count - 1 Then
                    Await StopPlaybackPromptSaveAsync()
                Else
                    '' Start Recording and Skip on To Next Item - Break current item
                    If Me.CanStartNextItem Then
                        StartNextItemAsync()
                    End If
                End If

            ' Any other status ignores the click.
            Case Else
                Return

        End Select


    End Sub
#End Region


End Class
