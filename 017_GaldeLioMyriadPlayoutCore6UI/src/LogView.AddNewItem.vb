' Adds a new item of a requested type to the open log, inserting it directly before the row the
' user has highlighted in the log view. One async handler records a usage metric, resolves the
' highlighted log item and then branches on the item type. Each branch gathers the item's details,
' usually through a picker or editor window where cancelling aborts the add. It then asks the log
' for an insert sequence ahead of the highlighted item and writes the item. The display is
' refreshed only after a successful write. Media-item branches may also insert a bound companion
' item next to the new one.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Threading.Tasks

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged
    Implements GongSolutions.Wpf.DragDrop.IDragSource
    Implements GongSolutions.Wpf.DragDrop.IDropTarget
    Implements IViewTileSmartInfoSource

    ''' <summary>
    ''' Entry point for every add-new command; it takes a nullable type so that a command fired
    ''' without a type does nothing. Being an Async Sub, callers cannot await it, and each branch
    ''' returns early whenever the user cancels or no insert position is available.
    ''' </summary>
    Private Async Sub AddNewItemAsync(ByVal itemType As MyriadItemTypes?)
        If itemType IsNot Nothing Then
            Dim prm As New Dictionary(Of String, String)()
            ' The metric is recorded before checking for a highlighted row, so it is counted even
            ' when nothing ends up being added; the caller type is worked out from the current
            ' stack trace.
            prm.Add("callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace).ToString())
            prm.Add("advancedLogDisplayMode", AdvancedLogDisplayMode.ToString())
            prm.Add("itemType", itemType.Value.EnumName)
            MetricsWatcher.TrackEvent("AddNewItem", prm)
            ' A negative HighlitIndex means no row is highlighted, and without a highlighted row
            ' there is no insert position, so nothing happens.
            If _VisibleLogViewItems IsNot Nothing AndAlso _VisibleLogViewItems.HighlitIndex >= 0 Then

                ' The user's mass-edit permission is passed to every GetInsertSequenceBefore call
                ' below for the main new item; bound items always pass False instead.
                Dim massEdit As Boolean = CBool(CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog)
                ' Every branch inserts relative to this item, and its estimated start time is
                ' copied onto the new item because the new item goes directly before it.
                Dim currentItem As LogItem = _VisibleLogViewItems(_VisibleLogViewItems.HighlitIndex).LogItem
                If currentItem IsNot Nothing Then
                    Select Case itemType.Value
                        ' Timed command-style items share one path: propose a time just after the
                        ' highlighted item, let the user adjust it, then build the item from
                        ' scratch.
                        Case MyriadItemTypes.Feed, MyriadItemTypes.RadioElement, MyriadItemTypes.MixerCommand, MyriadItemTypes.Segue, MyriadItemTypes.SoftRecueTime
                            Dim newTime As TimeSpan
                            ' Default early duration of 90 seconds; only the soft recue path uses
                            ' it, and its editor can change it.
                            Dim earlyDuration As TimeSpan = TimeSpan.FromSeconds(90)
                            ' A date part later than Date.MinValue means the estimated start has
                            ' been set; otherwise the item's reference time is used to seed the
                            ' proposed time.
                            If currentItem.EstimatedStartDateTimeUtc.Date > Date.MinValue Then
                                newTime = currentItem.EstimatedStartDateTimeUtc.ToLocalTime.TimeOfDay
                            Else
                                newTime = currentItem.ReferenceDateTimeUtc.ToLocalTime.TimeOfDay
                            End If
                            ' Drops seconds and adds one minute, so an item at 14:37:42 local
                            ' proposes 14:38:00.
                            newTime = New TimeSpan(newTime.Hours, newTime.Minutes, 0) + TimeSpan.FromMinutes(1)
                            ' Near midnight the addition can reach a full day, e.g. 23:59:10
                            ' becomes 24:00:00; the time is then held at 23:59:59.5 so it stays
                            ' within the same day.
                            If newTime >= New TimeSpan(1, 0, 0, 0) Then
                                newTime = New TimeSpan(0, 23, 59, 59, 500)
                            End If
                            ' Soft recue times have their own editor that returns both a time and
                            ' an early duration; the other types only need an hours-and-minutes
                            ' picker.
                            If itemType.Value = MyriadItemTypes.SoftRecueTime Then
                                Dim params As EditSoftTimeWindow.EditSoftTimeWindowParams = New EditSoftTimeWindow.EditSoftTimeWindowParams() With {
                                .SelectedTime = newTime,
                                .EarlyDuration = earlyDuration
                            }
                                Dim result As Boolean = EditSoftTimeWindow.Show(Me, params)
                                ' A False result means the window was cancelled, so nothing is
                                ' added.
                                If Not result Then Exit Sub
                                newTime = params.SelectedTime
                                earlyDuration = params.EarlyDuration
                            Else
                                Dim params As New SelectTimeWindow.SelectTimeWindowParams With {
                                .TimeParts = GaldeLio.Common6.UI.SelectTimeWindow.SelectTimeWindowParams.TimePartsEnum.HoursMinutes
                            }
                                ' The picker's title is the "add new" text formatted with the item
                                ' type's display name; a False return cancels the add.
                                If Not SelectTimeWindow.Show(Me, newTime, String.Format(My.Resources.PlayoutStringResources.AddNew0Text, MediaEngCoreShared.GetItemTypeName(itemType.Value)), , params) Then Exit Sub
                            End If
                            Dim newItem As New LogItem
                            ' A SequenceBase of 0 means no insert position was available ahead of
                            ' the highlighted item, and every branch aborts on it before writing.
                            newItem.ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                            If newItem.ItemSequence.SequenceBase = 0 Then Exit Sub
                            ' The chosen time of day is joined to the local date of the new
                            ' sequence base, then converted back to UTC. For example, base date
                            ' 3rd local with time 14:38 gives 14:38 local on the 3rd.
                            Dim referenceDateLocal As Date = newItem.SequenceBaseDateTimeUtc.ToLocalTime.Date + newTime
                            newItem.ItemType = itemType.Value
                            newItem.ReferenceDateTimeUtc = referenceDateLocal.ToUniversalTime
                            If newItem.ItemType = MyriadItemTypes.SoftRecueTime Then
                                ' Stores the early duration in seconds, e.g. the 90-second default
                                ' becomes 90.0.
                                newItem.Information(1) = CSng(earlyDuration.TotalSeconds)
                            End If
                            newItem.EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                            ' Segues are given Blue status and every other type in this group Red;
                            ' all of them chain regardless of the station's stop-at-end setting.
                            If newItem.ItemType = MyriadItemTypes.Segue Then
                                newItem.ItemStatus = LogItemStatusEnum.Blue
                            Else
                                newItem.ItemStatus = LogItemStatusEnum.Red
                            End If
                            newItem.ChainType = LogItemChainTypeEnum.Chain
                            If _Log.WriteNewItem(newItem, False) Then
                                ' Of the types that reach this path only MixerCommand matches.
                                ' While the automation engine reports it is running, the handler
                                ' waits half a second before refreshing the display.
                                Select Case newItem.ItemType
                                    Case MyriadItemTypes.Split, MyriadItemTypes.MixerCommand
                                        If Qae?.QaeState IsNot Nothing AndAlso Qae.QaeState.IsRunning Then
                                            Await Task.Delay(500)
                                        End If
                                End Select
                                Await RefreshDisplayAsync()
                            End If
                        ' Audio media items are chosen from the database browser, which opens at
                        ' the user's last browsed media.
                        Case MyriadItemTypes.MediaItemAudio
                            Dim selectedMediaItem As MediaItem = DbCoreUIShared.BrowseForMediaItem(CType(_MyriadDatabaseBasic, MyriadDatabase), StationId, CurrentUser, Me, _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId)
                            If selectedMediaItem Is Nothing Then Exit Sub
                            ' The preference is updated as soon as an item is picked, so it is
                            ' kept even if the add is later abandoned.
                            _CurrentUser.Preferences.MediaItems.LastBrowsedMediaId = selectedMediaItem.MediaId
                            ' The log builds the item from the media item, including its type,
                            ' title and timing; Nothing here means no item could be made, so the
                            ' add stops.
                            Dim newItem As LogItem = _Log.GetNewLogItemFromMediaItem(selectedMediaItem)
                            If newItem Is Nothing Then Exit Sub
                            With newItem
                                .ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                                If .ItemSequence.SequenceBase = 0 Then Exit Sub
                                newItem.EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                            End With
                            ' A bound item is only considered after the main item is written,
                            ' because its position is taken from the main item's sequence and
                            ' neighbours.
                            If _Log.WriteNewItem(newItem, False) Then
                                If selectedMediaItem.HasBoundItem Then
                                    Dim addBoundItem As Boolean = True
                                    ' When the station forbids bound items next to links, the
                                    ' neighbour on the side where the bound item would go is
                                    ' checked. If that neighbour is a Link, the bound item is
                                    ' skipped.
                                    If Not _Log.StationSettings.LogEditing.AllowBoundItemsNextToLinks Then
                                        Select Case selectedMediaItem.BoundItemPosition
                                            Case MediaItem.BoundItemPositionEnum.[After]
                                                Dim nextItem As LogItem = _Log.ReadNextItem(newItem.Reference, LogItemAdditionalInfoEnum.None)
                                                If nextItem IsNot Nothing AndAlso nextItem.ItemType = MyriadItemTypes.Link Then
                                                    addBoundItem = False
                                                End If
                                            Case MediaItem.BoundItemPositionEnum.Before
                                                Dim previousItem As LogItem = _Log.ReadPreviousItem(newItem.Reference, LogItemAdditionalInfoEnum.None)
                                                If previousItem IsNot Nothing AndAlso previousItem.ItemType = MyriadItemTypes.Link Then
                                                    addBoundItem = False
                                                End If
                                        End Select
                                    End If
                                    If addBoundItem Then
                                        Dim boundItem As ObjectResult(Of MediaItem)
                                        ' The bound item's media record is loaded by id; a missing
                                        ' result or missing record silently skips it.
                                        boundItem = Await _MyriadDatabaseBasic.MediaBasic.ReadItemAsync(selectedMediaItem.BoundItemMediaId)
                                        If boundItem?.Result IsNot Nothing Then
                                            Dim newboundItem As LogItem = _Log.GetNewLogItemFromMediaItem(boundItem.Result)
                                            If newboundItem IsNot Nothing Then
                                                ' The bound item takes the main item's estimated
                                                ' start. It is placed after or before the main item
                                                ' according to the media item's BoundItemPosition,
                                                ' without mass-edit rights.
                                                newboundItem.EstimatedStartDateTimeUtc = newItem.EstimatedStartDateTimeUtc
                                                Select Case selectedMediaItem.BoundItemPosition
                                                    Case MediaItem.BoundItemPositionEnum.After
                                                        newboundItem.ItemSequence = _Log.GetInsertSequenceAfter(newItem.ItemSequence, False, False)
                                                    Case MediaItem.BoundItemPositionEnum.Before
                                                        newboundItem.ItemSequence = _Log.GetInsertSequenceBefore(newItem.ItemSequence, False, False)
                                                End Select
                                                ' A bound item with no valid insert position is not
                                                ' written. The display is refreshed whether or not
                                                ' the bound item was written, because the main item
                                                ' is already in the log.
                                                If newboundItem.ItemSequence.SequenceBase > 0 Then
                                                    _Log.WriteNewItem(newboundItem, False)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                Await RefreshDisplayAsync()
                            End If
                        ' Links and records are picked from the media library browser, filtered by
                        ' item type and by the local time of the highlighted item. The insert and
                        ' bound-item handling that follows matches the audio branch.
                        Case MyriadItemTypes.Link, MyriadItemTypes.Record
                            Dim browseParamsV2 As New MediaLibrary.BrowseForLibraryItemParams() With {
                            .MyriadItemType = itemType.Value,
                            .LogItemDateTimeLocal = currentItem.EstimatedStartDateTimeUtc.ToLocalTime,
                            .LibraryTilePreferences = LogTilePreferences?.LibraryViewPreferences,
                            .StationId = StationId
                        }
                            ' Returns Nothing when the browser is cancelled, which ends the add.
                            Dim selectedMediaItem As MediaItem = Await PlayoutCoreUIShared.BrowseForLibraryItemAsync(Me, MyriadDatabaseBasic, CurrentUser, MediaEngine, Qae, AppCallback, StationRecentInfo, browseParamsV2)
                            If selectedMediaItem Is Nothing Then Exit Sub
                            Dim newItem As LogItem = _Log.GetNewLogItemFromMediaItem(selectedMediaItem)
                            If newItem Is Nothing Then Exit Sub
                            With newItem
                                .ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                                If .ItemSequence.SequenceBase = 0 Then Exit Sub
                                newItem.EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                            End With
                            If _Log.WriteNewItem(newItem, False) Then
                                ' As with audio items, a bound companion is added next to the new
                                ' item unless the station forbids bound items next to links and
                                ' the neighbour on that side is a Link.
                                If selectedMediaItem.HasBoundItem Then
                                    Dim addBoundItem As Boolean = True
                                    If Not _Log.StationSettings.LogEditing.AllowBoundItemsNextToLinks Then
                                        Select Case selectedMediaItem.BoundItemPosition
                                            Case MediaItem.BoundItemPositionEnum.After
                                                Dim nextItem As LogItem = _Log.ReadNextItem(newItem.Reference, LogItemAdditionalInfoEnum.None)
                                                If nextItem IsNot Nothing AndAlso nextItem.ItemType = MyriadItemTypes.Link Then
                                                    addBoundItem = False
                                                End If
                                            Case MediaItem.BoundItemPositionEnum.Before
                                                Dim previousItem As LogItem = _Log.ReadPreviousItem(newItem.Reference, LogItemAdditionalInfoEnum.None)
                                                If previousItem IsNot Nothing AndAlso previousItem.ItemType = MyriadItemTypes.Link Then
                                                    addBoundItem = False
                                                End If
                                        End Select
                                    End If
                                    If addBoundItem Then
                                        Dim boundItem As ObjectResult(Of MediaItem)
                                        boundItem = Await _MyriadDatabaseBasic.MediaBasic.ReadItemAsync(selectedMediaItem.BoundItemMediaId)
                                        If boundItem?.Result IsNot Nothing Then
                                            Dim newboundItem As LogItem = _Log.GetNewLogItemFromMediaItem(boundItem.Result)
                                            If newboundItem IsNot Nothing Then
                                                newboundItem.EstimatedStartDateTimeUtc = newItem.EstimatedStartDateTimeUtc
                                                Select Case selectedMediaItem.BoundItemPosition
                                                    Case MediaItem.BoundItemPositionEnum.After
                                                        ' The bound item's sequence is taken relative to the
                                                        ' main item's own sequence, so it lands immediately
                                                        ' after or before the main item.
                                                        newboundItem.ItemSequence = _Log.GetInsertSequenceAfter(newItem.ItemSequence, False, False)
                                                    Case MediaItem.BoundItemPositionEnum.Before
                                                        newboundItem.ItemSequence = _Log.GetInsertSequenceBefore(newItem.ItemSequence, False, False)
                                                End Select
                                                If newboundItem.ItemSequence.SequenceBase > 0 Then
                                                    _Log.WriteNewItem(newboundItem, False)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Refresh runs once, after both the main item and any bound item
                                ' have been written.
                                Await RefreshDisplayAsync()
                            End If
                        ' Autohooks start from the station's default auto-hook settings, which are
                        ' stored as JSON in InformationString(1) so the editor can show and change
                        ' them.
                        Case MyriadItemTypes.Autohook
                            Dim newItem As New LogItem

                            With newItem
                                .ItemType = MyriadItemTypes.Autohook
                                ' The insert sequence is taken before the editor opens, so the
                                ' editor receives an item that already has its position.
                                .ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                                If .ItemSequence.SequenceBase = 0 Then Exit Sub
                                .InformationString(1) = JsonConvert.SerializeObject(CloneObject.CloneEx(_Log.StationSettings.AutoHooks.Defaults))
                                ' The editor works on newItem itself; a False return means it was
                                ' cancelled and nothing is written.
                                If Not Await DbCoreUIShared.EditAutoHookAsync(Me, CType(_MyriadDatabaseBasic, MyriadDatabase), StationId, MediaEngine, newItem, True, AppCallback) Then Exit Sub
                                .EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                                ' Whether the new item stops at its end or chains on follows the
                                ' station's NewItemsStopAtEnd setting, as in several branches
                                ' below.
                                .ChainType = If(_Log.StationSettings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.StopAtEnd, LogItemChainTypeEnum.Chain)
                                .ItemStatus = LogItemStatusEnum.Red
                            End With
                            If _Log.WriteNewItem(newItem, False) Then
                                Await RefreshDisplayAsync()
                            End If
                        ' This type is only handled when multi-station voice tracking is on. The
                        ' item is then created as an AdLibPlaceholder rather than a
                        ' VT_Placeholder.
                        Case MyriadItemTypes.VT_Placeholder
                            If MultiStationVoiceTracking Then
                                Dim newItem As New LogItem

                                With newItem
                                    .ItemType = MyriadItemTypes.AdLibPlaceholder
                                    ' The placeholder is marked as not droppable and not
                                    ' trimmable, and overlaps the following item.
                                    .IsDroppable = False
                                    .IsTrimmable = False
                                    .ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                                    If .ItemSequence.SequenceBase = 0 Then Exit Sub
                                    newItem.EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                                    ' The Information(3) value of 101 set here differs from the
                                    ' value 1 used by the plain AdLibPlaceholder branch below.
                                    .Information(3) = 101
                                    .ChainType = LogItemChainTypeEnum.Overlap
                                    .ItemStatus = LogItemStatusEnum.Red
                                End With
                                ' The placeholder editor is shown before writing; the item is
                                ' written only if the editor confirms.
                                If Await DbCoreUIShared.EditVTPlaceholderAsync(Me, CType(Log, MyriadLog), newItem, False, AppCallback) Then
                                    If _Log.WriteNewItem(newItem, False) Then
                                        Await RefreshDisplayAsync()
                                    End If
                                End If
                            End If
                        ' Ad-lib placeholders are configured through an AiVoiceLinkItem wrapped
                        ' around the new log item. Its settings are copied back onto the item once
                        ' the editor confirms.
                        Case MyriadItemTypes.AdLibPlaceholder
                            Dim newItem As New LogItem

                            newItem.ItemType = MyriadItemTypes.AdLibPlaceholder
                            newItem.IsDroppable = False
                            newItem.IsTrimmable = False
                            newItem.ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                            If newItem.ItemSequence.SequenceBase = 0 Then Exit Sub
                            newItem.EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                            newItem.Information(3) = 1
                            newItem.ChainType = LogItemChainTypeEnum.Overlap
                            newItem.ItemStatus = LogItemStatusEnum.Red
                            Dim data As AiVoiceLinkItem = New AiVoiceLinkItem(newItem)
                            ' Starting probabilities passed to the editor: 3 for the next song and
                            ' 2 for the previous song.
                            data.Params.NextSongProbability = 3
                            data.Params.PreviousSongProbability = 2
                            If Await DbCoreUIShared.EditAiVoiceLinkAsync(Me, CType(Log, MyriadLog), newItem, data, MediaEngine, False) Then
                                ' Copies the edited voice-link settings from data back into
                                ' newItem before the item is written.
                                data.SetIntoLogItem(newItem)
                                ' Only when the edited status equals 65536 and the log is a
                                ' MyriadLog does the log place the item itself, using the current
                                ' sequence's items read under a lock.
                                If CInt(data.Status) = 65536 AndAlso TypeOf Log Is MyriadLog Then
                                    CType(Log, MyriadLog).AutoPlaceAiVoiceLink(newItem, data, GetCurrentSequenceItemsViaLock())
                                End If
                                Dim previousItem As LogItem = Nothing
                                ' Finds the highlighted item among the displayed items of the
                                ' current sequence to find the item just before it.
                                Dim currentIndex As Integer = CurrentSequenceLogDisplayItems.IndexOfReference(currentItem.Reference)
                                ' An index from 1 to Count-1 means a preceding displayed item
                                ' exists. Index 0 has none, and a negative index means the item
                                ' was not found.
                                If IsInRange(currentIndex, 1, CurrentSequenceLogDisplayItems.Count - 1) Then
                                    previousItem = CurrentSequenceLogDisplayItems(currentIndex - 1)
                                End If
                                ' After the placeholder is written, its neighbours are protected.
                                ' The item before it becomes neither droppable nor trimmable, and
                                ' the highlighted item becomes not droppable. Each change is saved
                                ' to the log through SetItemFlags.
                                If _Log.WriteNewItem(newItem, False) Then
                                    If previousItem IsNot Nothing Then
                                        previousItem.IsDroppable = False
                                        previousItem.IsTrimmable = False
                                        _Log.SetItemFlags(previousItem.Reference, previousItem.ItemFlags, False)
                                    End If
                                    currentItem.IsDroppable = False
                                    _Log.SetItemFlags(currentItem.Reference, currentItem.ItemFlags, False)
                                    Await RefreshDisplayAsync()
                                End If
                            End If
                        ' Hard sounds use the library browser limited to Sounds content; the built
                        ' item is written without any bound-item handling.
                        Case MyriadItemTypes.HardSound
                            Dim browseParamsV2 As New MediaLibrary.BrowseForLibraryItemParams() With {
                        .MyriadItemType = MyriadItemTypes.HardSound,
                        .RequiredContentType = MediaContentTypesEnum.Sounds,
                        .LogItemDateTimeLocal = currentItem.EstimatedStartDateTimeUtc.ToLocalTime,
                        .LibraryTilePreferences = LogTilePreferences?.LibraryViewPreferences,
                        .StationId = StationId
                    }
                            Dim selectedMediaItem As MediaItem = Await PlayoutCoreUIShared.BrowseForLibraryItemAsync(Me, MyriadDatabaseBasic, CurrentUser, MediaEngine, Qae, AppCallback, StationRecentInfo, browseParamsV2)
                            If selectedMediaItem Is Nothing Then Exit Sub
                            Dim newItem As LogItem = _Log.GetNewLogItemFromMediaItem(selectedMediaItem)
                            If newItem Is Nothing Then Exit Sub
                            With newItem
                                .ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                                If .ItemSequence.SequenceBase = 0 Then Exit Sub
                                newItem.EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                            End With
                            If _Log.WriteNewItem(newItem, False) Then
                                Await RefreshDisplayAsync()
                            End If
                        ' Social media posts are edited first, before any insert position is
                        ' taken, so cancelling leaves the log untouched.
                        Case MyriadItemTypes.SocialMediaPost
                            Dim post = New SocialMedia.SocialMediaPostParams
                            Dim socialMediaFolderName As String = Nothing
                            ' A social media folder is only passed to the editor when the database
                            ' is a full MyriadDatabase; otherwise Nothing is passed.
                            If TypeOf _MyriadDatabaseBasic Is MyriadDatabase Then
                                socialMediaFolderName = CType(_MyriadDatabaseBasic, MyriadDatabase).FileLocations.Social
                            End If

                            If Not DbCoreUIShared.EditSocialMediaPost(Me, _MyriadDatabaseBasic, socialMediaFolderName, CurrentUser, post) Then Return
                            Dim newItem = New LogItem

                            newItem.ItemType = MyriadItemTypes.SocialMediaPost
                            newItem.ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                            If newItem.ItemSequence.SequenceBase = 0 Then Exit Sub
                            newItem.EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                            ' ItemReference records the chosen destinations as concatenated tags
                            ' in a fixed order; choosing Bluesky and Facebook gives "blueface".
                            ' Destinations left unset count as not chosen.
                            newItem.ItemReference = ""
                            If post.PostToBluesky.HasValue AndAlso post.PostToBluesky.Value Then newItem.ItemReference = newItem.ItemReference & "blue"
                            If post.PostToTwitter.HasValue AndAlso post.PostToTwitter.Value Then newItem.ItemReference = newItem.ItemReference & "twit"
                            If post.PostToFacebook.HasValue AndAlso post.PostToFacebook.Value Then newItem.ItemReference = newItem.ItemReference & "face"
                            If post.InAppNotification.HasValue AndAlso post.InAppNotification.Value Then newItem.ItemReference = newItem.ItemReference & "app"
                            ' The message text is used as the item's title and also stored in
                            ' InformationString(1).
                            newItem.ItemTitle = post.MessageToPost

                            newItem.InformationString(1) = post.MessageToPost

                            newItem.ChainType = If(_Log.StationSettings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.StopAtEnd, LogItemChainTypeEnum.Chain)
                            newItem.ItemStatus = LogItemStatusEnum.Red
                            If _Log.WriteNewItem(newItem, False) Then
                                Await RefreshDisplayAsync()
                            End If
                        ' Hardware line items cannot be added in remote mode, and only lines that
                        ' take a single transition can be chosen.
                        Case MyriadItemTypes.HardwareLine
                            If Not RemoteMode Then
                                Dim param As New Schedule.SelectHardwareLineParams() With {.RequiredLineType = HardwareLineTypeEnum.SingleTransition}
                                If Not PlayoutCoreUIShared.SelectHardwareLine(Me, _MyriadDatabaseBasic, HardwareManager, CurrentUser, param) Then Exit Sub
                                ' Errors raised while building or writing the item are shown to
                                ' the user through ReportError instead of escaping the async
                                ' handler.
                                Try
                                    Dim newItem As New LogItem
                                    With newItem
                                        .ItemType = MyriadItemTypes.HardwareLine
                                        .ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                                        If .ItemSequence.SequenceBase = 0 Then Exit Sub
                                        newItem.EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                                        Dim lineText As String = ""
                                        ' The title starts with the line description from the
                                        ' hardware manager when a manager is present. If the
                                        ' manager has no information for that line, the title
                                        ' starts empty. With no manager at all, the picker's own
                                        ' line explanation is used.
                                        If HardwareManager IsNot Nothing Then
                                            Dim lineInfo As HardwareLineInformation = HardwareManager.GetLineInformation(param.DeviceConnectionIndex, param.LineIndex)
                                            If lineInfo IsNot Nothing Then
                                                lineText = lineText & lineInfo.Description
                                            End If
                                        Else
                                            lineText = lineText & param.LineIndexExplanation
                                        End If
                                        ' Active and inactive states get the localised On and Off
                                        ' words; any other state is described by its enum
                                        ' description.
                                        Select Case param.LineState
                                            Case HardwareLineStateEnum.Active
                                                lineText = lineText & " " & GeneralResources.OnText
                                            Case HardwareLineStateEnum.Inactive
                                                lineText = lineText & " " & GeneralResources.OffText
                                            Case Else
                                                lineText = lineText & " " & EnumFunctions.EnumDescription(param.LineState)
                                        End Select
                                        newItem.ItemTitle = lineText
                                        newItem.Information(1) = param.DeviceConnectionIndex * 100 + param.LineIndex
                                        ' The chosen line state is stored as its integer value in
                                        ' Information(2).
                                        newItem.Information(2) = CInt(param.LineState)
                                        newItem.ChainType = If(_Log.StationSettings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.StopAtEnd, LogItemChainTypeEnum.Chain)
                                        newItem.ItemStatus = LogItemStatusEnum.Red

                                    End With
                                    If _Log.WriteNewItem(newItem, False) Then
                                        Await RefreshDisplayAsync()
                                    End If
                                Catch ex As Exception
                                    ReportError(My.Resources.PlayoutStringResources.AddingHardwareLineToLogText, ex)
                                End Try
                            End If
                        ' Notes start with an empty ItemReference and get their text from the
                        ' notes editor. The insert sequence is taken before the editor runs, and
                        ' cancelling the editor adds nothing.
                        Case MyriadItemTypes.Note
                            Dim newItem As New LogItem
                            With newItem
                                .ItemType = MyriadItemTypes.Note
                                .ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                                If .ItemSequence.SequenceBase = 0 Then Exit Sub
                                .EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                                .ItemReference = ""
                                If Not DbCoreUIShared.EditLogItemNotes(Me, _MyriadDatabaseBasic, CurrentUser, True, newItem) Then Exit Sub
                                .ChainType = If(_Log.StationSettings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.StopAtEnd, LogItemChainTypeEnum.Chain)
                                .ItemStatus = LogItemStatusEnum.Red
                            End With
                            If _Log.WriteNewItem(newItem, False) Then
                                Await RefreshDisplayAsync()
                            End If
                        ' Split items need a split group picked from the database and are not
                        ' offered in remote mode. Choosing no group adds nothing.
                        Case MyriadItemTypes.Split
                            If Not RemoteMode Then
                                Dim group As MyriadCore6.Splits.SplitGroup = Await DbCoreUIShared.BrowseForSplitItemAsync(Me, CType(_MyriadDatabaseBasic, MyriadDatabase), StationId, CurrentUser)
                                If group IsNot Nothing Then
                                    Dim li As New LogItem
                                    With li
                                        .ItemSequence = _Log.GetInsertSequenceBefore(currentItem.ItemSequence, massEdit, False)
                                        If .ItemSequence.SequenceBase = 0 Then Exit Sub
                                        .EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                                        .ItemType = itemType.Value
                                        .ItemTitle = group.GroupTitle
                                        ' The group id goes in Information(1), and the shortest
                                        ' and longest lengths are stored in seconds in
                                        ' Information(2) and Information(3). The effective length
                                        ' becomes the item's actual length.
                                        .Information(1) = group.GroupId
                                        .ActualLength = group.EffectiveLength
                                        .Information(2) = CSng(group.ShortestLength.TotalSeconds)
                                        .Information(3) = CSng(group.LongestLength.TotalSeconds)
                                        ' Sweeper groups overlap the next item. Other groups
                                        ' follow the station's stop-at-end setting.
                                        If group.IsSweeper Then
                                            .ChainType = LogItemChainTypeEnum.Overlap
                                        Else
                                            .ChainType = If(_Log.StationSettings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.StopAtEnd, LogItemChainTypeEnum.Chain)
                                        End If
                                        ' A group with a positive effective length gets Red
                                        ' status; a zero length gets Blue.
                                        .ItemStatus = If(group.EffectiveLength.TotalSeconds > 0, LogItemStatusEnum.Red, LogItemStatusEnum.Blue)
                                        .EstimatedStartDateTimeUtc = currentItem.EstimatedStartDateTimeUtc
                                    End With
                                    If _Log.WriteNewItem(li, False) Then
                                        ' After a split is written, the handler waits half a
                                        ' second before refreshing while the automation engine
                                        ' reports it is running.
                                        Select Case li.ItemType
                                            Case MyriadItemTypes.Split, MyriadItemTypes.MixerCommand
                                                If Qae?.QaeState IsNot Nothing AndAlso Qae.QaeState.IsRunning Then
                                                    Await Task.Delay(500)
                                                End If
                                        End Select
                                        Await RefreshDisplayAsync()
                                    End If
                                End If
                            End If
                    End Select
                End If
            End If
        End If
    End Sub

End Class
