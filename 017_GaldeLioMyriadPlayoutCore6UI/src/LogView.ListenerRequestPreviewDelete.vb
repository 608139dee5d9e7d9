#Region "Imports"

Imports GaldeLio.Common6
Imports GaldeLio.Common6.Clipboard
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.RowBehaviors
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.EventArgCollections
Imports Telerik.Windows.Controls.GridView
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Controls
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports System.ComponentModel.DataAnnotations.Schema

#End Region

Partial Public Class LogView
    Inherits UserControl
    Implements INotifyPropertyChanged
    Implements IDragSource
    Implements IDropTarget
    Implements IRowReorderBehaviorDropHandler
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
    Implements IViewTilePreferences
    Implements IJogable

#Region "Constructor / Finalise"

#End Region

#Region "Methods & Functions & Async Calls"


    ''' <summary>
    ''' When no item is passed, the highlighted item is used. Nothing is done if neither exists
    ''' or the item cannot take a listener request.
    ''' </summary>
    Private Async Sub UpdateItemWithListenerRequest(ByVal itemVm As QaeLogItemViewModel)

        Dim eventParams As System.Collections.Generic.Dictionary(Of String, String) = New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace()).ToString},
                                                                                                                              {"advancedLogDisplayMode", Me.AdvancedLogDisplayMode.ToString()}}
        ' The event is tracked before any checks, so calls that end up doing nothing are still
        ' counted.
        Me.MetricsWatcher.TrackEvent("UpdateItemWithListenerRequest", eventParams, Nothing)

        If itemVm Is Nothing Then
            If Me._VisibleLogViewItems Is Nothing Then
                Exit Sub
            End If
            itemVm = Me._VisibleLogViewItems.HighlitItem
        End If
        If CanUpdateItemWithListenerRequest(itemVm) = False Then Exit Sub

        ' The log is captured once, so the call after the await works on the log current at
        ' the start.
        Dim currentLog As MyriadLog = Me.Log

        Dim dcResult As BooleanResult = Nothing
        ' The wait cursor stays until the awaited update finishes, because disposal happens
        ' after the await.
        Using (New WaitCursor(Me))
            dcResult = Await currentLog.UpdateItemWithListenerRequestAsync(itemVm.LogItem, False, True)
        End Using

        ' A Nothing result shows no message. An error message wins over a false result.
        If dcResult Is Nothing = False Then
            If dcResult?.FailOrExceptionMessage() > "" Then
                'there is an error
                MessageBox.Show(dcResult.FailOrExceptionMessage(),
                                ___BRGeneral.GetApplicationTitle(),
                                MessageBoxButton.OK,
                                MessageBoxImage.Exclamation)
                Exit Sub
            Else
                ' A false result with no error means no request was waiting for this position.
                If dcResult.Result = False Then
                    'no listener requests to expire

                    MessageBox.Show("There are no Listener Requests available for this log position",
                                    ___BRGeneral.GetApplicationTitle(),
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Information)
                    Exit Sub
                End If
            End If
        End If

    End Sub
    Private Async Sub PreviewItemAsync(ByVal playMode As QuickPlayMediaModeEnum?)
        If Me._MediaEngine Is Nothing Then Exit Sub

        If playMode Is Nothing Then playMode = QuickPlayMediaModeEnum.Main
        ' Unknown play mode is refused only when running remotely.
        If playMode.Value = QuickPlayMediaModeEnum.Unknown AndAlso Me.RemoteMode = True Then Exit Sub

        Dim eventParams As System.Collections.Generic.Dictionary(Of String, String) = New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace()).ToString},
                                                                                                                              {"advancedLogDisplayMode", Me.AdvancedLogDisplayMode.ToString()}}
        eventParams.Add(NameOf(playMode), playMode.ToString)
        Me.MetricsWatcher.TrackEvent("PreviewItem", eventParams, Nothing)

        If Me._VisibleLogViewItems?.HighlitItem?.LogItem Is Nothing Then Exit Sub 'nothing to seect
        Dim selItem As LogItem = Me._VisibleLogViewItems.HighlitItem.LogItem

        'first check if we are playing an auto-hook item
        If selItem.ItemType = MyriadItemTypes.AutoHook Then
            ' Hooking fills in media on the item, so work on a copy to leave the scheduled
            ' log's own item untouched.
            selItem = selItem.DeepCopy
            If selItem.MediaItem Is Nothing AndAlso selItem.MediaList Is Nothing Then
                'NB:  we only hook ahead autohook items that have not yet been 'hooked'
                'hook the item
                If Me._Log.PopulateAutoHookLogItem(selItem, False) = False Then
                    Exit Sub 'no media found - do nothing
                End If
            End If

            ' Reaching here with neither a media item nor a media list means there is nothing
            ' to cue.
            If selItem.MediaItem Is Nothing AndAlso selItem.MediaList Is Nothing Then Exit Sub 'logError smething wrong here, should not be possible

            'auto-hook replacement items come in two forms logItem with a media item (exact same media item from the channel just reposted, or a logitem with a media list(used for identity compliance to quickly retreive legal idable content actually the exact same item!)
            'for these to function exactly as if they were a top level playout item handled directly (as with a myriad item) we have to replicate that behavior here, so start by establishing the SMP engine and selecting the appropriate player
            Dim SMPE As MediaEngine = Me.MediaEngine
            ' The default replay player comes from the Unknown item-type order. It is clamped
            ' to 0..Players.Count, so with 4 players a setting of 7 becomes 4. Zero means no
            ' preview player, so the preview is skipped.
            Dim playerIndex As Integer = SMPE.Settings.PlayerOrders.GetByItemType(PlayerOrderSettings.ItemTypesEnum.Unknown).FirstPlayer 'get default replay player
            playerIndex = ModGeneral.ToRange(playerIndex, 0, SMPE.Settings.Players.Count)

            If playerIndex > 0 Then
                Dim player As MediaPlayerBase = SMPE.MediaPlayers.Players(playerIndex)

                If player.State.Status <> MediaPlayerState.StatusEnum.Closing Then
                    ' A player already previewing something is closed first so it can be
                    ' reused. A player doing live work keeps running and is rejected by the
                    ' check below.
                    If player.State.Status > MediaPlayerState.StatusEnum.Closed And player.PreviewMode Then
                        Await player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
                    End If

                    If player.State.Status >= MediaPlayerState.StatusEnum.Playing Then Exit Sub 'cannot preview while in use
                    ' The preview flag is set before cueing and cleared if either cue fails,
                    ' so a failed cue leaves no player marked as previewing.
                    player.PreviewMode = True
                    ' A media list takes priority over a single media item when both are
                    ' present.
                    If selItem.MediaList Is Nothing = False Then
                        If Await player.CueListAsync(selItem.MediaList, Nothing) = False Then
                            player.PreviewMode = False
                            Exit Sub
                        End If
                    ElseIf selItem.MediaItem Is Nothing = False Then
                        If Await player.CueItemAsync(selItem.MediaItem, Nothing) = False Then
                            player.PreviewMode = False
                            Exit Sub
                        End If
                    End If
                    If CurrentUser?.Preferences?.Players?.AutoStartPreviewedItems = True Then Await player.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)

                    player = Nothing 'so we force a recalculation of player
                    SMPE = Nothing
                End If
            End If
            Exit Sub 'of the oritentation of the log moves the ticker to the next item, the highlit item may changed and we would preview the wrong item if we tested for highlit item change
        End If
        ' Only Myriad-type media items go through quick play. Other items with no auto-hook
        ' handling are not previewed.
        If selItem.MediaItem Is Nothing = False AndAlso MediaEngCoreShared.IsMyriadTypeMediaItem(Me._VisibleLogViewItems.HighlitItem.ItemType, False) = True Then
            ' The media item is copied so quick play cannot alter the log's copy. The seed is
            ' the item reference, so it is fixed per log item rather than per call.
            Dim smpTemplateParams As QuickPlayParams = New QuickPlayParams(selItem.MediaItem.DeepCopy,
                                                                           playMode.Value,
                                                                           MediaEngCoreShared.PlayMediaSourceEnum.ScheduledLog,
                                                                           PlayerOrderSettings.ItemTypesEnum.Unknown) With {.ValidForDateTimeUtc = selItem.EstimatedStartDateTimeUtc,
                                                                                                                            .RandomGeneratorSeed = selItem.Reference}

            If Me.CurrentUser?.Preferences?.Players?.AutoStartPreviewedItems = True Then
                Await Me.AppCallback.QuickPlayMediaItemAsync(Me, smpTemplateParams, False)
            Else
                Await Me.AppCallback.QuickCueMediaItemAsync(Me, smpTemplateParams, False)
            End If

        End If

    End Sub
    ''' <summary>
    ''' As an Async Sub, this returns before the deletion completes, and callers cannot await
    ''' it.
    ''' </summary>
    Private Async Sub DeleteItemByUserAsync(ByVal item As QaeLogItemViewModel)
        Await Me.DeleteItemAsync(item)
    End Sub
#End Region

End Class
