' Handles everything dropped onto the log view: a log item dropped on the trash can is deleted,
' and a drop onto a log row either moves or copies an existing log item or inserts new log items
' built from a list of media items, a favourite segment or a single media item. Every insert
' branch works out a sequence next to the target row through _Log, writes the new item, and
' reports the outcome by setting dropInfo.Effects to Move, Copy or None. The user's mass-edit
' permission is read once and passed to each sequence and move call. The trash button's click
' handler reuses the same permission check and delete path for the highlit item.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GongSolutions.Wpf.DragDrop
Imports System.Windows.Controls
Imports System.Windows
Imports System.Threading.Tasks

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl
    Implements GongSolutions.Wpf.DragDrop.IDragSource, GongSolutions.Wpf.DragDrop.IDropTarget,
        GaldeLio.MyriadDatabaseCore6.UI.IRowReorderBehaviorDropHandler,
        INotifyPropertyChanged, IJogable, IViewTileSmartInfoSource
#Region "Shared route drop handler"
#Region "Data interfaces"
    Public Async Function AgnosticDropHandler(dropInfo As GaldeLio.MyriadDatabaseCore6.UI.AgnosticDragDropData) As Task Implements GaldeLio.MyriadDatabaseCore6.UI.IRowReorderBehaviorDropHandler.AgnosticDropHandler
        ' The trash can is checked before any target row, so a drop on it never reaches the insert
        ' or move logic below.
        If dropInfo.VisualTargetItem Is TrashCanButton Then
            Dim ogItem = TryCast(dropInfo.Data, QaeLogItemViewModel)
            If ogItem?.LogItem Is Nothing Then Return
            ' The log item is taken before the await so that LastTrashedLogItem holds the item the
            ' drop carried. It is set only when the delete reports success.
            Dim ogItemValue = ogItem.LogItem
            If Not CanDeleteItem(ogItem) Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouDoNotHaveCorrectPermissionsToRemoveThisItemFromLogText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
            If Await Me.DeleteItemAsync(ogItem) Then Me.LastTrashedLogItem = ogItemValue
            Return
        End If

        Dim targetVmBasic = TryCast(dropInfo.TargetItem, QaeLogItemViewModel)
        ' A target that is not a log row is flagged as not handled, so that other drop handling
        ' can deal with it.
        If targetVmBasic?.LogItem Is Nothing Then
            dropInfo.NotHandled = True
            Return
        End If

        Dim seq = targetVmBasic.LogItem.ItemSequence
        Dim tUtc = GaldeLio.MyriadDatabaseCore6.LogItemSequence.GetUtcDateTimeFromSequenceBase(seq.SequenceBase)
        ' For a drop before the first item of a sequence base, the hour one earlier is checked,
        ' since the new item would fall in the preceding hour.
        If dropInfo.InsertPosition And RelativeInsertPosition.BeforeTargetItem And seq.SequenceIndex = 0 Then tUtc = tUtc.AddHours(-1)
        If PlayoutCoreShared.CanEditHourResult(_Log, tUtc, False) Then Return

        ' Mass edit defaults to False when the user, the permission set or its log section is
        ' missing.
        Dim massEdit As Boolean = If(CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog, False)
        ' This branch covers data that is already a log item, which is reordered within the log
        ' rather than inserted as new.
        Dim ogli = DbCoreUIShared.GetLogItemFromObject(dropInfo.Data)
        If ogli IsNot Nothing Then
            ' Dropping an item onto itself changes nothing, so no effect is reported.
            If ogli.Reference = targetVmBasic.LogItem.Reference Then
                dropInfo.Effects = DragDropEffects.None
                Return
            End If
            ' Holding Ctrl copies the item to the target's sequence. Without Ctrl the item is
            ' moved.
            If (dropInfo.KeyStates And DragDropKeyStates.ControlKey) = DragDropKeyStates.ControlKey Then
                Using wc As New WaitCursor()
                    If _Log.CopyItem(ogli.Reference, targetVmBasic.LogItem.ItemSequence, massEdit, False) Then
                        dropInfo.Effects = DragDropEffects.Copy
                    Else
                        dropInfo.Effects = DragDropEffects.None
                    End If
                End Using
            Else
                Using wc As New WaitCursor()
                    Dim insertSeq = targetVmBasic.LogItem.ItemSequence
                    ' A drop before the target uses the target's own sequence as the insert point.
                    ' A drop after it asks the log for the next free sequence.
                    If dropInfo.InsertPosition And RelativeInsertPosition.AfterTargetItem Then
                        insertSeq = _Log.GetInsertSequenceAfter(targetVmBasic.LogItem.ItemSequence, massEdit, False)
                    End If
                    ' A sequence base of 0 means no slot could be found, and the move is
                    ' abandoned.
                    If insertSeq.SequenceBase = 0 Then
                        dropInfo.Effects = DragDropEffects.None
                        Return
                    End If
                    Dim outSeq = _Log.MoveLogItem(ogli.ItemSequence, insertSeq, massEdit, False)
                    ' MoveLogItem returns the item's new sequence, and a base above 0 marks
                    ' success.
                    If outSeq.SequenceBase > 0 Then
                        dropInfo.Effects = DragDropEffects.Move
                    Else
                        dropInfo.Effects = DragDropEffects.None
                    End If
                End Using
            End If
            Return
        End If

        Dim d2 = dropInfo.Data
        ' Data wrapped in a DataObject under the drag-drop library's format is unwrapped first, so
        ' the type checks below see the payload itself.
        If TypeOf dropInfo.Data Is DataObject AndAlso dropInfo.Data.GetDataPresent(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name) Then
            d2 = dropInfo.Data.GetData(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name)
        End If

        Dim ldmilo = TryCast(d2, List(Of MediaItemViewModel))
        If ldmilo IsNot Nothing AndAlso ldmilo.Count > 0 Then
            ' A list of more than 20 media items is refused outright with a message, and nothing
            ' is inserted.
            If ldmilo.Count > 20 Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouCannotDropMoreThan20ItemsAtTimeIntoLogText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                dropInfo.Effects = DragDropEffects.None
                Return
            End If
            Using wc As New WaitCursor()
                ' Effects starts at None and becomes Copy once any write succeeds, so a drop that
                ' inserts only some of its items still reports Copy.
                dropInfo.Effects = DragDropEffects.None
                Dim insertSeq = targetVmBasic.LogItem.ItemSequence
                ' All the inserts go through one bulk change manager for log editing, which is
                ' disposed when the loop ends.
                Using clm = _Log.GetBulkChangeManager(GaldeLio.MyriadDatabaseCore6.LogBulkChangeManager.BulkChangeManagerReasonEnum.EditLog)
                    For Each mi In ldmilo
                        Dim itemMedia = DbCoreUIShared.GetMediaItemFromObject(mi)
                        If itemMedia IsNot Nothing Then
                            Dim nli = _Log.GetNewLogItemFromMediaItem(itemMedia)
                            Dim tseq As LogItemSequence
                            ' Only the first media item honours the before or after position.
                            ' Every later item goes after insertSeq, which points at the last item
                            ' written, so the list keeps its order. With three items dropped
                            ' before row X, the first goes before X, the second after the first,
                            ' and the third after the second.
                            If dropInfo.InsertPosition And RelativeInsertPosition.AfterTargetItem Or ldmilo.IndexOf(mi) > 0 Then
                                tseq = _Log.GetInsertSequenceAfter(insertSeq, massEdit, False)
                                ' The estimated start is taken from the target's end or start,
                                ' depending on which side the item is inserted.
                                nli.EstimatedStartDateTimeUtc = targetVmBasic.LogItem.EstimatedEndUtc
                            Else
                                tseq = _Log.GetInsertSequenceBefore(insertSeq, massEdit, False)
                                nli.EstimatedStartDateTimeUtc = targetVmBasic.LogItem.EstimatedStartDateTimeUtc
                            End If
                            ' Running out of sequences stops the loop and reports None, but items
                            ' already written stay in the log.
                            If tseq.SequenceBase = 0 Then
                                dropInfo.Effects = DragDropEffects.None
                                Return
                            End If
                            nli.ItemSequence = tseq
                            If _Log.WriteNewItem(nli, False) Then
                                dropInfo.Effects = DragDropEffects.Copy
                                ' insertSeq advances only on a successful write. After a failed
                                ' write, the next item is placed after the last item that
                                ' succeeded.
                                insertSeq = nli.ItemSequence
                            End If
                        End If
                    Next
                End Using
                Await RefreshDisplayAsync()
            End Using
            Return
        End If

        Dim fiv = TryCast(d2, FavouriteItemViewModel)
        ' Only favourites of the Segment type are handled here. Other favourites fall through to
        ' the media-item path below.
        If fiv IsNot Nothing AndAlso fiv.SetType = DbCoreShared.FavouritesTypeEnum.Segment Then
            Using wc As New WaitCursor()
                ' The segment's length is taken from the start of its media item's extro.
                Dim nli As New LogItem With {
                    .ItemType = MyriadItemTypes.Segment,
                    .ActualLength = fiv.MediaItem.Extro.Start,
                    .ItemTitle = fiv.ItemTitle
                }
                If fiv.MediaItem.IsSweeper Then
                    nli.ChainType = LogItemChainTypeEnum.Sweeper
                Else
                    ' Sweepers are chained as sweepers. Other items are chained as Link when the
                    ' station setting says new items stop at the end, and as Play otherwise.
                    nli.ChainType = If(_Log.StationSettings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.Link, LogItemChainTypeEnum.Play)
                End If
                nli.ItemStatus = LogItemStatusEnum.ReadyToAir
                ' The favourite's media id is stored in slot 1 of the item's Information.
                nli.Information(1) = fiv.MediaId
                Dim newSeq As LogItemSequence
                If dropInfo.InsertPosition And RelativeInsertPosition.AfterTargetItem Then
                    newSeq = _Log.GetInsertSequenceAfter(targetVmBasic.LogItem.ItemSequence, massEdit, False)
                    nli.EstimatedStartDateTimeUtc = targetVmBasic.LogItem.EstimatedEndUtc
                Else
                    newSeq = _Log.GetInsertSequenceBefore(targetVmBasic.LogItem.ItemSequence, massEdit, False)
                    nli.EstimatedStartDateTimeUtc = targetVmBasic.LogItem.EstimatedStartDateTimeUtc
                End If
                If newSeq.SequenceBase = 0 Then
                    dropInfo.Effects = DragDropEffects.None
                    Return
                End If
                nli.ItemSequence = newSeq
                If _Log.WriteNewItem(nli, False) Then
                    dropInfo.Effects = DragDropEffects.Copy
                    Await RefreshDisplayAsync()
                Else
                    dropInfo.Effects = DragDropEffects.None
                End If
            End Using
            Return
        End If

        Dim mli = DbCoreUIShared.GetMediaItemFromObject(d2)
        ' Data that yields no media item ends the drop without touching Effects.
        If mli Is Nothing Then Return
        If mli.MediaId > 0 Then
            ' A media item with a positive id is read again with binning legacy data and hot keys,
            ' and a reported failure stops the drop with a message.
            Dim res = Await _MyriadDatabaseBasic.MediaBasic.ReadItemAsync(mli.MediaId, StationId, AttributesStationId, MediaItemAdditionalInfoEnum.BinningLegacyData Or MediaItemAdditionalInfoEnum.HotKeys, MediaItemExtraInfoEnum.None, True)
            If res?.FailOrExceptionMessage() > "" Then
                MessageBox.Show(res.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                dropInfo.Effects = DragDropEffects.None
                Return
            End If
            If res?.Result IsNot Nothing Then mli = res.Result
        End If
        Using wc As New WaitCursor()
            Dim tli As LogItem = Nothing
            ' The bound item is loaded only when both the bound media id and the bound position
            ' are nonzero. If that read returns no result, the main item is still inserted alone.
            If mli.BoundItemMediaId AndAlso mli.BoundItemPosition Then
                Dim bmi = Await _MyriadDatabaseBasic.MediaBasic.ReadItemAsync(mli.BoundItemMediaId)
                If bmi?.Result IsNot Nothing Then tli = _Log.GetNewLogItemFromMediaItem(bmi.Result)
            End If
            Dim nli = _Log.GetNewLogItemFromMediaItem(mli)
            Dim newSeq As LogItemSequence
            If dropInfo.InsertPosition And RelativeInsertPosition.AfterTargetItem Then
                newSeq = _Log.GetInsertSequenceAfter(targetVmBasic.LogItem.ItemSequence, massEdit, False)
                nli.EstimatedStartDateTimeUtc = targetVmBasic.LogItem.EstimatedEndUtc
            Else
                newSeq = _Log.GetInsertSequenceBefore(targetVmBasic.LogItem.ItemSequence, massEdit, False)
                nli.EstimatedStartDateTimeUtc = targetVmBasic.LogItem.EstimatedStartDateTimeUtc
            End If
            If newSeq.SequenceBase = 0 Then
                dropInfo.Effects = DragDropEffects.None
                Return
            End If
            nli.ItemSequence = newSeq
            If _Log.WriteNewItem(nli, False) Then
                dropInfo.Effects = DragDropEffects.Copy
                If tli IsNot Nothing Then
                    Dim ok = True
                    ' When the station does not allow bound items next to links, the neighbour on
                    ' the bound side of the new item is read. If that neighbour is a Link, only
                    ' the bound item is skipped, and the main item stays in the log.
                    If Not _Log.StationSettings.LogEditing.AllowBoundItemsNextToLinks Then
                        Select Case mli.BoundItemPosition
                            Case MediaItem.BoundItemPositionEnum.Before
                                Dim pli = _Log.ReadPreviousItem(nli.Reference, LogItemAdditionalInfoEnum.None)
                                If pli IsNot Nothing AndAlso pli.ItemType = MyriadItemTypes.Link Then ok = False
                            Case MediaItem.BoundItemPositionEnum.After
                                Dim nxli = _Log.ReadNextItem(nli.Reference, LogItemAdditionalInfoEnum.None)
                                If nxli IsNot Nothing AndAlso nxli.ItemType = MyriadItemTypes.Link Then ok = False
                        End Select
                    End If
                    If ok Then
                        tli.EstimatedStartDateTimeUtc = nli.EstimatedStartDateTimeUtc
                        Select Case mli.BoundItemPosition
                            Case MediaItem.BoundItemPositionEnum.Before
                                ' The bound item's sequence is taken next to the new item without
                                ' mass edit, regardless of the user's permission.
                                tli.ItemSequence = _Log.GetInsertSequenceBefore(nli.ItemSequence, False, False)
                            Case MediaItem.BoundItemPositionEnum.After
                                tli.ItemSequence = _Log.GetInsertSequenceAfter(nli.ItemSequence, False, False)
                        End Select
                        Dim tmpSeq = tli.ItemSequence
                        ' The bound item is written only when a sequence was found, and the result
                        ' of that write does not change Effects.
                        If tmpSeq.SequenceBase > 0 Then _Log.WriteNewItem(tli, False)
                    End If
                End If
                Await RefreshDisplayAsync()
            Else
                dropInfo.Effects = DragDropEffects.None
            End If
        End Using
    End Function

#End Region

#End Region

    ''' <summary>
    ''' A click on the trash button removes the highlit item, as dropping it there does.
    ''' </summary>
    Private Async Sub TrashCanButton_Click(sender As Object, e As RoutedEventArgs) Handles TrashCanButton.Click
        ' The highlit item of the visible log items is the one removed, and nothing happens when
        ' no item is highlit.
        Dim item = _VisibleLogViewItems?.HighlitItem
        If item?.LogItem Is Nothing Then Return
        Dim itemValue = item.LogItem
        If Not CanDeleteItem(item) Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouDoNotHaveCorrectPermissionsToRemoveThisItemFromLogText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        If Await Me.DeleteItemAsync(item) Then Me.LastTrashedLogItem = itemValue
    End Sub

End Class
