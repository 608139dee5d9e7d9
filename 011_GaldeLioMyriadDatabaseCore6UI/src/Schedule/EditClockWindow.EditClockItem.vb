' Edits one line of the clock being edited in this window, choosing a dialog by the line's item
' type and writing the result back. Library and advert lines are replaced: a fresh LogItem is
' built from the edited values and stored at the same position through SetClockItemAsync. Most
' other types are changed in place on the existing LogItem, and bindings are refreshed by raising
' property-change notifications. After a confirmed edit, the code usually refreshes the stored
' line title through ScheduleStorage.UpdateClockLineTitle, recalculates start times through
' UpdateClockItemsStartTimesAsync, or both. A cancelled dialog returns early and skips these
' follow-up steps.
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports Telerik.Windows.Controls

Namespace Schedule
    Partial Public Class EditClockWindow
        Inherits System.Windows.Window

#Region "Functions"

        ''' <summary>
        ''' Being an Async Sub, callers cannot await this method, and control goes back to the
        ''' caller at the first Await. Most exits log ExitMethod2 to pair with the EnterMethod2
        ''' below, but a few early returns in the voice-link branch exit without logging.
        ''' </summary>
        Private Async Sub ExecuteEditClockItemAsync(itemVm As ClockItemViewModel)
            ___BRDebug.EnterMethod2(DebugMode.Detail, "")
            If itemVm Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Detail, "No ItemVM")
                Exit Sub
            End If
            ' The position is needed later so SetClockItemAsync can replace the line in place. A
            ' view model that is no longer in ClockItemViews is ignored.
            Dim index As Integer = ClockItemViews.IndexOf(itemVm)
            If index < 0 Then
                ___BRDebug.ExitMethod2(DebugMode.Detail, "Item not found")
                Exit Sub
            End If

            ___BRDebug.Append($"Current info: '{itemVm.LogItem.ToString}'", DebugMode.Detail, DebugIndent.None)

            ' These values are captured before any dialog runs. The library and split branches
            ' compare against the original media id, and they restore the original chain type when
            ' the selection is unchanged.
            Dim chainType As LogItemChainTypeEnum = itemVm.LogItem.ChainType
            Dim originalMediaId As Integer = itemVm.LogItem.MediaId
            Dim itemType As MyriadItemTypes = itemVm.LogItem.ItemType

            ' A Clock-type line with a positive MediaId is dispatched as MediaItem instead of
            ' Clock.
            If itemType = MyriadItemTypes.Clock AndAlso itemVm.LogItem.MediaId > 0 Then
                itemType = MyriadItemTypes.MediaItem
            End If

            Select Case itemType
                ' Library items are edited on a deep copy, so a cancelled dialog leaves the
                ' existing line untouched.
                Case MyriadItemTypes.Cue, MyriadItemTypes.LinkFile, MyriadItemTypes.PlaceholderMedia, MyriadItemTypes.WaveFile
                    ' Library item
                    Dim editLogItemWindow As EditClockItemWindow = New EditClockItemWindow(Me.MyriadDatabase, Me.Station.FamilyStationId, SchedulePlusFeaturesEnabled, ListenerRequestsFeatureEnabled, _AppCallback) With {.Owner = Me}
                    CenterOverElement(editLogItemWindow, Me)
                    ' Edit Copy
                    Dim item As LogItem = itemVm.LogItem
                    Dim newItem As LogItem = item.DeepCopy
                    ' Placeholder media and wave files go through the synchronous EditMediaItem
                    ' dialog. Cues and link files use the awaited library editor.
                    If itemType = MyriadItemTypes.PlaceholderMedia OrElse itemType = MyriadItemTypes.WaveFile Then
                        If Not editLogItemWindow.EditMediaItem(newItem) Then
                            ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                            Exit Sub
                        End If
                    Else
                        Dim result As Boolean = Await editLogItemWindow.EditLibraryItemAsync(newItem)
                        If Not result Then
                            ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                            Exit Sub
                        End If
                    End If
                    ' A positive MediaId means the edited copy points at a library media item. The
                    ' line is rebuilt from that media item so its defaults come from the media
                    ' record. Zero and negative ids take the Else path.
                    If newItem.MediaId > 0 Then
                        ' Use SharedPlayoutLog due to Settings on New Item
                        Dim item2 As MediaItem = MyriadDatabase.Media.ReadItem(newItem.MediaId, AttributesStationId, MediaItemAdditionalInfoEnum.IncludeVoiceTracks Or MediaItemAdditionalInfoEnum.IncludeMetadata Or MediaItemAdditionalInfoEnum.IncludeItemAttributes, True, False)
                        If item2 IsNot Nothing Then
                            ' Change Log Item type based on Media Item type
                            Dim medialog As MyriadLog = MyriadDatabase.GetSharedPlayoutLog(Me.Station.FamilyStationId, False)
                            ' If there is no shared playout log, or it produces no item, nothing
                            ' is replaced. The title update at the end of this Case then runs with
                            ' the edited copy instead.
                            Dim newLogItem As LogItem = medialog?.GetNewLogItemFromMediaItem(item2)
                            If newLogItem IsNot Nothing Then
                                ' Attributes are copied only when the media item has any, so an
                                ' empty list leaves the scheduler settings as
                                ' GetNewLogItemFromMediaItem produced them.
                                If item2.ItemAttributes.Count > 0 Then
                                    ' 29 Sep 2022 Add Media Item Attributes to Scheduler Settings
                                    newLogItem.SchedulerSettings.AddItemAttributes(item2.ItemAttributes.ToList)
                                End If
                                ' The flags the user set in the dialog are carried from the edited
                                ' copy onto the rebuilt item.
                                newLogItem.IsLocked = newItem.IsLocked
                                newLogItem.IsTrimmable = newItem.IsTrimmable
                                newLogItem.IsDroppable = newItem.IsDroppable
                                newLogItem.IsRequestPosition = newItem.IsRequestPosition
                                ' RequestMaxAge is carried over only for request positions, so
                                ' other lines keep the value the rebuilt item already has.
                                If newLogItem.IsRequestPosition Then
                                    newLogItem.SchedulerSettings.RequestMaxAge = newItem.SchedulerSettings.RequestMaxAge
                                End If
                                ' When the media changes, the new item's sweeper flag can flip the
                                ' original chain type. For example, Recurring plus a sweeper
                                ' becomes FixedDuration, and FixedDuration plus a non-sweeper
                                ' becomes Recurring. Any other combination keeps the chain type
                                ' the rebuilt item came with. When the media id is unchanged, the
                                ' original chain type is restored.
                                If originalMediaId <> newLogItem.MediaId Then
                                    ' If changing items, use item's IsSweeper to determine CT
                                    If chainType = LogItemChainTypeEnum.Recurring AndAlso item2.IsSweeper Then
                                        newLogItem.ChainType = LogItemChainTypeEnum.FixedDuration
                                    ElseIf chainType = LogItemChainTypeEnum.FixedDuration AndAlso Not item2.IsSweeper Then
                                        newLogItem.ChainType = LogItemChainTypeEnum.Recurring
                                    End If
                                    ' Replacing a wave file with a link file or cue forces
                                    ' Trimmable and Droppable on. This overrides the flags copied
                                    ' from the dialog above.
                                    If item.ItemType = MyriadItemTypes.WaveFile And (newLogItem.ItemType = MyriadItemTypes.LinkFile OrElse newLogItem.ItemType = MyriadItemTypes.Cue) Then
                                        newLogItem.IsTrimmable = True
                                        newLogItem.IsDroppable = True
                                    End If
                                Else
                                    ' If not changing items then Always allow Chain Type to be changed manually
                                    newLogItem.ChainType = chainType
                                End If
                                ' newItem is reassigned after the replacement so the title update
                                ' below works on the item now stored in the clock.
                                Await SetClockItemAsync(index, newLogItem)
                                newItem = newLogItem
                            End If
                        End If
                    Else
                        ' With no positive media id, a blank line of the same type is created. Its
                        ' default chain type is immediately overwritten with the original one.
                        Dim newClockItem As LogItem = Clock.GetNewLogItem(newItem.ItemType, _DefaultChainType, _MyriadDatabase)
                        newClockItem.ChainType = chainType
                        newClockItem.IsLocked = newItem.IsLocked
                        newClockItem.IsTrimmable = newItem.IsTrimmable
                        newClockItem.IsDroppable = newItem.IsDroppable
                        newClockItem.IsRequestPosition = newItem.IsRequestPosition
                        If newClockItem.IsRequestPosition Then
                            newClockItem.SchedulerSettings.RequestMaxAge = newItem.SchedulerSettings.RequestMaxAge
                        End If
                        ' Title and artists are cleared because no media record supplies them
                        ' here; only the packet case below sets a title again.
                        newClockItem.ItemTitle = ""
                        newClockItem.Artists.Clear()
                        ' Packet lines store the packet id as a negative media id. For example, -5
                        ' reads packet 5. Values of -1 and 0 are not treated as packets.
                        If newItem.MediaId <= -2 Then
                            ' Packet
                            newClockItem.MediaId = newItem.MediaId
                            ' If the packet lookup returns Nothing, the null-conditional leaves
                            ' packetInfo empty, and the title stays blank.
                            Dim packetInfo As Packets.MediaPacketInfo = (Await MyriadDatabase.Media.ReadMediaPacketInfoAsync(newItem.MediaId * -1))?.Result
                            If packetInfo IsNot Nothing Then
                                newClockItem.ItemTitle = "(Packet) " & packetInfo.PacketName
                            End If
                        End If
                        newClockItem.SchedulerSettings = newItem.SchedulerSettings
                        ' Information slots 2 through 6 are copied from the edited copy. Slot 1
                        ' keeps the value GetNewLogItem gave it.
                        For n As Integer = 2 To 6
                            newClockItem.Information(n) = newItem.Information(n)
                        Next
                        Await SetClockItemAsync(index, newClockItem)
                        newItem = newClockItem
                    End If
                    ' Update Title of Media Item
                    MyriadDatabase.ScheduleStorage.UpdateClockLineTitle(Me.Station.FamilyStationId, newItem)
                ' Unlike library items, the advert dialog is handed the live LogItem, not a copy.
                ' A fresh item built from its edited fields then replaces the line.
                Case MyriadItemTypes.AdvertBreak, MyriadItemTypes.AdvertBreakMarker
                    Dim editAdvertWindow As EditAdvertBreakLogItemWindow = New EditAdvertBreakLogItemWindow(Me.MyriadDatabase, Me.Station.FamilyStationId, SchedulePlusFeaturesEnabled) With {.Owner = Me}
                    CenterOverElement(editAdvertWindow, Me)
                    Dim advertItem As LogItem = itemVm.LogItem
                    ___BRDebug.Append($"Current Advert Settings: {advertItem.ReferenceDateTimeUtc} {advertItem.Information(2)}", DebugMode.Detail, DebugIndent.None)
                    If Not editAdvertWindow.EditAdvertItem(advertItem, True) Then
                        ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                        Exit Sub
                    End If
                    ___BRDebug.Append($"New Advert Settings: {advertItem.ReferenceDateTimeUtc} {advertItem.Information(2)}", DebugMode.Detail, DebugIndent.None)
                    ' Only the fields listed here carry over to the replacement. Anything else on
                    ' the edited advert item is dropped.
                    Dim newAdvertItem As LogItem = Clock.GetNewLogItem(advertItem.ItemType, _DefaultChainType, _MyriadDatabase)
                    newAdvertItem.ChainType = chainType
                    newAdvertItem.IsLocked = advertItem.IsLocked
                    newAdvertItem.IsTrimmable = advertItem.IsTrimmable
                    newAdvertItem.IsDroppable = advertItem.IsDroppable
                    newAdvertItem.InformationString(1) = advertItem.InformationString(1)
                    newAdvertItem.Information(2) = advertItem.Information(2)
                    newAdvertItem.SchedulerSettings = advertItem.SchedulerSettings
                    newAdvertItem.Settings = advertItem.Settings
                    newAdvertItem.ReferenceDateTimeUtc = advertItem.ReferenceDateTimeUtc
                    ___BRDebug.Append($"Set ClockItem to: '{newAdvertItem.ToString}'", DebugMode.Detail, DebugIndent.None)
                    Await SetClockItemAsync(index, newAdvertItem)
                    advertItem = newAdvertItem
                    MyriadDatabase.ScheduleStorage.UpdateClockLineTitle(Me.Station.FamilyStationId, advertItem)
                ' Time items are changed in place by the dialog and are not replaced.
                ' NotifyPropertyChanged is raised on the view model without a property name.
                Case MyriadItemTypes.CueInPoint, MyriadItemTypes.CueOutPoint, MyriadItemTypes.IcsSplitID, MyriadItemTypes.AtomSplitId
                    ' Time Item
                    Dim editLogItemWindow As EditClockItemWindow = New EditClockItemWindow(Me.MyriadDatabase, Me.Station.FamilyStationId, SchedulePlusFeaturesEnabled, ListenerRequestsFeatureEnabled, _AppCallback) With {.Owner = Me}
                    CenterOverElement(editLogItemWindow, Me)
                    Dim timeItem As LogItem = itemVm.LogItem
                    If Not editLogItemWindow.EditTimeItem(timeItem) Then
                        ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                        Exit Sub
                    End If
                    ' Update any Live Source Time Starts
                    itemVm.NotifyPropertyChanged()
                    Await UpdateClockItemsStartTimesAsync()
                ' ItemReference stores the post destinations as concatenated tags, matched as
                ' case-insensitive substrings. For example, "twitapp" turns on Twitter and in-app
                ' notification. The message to post lives in InformationString(1).
                Case MyriadItemTypes.ContentTxAnchor
                    Dim anchorItem As LogItem = itemVm.LogItem
                    Dim postParams As SocialMedia.SocialMediaPostParams = New SocialMedia.SocialMediaPostParams
                    If anchorItem.ItemReference > "" Then
                        postParams.PostToTwitter = anchorItem.ItemReference.IndexOf("twit", StringComparison.CurrentCultureIgnoreCase) >= 0
                        postParams.PostToFacebook = anchorItem.ItemReference.IndexOf("face", StringComparison.CurrentCultureIgnoreCase) >= 0
                        postParams.PostToBluesky = anchorItem.ItemReference.IndexOf("blue", StringComparison.CurrentCultureIgnoreCase) >= 0
                        postParams.InAppNotification = anchorItem.ItemReference.IndexOf("app", StringComparison.CurrentCultureIgnoreCase) >= 0
                    End If
                    postParams.MessageToPost = anchorItem.InformationString(1)

                    Dim socialMediaPath As String = Nothing
                    ' A social media folder is passed only when the database is the concrete
                    ' MyriadDatabase. Otherwise the editor receives Nothing.
                    If TypeOf _MyriadDatabase Is MyriadDatabase Then
                        socialMediaPath = CType(_MyriadDatabase, MyriadDatabaseBase).FileLocations.Social
                    End If

                    If Not DbCoreUIShared.EditSocialMediaPost(Me, _MyriadDatabase, socialMediaPath, Nothing, postParams) Then
                        ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                        Exit Sub
                    End If

                    ' Update Details
                    anchorItem.ItemReference = ""
                    ' The tags are rebuilt in the fixed order twit, face, blue, app. Any other
                    ' text that was in ItemReference is discarded.
                    If postParams.PostToTwitter Then
                        anchorItem.ItemReference &= "twit"
                    End If
                    If postParams.PostToFacebook Then
                        anchorItem.ItemReference &= "face"
                    End If
                    If postParams.PostToBluesky Then
                        anchorItem.ItemReference &= "blue"
                    End If
                    If postParams.InAppNotification Then
                        anchorItem.ItemReference &= "app"
                    End If
                    ' The message doubles as the line title, so both fields are kept identical.
                    anchorItem.ItemTitle = postParams.MessageToPost
                    anchorItem.InformationString(1) = postParams.MessageToPost
                    anchorItem = Nothing

                    Await UpdateClockItemsStartTimesAsync()
                Case MyriadItemTypes.HardwareLine
                    Dim lineItem As LogItem = itemVm.LogItem
                    ' For hardware lines, Information(1) holds the line index and Information(2)
                    ' the line state. The dialog edits lineParams, and the values are read back
                    ' from it only after the dialog is confirmed.
                    Dim lineParams As SelectHardwareLineParams = New SelectHardwareLineParams With {
                            .RequiredLineType = HardwareLineTypeEnum.MediaOutput,
                            .LineIndex = CInt(lineItem.Information(1)),
                            .LineState = CType(lineItem.Information(2), HardwareLineStateEnum)
                    }
                    Dim selectHardwareLineWindow As SelectHardwareLineWindowBasic = New SelectHardwareLineWindowBasic(lineParams) With {.Owner = Me}

                    CenterOverElement(selectHardwareLineWindow, Me)

                    If Not selectHardwareLineWindow.ShowDialog = True Then
                        ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                        Exit Sub
                    End If
                    ' The chosen values are written straight into the existing LogItem. The title
                    ' is then refreshed through the view model's item.
                    lineItem.Information(1) = lineParams.LineIndex
                    lineItem.Information(2) = CInt(lineParams.LineState)
                    lineItem = Nothing
                    MyriadDatabase.ScheduleStorage.UpdateClockLineTitle(Me.Station.FamilyStationId, itemVm.LogItem)
                    Await UpdateClockItemsStartTimesAsync()
                Case MyriadItemTypes.AutoHook
                    Dim hookItem As LogItem = itemVm.LogItem
                    ' The auto hook is edited in place on the live LogItem. This call passes
                    ' StationId, while the other branches pass FamilyStationId.
                    Dim result As Boolean = Await DbCoreUIShared.EditAutoHookAsync(Me, _MyriadDatabase, Station.StationId, Nothing, itemVm.LogItem, False, _AppCallback)
                    If Not result Then
                        ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                        Exit Sub
                    End If
                    hookItem.NotifyPropertyChanged("ItemTitle")
                    hookItem.NotifyPropertyChanged("ItemSubTitle")
                    hookItem = Nothing
                    Await UpdateClockItemsStartTimesAsync()
                Case MyriadItemTypes.VoiceLinkPlaceholder
                    ' Voice-link placeholders and AI voice links share this item type. A line that
                    ' is neither returns without logging or refreshing anything. A missing shared
                    ' playout log also returns silently.
                    If itemVm.LogItem.IsVoiceLinkPlaceholder Then
                        Dim voiceItem As LogItem = itemVm.LogItem
                        Dim sharedPlayoutLog As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(Me.Station?.FamilyStationId, False)
                        If sharedPlayoutLog Is Nothing Then
                            Exit Sub
                        End If
                        Dim editLogItemWindow As ScheduledLog.EditVTPlaceholderWindow = New ScheduledLog.EditVTPlaceholderWindow(Me.MyriadDatabase, sharedPlayoutLog, _DirectoryDatabase, voiceItem, _AppCallback)
                        editLogItemWindow.Owner = Me
                        CenterOverElement(editLogItemWindow, Me)
                        ' Information must load successfully before the dialog is shown. A failed
                        ' load is logged separately from a user cancel.
                        Dim result As Boolean = Await editLogItemWindow.LoadInformationAsync
                        If Not result Then
                            ___BRDebug.ExitMethod2(DebugMode.Detail, "Failed to load information")
                            Exit Sub
                        End If
                        If editLogItemWindow.ShowDialog = False Then
                            ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                            Exit Sub
                        End If
                        itemVm.NotifyPropertyChanged("ItemTitle")
                        itemVm.NotifyPropertyChanged("ItemSubTitle")
                        itemVm.NotifyPropertyChanged("SimpleTitle")
                    ElseIf itemVm.LogItem.IsAiVoiceLink Then
                        Dim voiceItem As LogItem = itemVm.LogItem
                        ' Without a configured voice source, the AI voice link is not edited. The
                        ' title and start-time updates after this If still run.
                        If StationSettings.AiVoiceLink.HasVoiceSource Then

                            ' Get Shared Log
                            Dim sharedPlayoutLog As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(Me.Station?.FamilyStationId, False)
                            If sharedPlayoutLog Is Nothing Then
                                Exit Sub
                            End If

                            ' The editor receives a deep copy of the original alongside a wrapper
                            ' built from the live item. The wrapper's result is written back into
                            ' the LogItem only after the edit is confirmed.
                            Dim originalLogItem As LogItem = itemVm.LogItem.DeepCopy
                            ' Setup Item
                            Dim item As AiVoiceLinkItem = New AiVoiceLinkItem(itemVm.LogItem)

                            ' Create VL Script
                            Dim result As Boolean = Await DbCoreUIShared.EditAiVoiceLinkAsync(Me, sharedPlayoutLog, originalLogItem, item, _AppCallback?.GetMediaEngine(Me.Station.StationId), True)
                            If Not result Then
                                ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                                Exit Sub
                            End If

                            ' Set into item
                            item.SetIntoLogItem(itemVm.LogItem)
                            voiceItem.NotifyPropertyChanged("ItemTitle")
                            voiceItem.NotifyPropertyChanged("ItemSubTitle")
                        End If
                        voiceItem = Nothing
                    Else
                        Exit Sub
                    End If
                    MyriadDatabase.ScheduleStorage.UpdateClockLineTitle(Me.Station.FamilyStationId, itemVm.LogItem)
                    Await UpdateClockItemsStartTimesAsync()
                Case MyriadItemTypes.VariableDuration
                    ' For split lines, Information(1) holds the split group id. The browser opens
                    ' with that group selected.
                    Dim oldMediaId As Single = itemVm.LogItem.Information(1)
                    Dim splitItem As LogItem = itemVm.LogItem
                    Dim selectedGroup As SplitGroup = Await DbCoreUIShared.BrowseForSplitItemAsync(Me, _MyriadDatabase, Nothing, Nothing, CInt(splitItem.Information(1)))
                    ' If nothing is selected, the line is left as it was, but the refresh and
                    ' start-time update below still run.
                    If selectedGroup IsNot Nothing Then
                        splitItem.ItemTitle = selectedGroup.GroupTitle
                        splitItem.Information(1) = selectedGroup.GroupId
                        splitItem.ActualLength = selectedGroup.EffectiveLength
                        ' Information(2) and Information(3) store the group's shortest and longest
                        ' lengths in seconds. The status becomes HasMedia only when the effective
                        ' length is above zero.
                        splitItem.Information(2) = selectedGroup.ShortestLength.TotalSeconds
                        splitItem.Information(3) = selectedGroup.LongestLength.TotalSeconds
                        splitItem.ItemStatus = If(selectedGroup.EffectiveLength.TotalSeconds > 0, LogItemStatusEnum.HasMedia, LogItemStatusEnum.NoMedia)
                        ' The chain type follows the same sweeper rule as library items: it can
                        ' flip when the selection changes, and the original value is restored when
                        ' it does not.
                        If oldMediaId <> selectedGroup.MediaId Then
                            ' If changing items, use item's IsSweeper to determine CT
                            If chainType = LogItemChainTypeEnum.Recurring AndAlso selectedGroup.IsSweeper Then
                                splitItem.ChainType = LogItemChainTypeEnum.FixedDuration
                            ElseIf chainType = LogItemChainTypeEnum.FixedDuration AndAlso Not selectedGroup.IsSweeper Then
                                splitItem.ChainType = LogItemChainTypeEnum.Recurring
                            End If
                        Else
                            ' If not changing items then Always allow Chain Type to be changed manually
                            splitItem.ChainType = chainType
                        End If
                    End If
                    itemVm.NotifyPropertyChanged("ClockEditorInfo")
                    splitItem = Nothing
                    Await UpdateClockItemsStartTimesAsync()
                Case MyriadItemTypes.Notes
                    ' Notes are edited in place on the live LogItem. CurrentUser is passed along
                    ' with the edit.
                    If Not DbCoreUIShared.EditLogItemNotes(Me, _MyriadDatabase, CurrentUser, True, itemVm.LogItem) Then
                        ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                        Exit Sub
                    End If
                    MyriadDatabase.ScheduleStorage.UpdateClockLineTitle(Me.Station.FamilyStationId, itemVm.LogItem)
                    Await UpdateClockItemsStartTimesAsync()
                Case MyriadItemTypes.ClockInClock
                    Dim editLogItemWindow As EditClockItemWindow = New EditClockItemWindow(Me.MyriadDatabase, Me.Station.FamilyStationId, SchedulePlusFeaturesEnabled, ListenerRequestsFeatureEnabled, _AppCallback) With {.Owner = Me}
                    CenterOverElement(editLogItemWindow, Me)
                    ' The clock is cast to ClockInfo to pass its reference to the dialog. If Clock
                    ' is not a ClockInfo, CType throws InvalidCastException.
                    Dim result As Boolean = Await editLogItemWindow.EditClockInClockItemAsync(itemVm.LogItem, CType(Clock, ClockInfo).ClockReference)
                    If Not result Then
                        ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                        Exit Sub
                    End If
                    ' Update any Live Source Time Starts
                    Await UpdateClockItemsStartTimesAsync()
                    ' Update Title of Media Item
                    MyriadDatabase.ScheduleStorage.UpdateClockLineTitle(Me.Station.FamilyStationId, itemVm.LogItem)
                Case MyriadItemTypes.StationRule
                    Dim editLogItemWindow As EditClockItemWindow = New EditClockItemWindow(Me.MyriadDatabase, Me.Station.FamilyStationId, SchedulePlusFeaturesEnabled, ListenerRequestsFeatureEnabled, _AppCallback) With {.Owner = Me}
                    CenterOverElement(editLogItemWindow, Me)

                    ' Station rule lines are edited in place by the shared clock item dialog,
                    ' followed by the same refreshes as clock-in-clock lines.
                    Dim result As Boolean = Await editLogItemWindow.EditStationRulesItemAsync(itemVm.LogItem)
                    If Not result Then
                        ___BRDebug.ExitMethod2(DebugMode.Detail, "User cancelled")
                        Exit Sub
                    End If
                    ' Update any Live Source Time Starts
                    Await UpdateClockItemsStartTimesAsync()
                    ' Update Title of Media Item
                    MyriadDatabase.ScheduleStorage.UpdateClockLineTitle(Me.Station.FamilyStationId, itemVm.LogItem)

                ' Any other item type, including lines reclassified as MediaItem above, has no
                ' editor here and is left unchanged.
                Case Else
                    ' Abort
                    ___BRDebug.ExitMethod2(DebugMode.Detail, "Not editable item")
                    Exit Sub
            End Select
            ' This is reached only after a confirmed edit in one of the cases above.
            ___BRDebug.ExitMethod2(DebugMode.Detail, "")

        End Sub

#End Region

    End Class
End Namespace
