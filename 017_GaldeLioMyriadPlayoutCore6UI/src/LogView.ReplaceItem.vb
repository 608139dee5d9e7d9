' Replaces a media item in the displayed log with a library item the user picks, keeping the
' original log position. The target is taken from the argument or the highlighted row, then
' re-read from the log with serial number information. A library browser is seeded from its
' content type and class attribute. The chosen item is filled into the record, and previous
' attributes it also carries are restored. After a successful write, the view model and the locked
' sequence cache are updated, the selected sequence is cleared, and the display refreshes.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MediaLibrary
Imports GaldeLio.MyriadDatabaseCore6.MyriadLog
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GongSolutions.Wpf.DragDrop
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Collections.Generic
Imports System.Windows
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.RibbonView
Imports Telerik.Windows.Controls.TreeView
Imports Telerik.Windows.Data
Imports Telerik.Windows.Controls.GridView
Imports System.Linq

Partial Public Class LogView
    Inherits UserControl
    Implements INotifyPropertyChanged
    Implements IDragSource
    Implements IDropTarget
    Implements IRowReorderBehaviorDropHandler
    Implements IViewTilePreferences
    Implements IViewTileSmartInfoSource
    Implements IViewTileDatabase
    Implements IViewTileDatabaseBasic
    Implements IViewTileStation
    Implements IViewRibbon
    Implements IViewTilePlayout
    Implements IViewTileEngine
    Implements IViewTileQae
    Implements IViewTileHardware
    Implements IViewTileDirectory
    Implements IViewTileReplication
    Implements IViewTileScheduledLog
    Implements IViewTileNotification
    Implements IJogable

    Private Async Sub ReplaceItemAsync(ByVal itemVm As QaeLogItemViewModel)
        ' With no argument, the highlighted item of the visible list is used; with no list or no
        ' highlight the method returns silently.
        If itemVm Is Nothing Then
            If _VisibleLogViewItems Is Nothing Then
                Exit Sub
            End If
            Dim tempItemVm As QaeLogItemViewModel = _VisibleLogViewItems?.HighlitItem
            itemVm = tempItemVm
        End If
        If itemVm Is Nothing Then Exit Sub

        ' The event is recorded before any database or type check, so it is tracked even when the
        ' replace later stops. The caller type comes from a stack trace taken here.
        MetricsWatcher.TrackEvent(
            "ReplaceItem",
            New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace).ToString},
                                                    {"advancedLogDisplayMode", AdvancedLogDisplayMode.ToString},
                                                    {"itemType", DirectCast(itemVm, LogItemViewModel).LogItem.ItemType.EnumName}},
            Nothing)

        ' Without a basic database connection the browser and attribute lookups below cannot run,
        ' so nothing happens.
        If _MyriadDatabaseBasic Is Nothing Then Exit Sub

        Dim logItem = DirectCast(itemVm, LogItemViewModel).LogItem
        Dim typedLogItem As LogItem
        Dim isMediaType = MediaEngCoreShared.IsMyriadTypeMediaItem(logItem.ItemType, False)


        ' Only media-type log items can be replaced; any other type returns quietly.
        If Not isMediaType Then Exit Sub

        'We'll create a new item from the original item, but we need the serial number, item number, parent id,
        'order-by-after.
        typedLogItem = _Log.ReadItem(logItem.Reference, LogItemAdditionalInfoEnum.SerialNumberInformation)
        ' The new item is built onto this freshly read record; if the read yields nothing, the log
        ' is left unchanged.
        If typedLogItem Is Nothing Then Exit Sub
        ' Copied from the displayed item so the written record keeps the value shown in the log.
        typedLogItem.ParentSectionHourMode = logItem.ParentSectionHourMode

        logItem = Nothing

        'We will resolve the new item using a library browser.
        Dim browserParams As New BrowseForLibraryItemParams(DirectCast(itemVm, LogItemViewModel).LogItem) With
                         {
                         .StationId = StationId,
                         .LogItemDateTimeLocal = typedLogItem.EstimatedStartDateTimeUtc.ToLocalTime,
                         .UseOrderByMostRested = True,
                         .LibraryTilePreferences = LogTilePreferences?.LibraryViewPreferences
                         }
        ' Set after construction so the browser filters on the freshly read item's type.
        browserParams.MyriadItemType = typedLogItem.ItemType

        'If subcats are specified then use them; otherwise use the current type.

        Dim typedMediaItem As MediaItem
        ' With a media item, the browser is limited to its content type and preselects its first
        ' class attribute, where 0 means none. Without one, a positive class stored in
        ' Information(2) is preselected instead.
        If typedLogItem.MediaItem IsNot Nothing Then
            typedMediaItem = typedLogItem.MediaItem
            browserParams.RequiredContentType = typedMediaItem.ContentType
            Dim resolvedItem = typedMediaItem.GetFirstAttribute(_AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.classAttribute)
            If resolvedItem <> 0 Then
                browserParams.DefaultSelectedAttribute = New StationAttribute(_AttributesStationId, typedMediaItem.ItemType, AttributeTypeInfo.AttributesTypeEnum.classAttribute, resolvedItem, "")
            End If
            typedMediaItem = Nothing
        Else
            If typedLogItem.Information(2) > 0 Then
                browserParams.DefaultSelectedAttribute = New StationAttribute(_AttributesStationId, typedLogItem.ItemType, AttributeTypeInfo.AttributesTypeEnum.classAttribute, CInt(typedLogItem.Information(2)), "")
            End If
        End If
        Dim replacementMediaItem = Await PlayoutCoreUIShared.BrowseForLibraryItemAsync(Me, MyriadDatabaseBasic, CurrentUser, MediaEngine, Qae, AppCallback, StationRecentInfo, browserParams)
        ' If the browser yields no item, nothing has been changed yet, so the log stays as it was.
        If replacementMediaItem Is Nothing Then Exit Sub

        Using New WaitCursor
            ' Each attribute group from class to description uses slot groupType + 1. Old values
            ' are saved, and the slots are blanked so the fill starts from no attributes.
            Dim oldAttributes(6) As Integer
            For groupType = AttributeTypeInfo.AttributesTypeEnum.classAttribute To AttributeTypeInfo.AttributesTypeEnum.descriptionAttribute
                oldAttributes(groupType + 1) = typedLogItem.Information(groupType + 1)
                typedLogItem.Information(groupType + 1) = 0
                typedLogItem.InformationString(groupType + 1) = ""
            Next
            ' Sweepers keep their chain type; other items get the default. If the fill fails,
            ' nothing is written, so the stored log item is unchanged.
            If Not FillLogItemFromMediaItem(typedLogItem, replacementMediaItem, replacementMediaItem.ItemType, If(replacementMediaItem.IsSweeper, FillLogItemChainTypeEnum.Ignore, FillLogItemChainTypeEnum.ResetToDefault), _MyriadDatabaseBasic, StationId, AttributesStationId) Then
                Exit Sub

            End If
            With typedLogItem
                ' A non-sweeper replacement may not stay in a Sweeper chain, so it becomes
                ' Program.
                If Not (replacementMediaItem.IsSweeper) And .ChainType = LogItemChainTypeEnum.Sweeper Then .ChainType = LogItemChainTypeEnum.Program

                Dim groupType As AttributeTypeInfo.AttributesTypeEnum

                ' A saved attribute comes back only if it is nonzero and the replacement carries
                ' the same value. For example, an old class of 5 is restored only if HasAttribute
                ' finds class 5 on the new item. Its description is then looked up again.
                For groupType = AttributeTypeInfo.AttributesTypeEnum.classAttribute To AttributeTypeInfo.AttributesTypeEnum.descriptionAttribute
                    If oldAttributes(groupType + 1) Then
                        If replacementMediaItem.HasAttribute(AttributesStationId, groupType, oldAttributes(groupType + 1)) Then
                            .Information(groupType + 1) = oldAttributes(groupType + 1)
                            If .Information(groupType + 1) Then
                                Dim attrib = _MyriadDatabaseBasic.GetStationAttribute(AttributesStationId, .ItemType, groupType, .Information(groupType + 1))
                                If attrib IsNot Nothing Then
                                    .InformationString(groupType + 1) = attrib.Description
                                End If
                            End If
                        End If
                    End If
                Next
                ' Volume points from the old item are dropped.
                .VolumePoints.Clear()
                .LastMajorEditAction = LogItem.LastMajorEditActionEnum.ItemReplaced
                If SharedSettings IsNot Nothing Then
                    .LastEditLocationId = SharedSettings.LocationId
                End If

                ' On a failed write the view model and cache are not touched, so the display still
                ' shows the old item.
                If Not _Log.WriteItem(typedLogItem, False) Then
                    Exit Sub
                End If
                Dim logItemVm As LogItemViewModel = itemVm
                logItemVm.LogItem = typedLogItem

                ' Reloads the view model's display fields from the database for the updated item.
                DbCoreShared.SetLogItemViewModelFromDatabase(itemVm, _MyriadDatabaseBasic, _AttributesStationId)
                ' The sequence cache is shared, so it is updated under its lock. The entry is
                ' swapped in place by reference, and an item not in the cache is skipped.
                SyncLock _CurrentSequenceLogDisplayItemsLock
                    Dim i = _CurrentSequenceLogDisplayItems.IndexOfReference(typedLogItem.Reference)
                    If i >= 0 Then _CurrentSequenceLogDisplayItems(i) = typedLogItem
                End SyncLock
                'We need to force a re-fill of the selected item sequence in the refresh (new item may
                'contain clock and/or prefermercial data).
                _LastSelectedItemSequence = Nothing

                ' Raising the highlight change lets listeners pick up the replaced content before
                ' the full refresh.
                _VisibleLogViewItems?.TriggerHighlitItemChanged()
                Await RefreshDisplayAsync()

            End With
        End Using

    End Sub

End Class
