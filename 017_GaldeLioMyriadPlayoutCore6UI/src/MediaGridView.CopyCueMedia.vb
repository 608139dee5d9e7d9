' Copies one media item onto another media ID, cues the selected grid item for playout or preview,
' and re-imports the file behind an orphaned item, all within the MediaGridView user control. Each
' routine starts from the selected view-model item in _AllViewModelItems. The copy and import
' routines request a docked progress bar from AppCallback, display it, await the database
' operation and then release it. The cue routines build a QuickPlayParams around a deep copy of
' the selected media item and pass it to the shared quick-cue helper.
Imports System.IO
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Metadata
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GongSolutions.Wpf.DragDrop

Partial Public Class MediaGridView
    Inherits System.Windows.Controls.UserControl

#Region "General"

#Region "Async Procedures"

    ''' <summary>
    ''' Whatever destination is passed in, the user is still shown a browse dialog seeded with it,
    ''' so the argument is only a starting value. The checks run in this order: ID validity, edit
    ''' permission, self-copy and overwrite confirmation. Any failure or refusal exits before
    ''' anything is copied.
    ''' </summary>
    Private Async Sub CopyMediaAsync(ByVal sourceMediaId As Integer?, ByVal destMediaId As Integer?)
        If Not sourceMediaId.HasValue Then
            If _AllViewModelItems Is Nothing OrElse _AllViewModelItems.SelectedItem Is Nothing Then Exit Sub
            sourceMediaId = _AllViewModelItems.SelectedMediaId
            ' A selected media ID of zero is treated as nothing to copy.
            If sourceMediaId = 0 Then
                'Just try to get rid of an annoying but inocuous error message, may need to handle better if this does occur
                Exit Sub
            End If
        End If

        Dim db As MyriadDatabase = _MyriadDatabase
        'Get valid destMediaId value from user
        If Not destMediaId.HasValue Then destMediaId = CurrentUser.Preferences.MediaItems.LastBrowsedMediaId
        ' The browse result replaces destMediaId. Cancelling, or getting back zero or less, ends
        ' the routine quietly.
        destMediaId = DbCoreUIShared.BrowseForMediaId(MyriadDatabase, StationId, CurrentUser, Me, destMediaId.Value, MediaContentTypesEnum.Primary)
        If Not destMediaId.HasValue OrElse destMediaId <= 0 Then Exit Sub

        'check for errors
        If Not db.Media.IsMediaIdValid(destMediaId.Value) Then
            'Bad mediaId supplied
            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YouMustEnterValidIdFrom1To0Text, db.DatabaseSettings.Media.MaxMediaId), _
                            GetApplicationTitle(),
                            MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
            Exit Sub
        End If
        ' Permission is checked only for the destination, because that is the item being written.
        If Not DbCoreShared.CanEditMediaItem(destMediaId.Value, _CurrentUser) Then
            'User does not have correct permission
            MessageBox.Show(String.Format(My.Resources.DatabaseResources.YouDoNotHaveCorrectPermissionsToEditMediaItemValueText, destMediaId.ToString),
                            GetApplicationTitle(),
                            MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
            Exit Sub
        End If

        'Check for valid mediaIds
        Dim media As MyriadMedia = db.Media
        ' Copying item 12 onto item 12 is rejected here, before any read of the destination.
        If destMediaId = sourceMediaId.Value Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouCannotCopyAnItemOntoItselfText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        Else
            'Already an item at dest?
            Dim existingMediaItem As MediaItem = media.ReadItem(destMediaId.Value, False)
            ' The prompt appears only when an item exists at the destination with a TotalLength of
            ' zero or more. AndAlso skips the message box otherwise. No is the default button, so
            ' the default answer abandons the copy.
            If existingMediaItem IsNot Nothing AndAlso
                existingMediaItem.TotalLength >= TimeSpan.Zero AndAlso
                MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.MediaItemAlreadyInUseBy122AreYouSureYouWantToOverwriteItQuestionText, destMediaId.ToString, existingMediaItem.ToString, Environment.NewLine),
                                GetApplicationTitle(),
                                MessageBoxButton.YesNo,
                                MessageBoxImage.Question,
                                MessageBoxResult.No) = MessageBoxResult.No _
                            Then Exit Sub
        End If

        'Show progress bar then start copy process
        Dim progressControl As GaldeLio.Common6.ProgressClass = AppCallback.RequestDockedProgressBar(Me, GaldeLio.MyriadDatabaseCore6.IAppCallback.RequestProgressBarStyleEnum.Embedded)
        ' When no progress bar is supplied, the copy still runs, with Nothing passed as its
        ' progress control.
        If progressControl IsNot Nothing Then
            progressControl.MultiLineCaption = String.Format(My.Resources.PlayoutStringResources.CopyingMediaItem0To1Text, sourceMediaId.Value.ToString, destMediaId.ToString)
            AppCallback.DisplayDockedProgressBar(Me, progressControl)
        End If
        'Okay, now copy
        Dim gotit As Boolean = Await media.CopyItemAsync(sourceMediaId.Value, destMediaId.Value, progressControl, False)

        'Update viewmodel etc.
        If gotit Then
            'ViewModels should have already been refreshed but pick up any changes in the GridView
            Dim itemIndex As Integer = _AllViewModelItems.IndexOfMediaId(destMediaId.Value)
            ' A negative index means the destination is not in this grid, so there is no row to
            ' refresh.
            If itemIndex >= 0 Then
                'Re-read media stuff including album info
                Dim additionalInfo As GaldeLio.MyriadCore6.MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.TechAndPlayrecCountLastSubcatSecondaryMedia
                ' Extra data is read only when the tile preferences display it. For example,
                ' showing both images and album information gives
                ' TechAndPlayrecCountLastSubcatSecondaryMedia Or Image Or AlbumData.
                If _TilePreferences IsNot Nothing AndAlso _TilePreferences.ShowImages Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.Image
                If _TilePreferences IsNot Nothing AndAlso _TilePreferences.ShowAlbumInformation Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.AlbumData

                Dim newMediaItem As MediaItem = media.ReadItem(destMediaId.Value, StationId, additionalInfo, True, False)
                ' The row's item is replaced and its orphaned flag cleared because the copy has
                ' just supplied media for it. The row's remaining fields are then re-synced from
                ' the database.
                _AllViewModelItems(itemIndex).MediaItem = newMediaItem
                _AllViewModelItems(itemIndex).HasOrphanedMedia = False
                DbCoreShared.SetMediaItemViewModelFromDatabase(_AllViewModelItems(itemIndex), _MyriadDatabase, StationId, _AttributesStationId)
            End If
            ' Runs only after a successful copy, so a failed or cancelled copy leaves the
            ' preference unchanged.
            If _CurrentUser IsNot Nothing Then _CurrentUser.Preferences.MediaItems.MostRecentNewMediaItemId = destMediaId.Value
        End If

        'Remove progress bar
        AppCallback.ReleaseDockedProgressBar(Me, progressControl)

    End Sub

#End Region

#Region "Event Handling Procedures"

    ''' <summary>
    ''' A null play mode defaults to QuickPlay. The caller type is worked out from the current stack
    ''' trace and logged with the mode as a CueMedia metric before cueing. The player receives a
    ''' deep copy, so the grid row's MediaItem is not the object passed to it.
    ''' </summary>
    Private Async Sub CueMedia(ByVal playMode As QuickPlayMediaModeEnum?)
        If Not playMode.HasValue Then playMode = QuickPlayMediaModeEnum.QuickPlay
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New System.Diagnostics.StackTrace)
        Dim newEvent As New Dictionary(Of String, String) From {{"callerType", callerType.ToString}, {"playMode", playMode.ToString}}
        MetricsWatcher.TrackEvent("CueMedia", newEvent, Nothing)
        Await PlayoutCoreShared.QuickCueMediaItemAsync(New QuickPlayParams(_AllViewModelItems.SelectedItem.MediaItem.DeepCopy, playMode.Value, MediaEngCoreShared.PlayMediaSourceEnum.MediaList, PlayerOrderSettings.ItemTypesEnum.Unknown, _MediaEngine, _MyriadDatabase, 0) With {.StationId = StationId},
                                     False)

    End Sub

    ''' <summary>
    ''' Works like CueMedia without the metric, and marks the cue with the Preview item type instead
    ''' of Unknown.
    ''' </summary>
    Private Async Sub CueMediaPreview(ByVal playMode As QuickPlayMediaModeEnum?)
        If Not playMode.HasValue Then playMode = QuickPlayMediaModeEnum.QuickPlay
        Await PlayoutCoreShared.QuickCueMediaItemAsync(New QuickPlayParams(_AllViewModelItems.SelectedItem.MediaItem.DeepCopy, playMode.Value, MediaEngCoreShared.PlayMediaSourceEnum.MediaList, PlayerOrderSettings.ItemTypesEnum.Preview, MediaEngine, MyriadDatabase, 0) With {.StationId = StationId},
                                     False)

    End Sub

    ''' <summary>Asks user if they want to import a file to replace an orphaned file and does so if they say yes</summary>
    Private Async Sub FixOrphanedItemAsync()
        ' With no list or no selection there is nothing to fix, so the routine returns without a
        ' message.
        If _AllViewModelItems Is Nothing OrElse _AllViewModelItems.SelectedItem Is Nothing Then Exit Sub
        Dim currentItem As MediaItemViewModel = _AllViewModelItems.SelectedItem
        If Not currentItem.HasOrphanedMedia Then
            MessageBox.Show(My.Resources.PlayoutStringResources.SelectedItemNotOrphanedText,
                            GetApplicationTitle(),
                            MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
            Exit Sub
        End If
        ' The file is re-imported from the item's existing MediaLocation into the same media ID.
        ' InhibitWriteToMediaFile is set on the import parameters.
        Dim importParams As New MyriadMedia.ImportMediaFileParams With {.Progress = AppCallback.RequestDockedProgressBar(Me, GaldeLio.MyriadDatabaseCore6.IAppCallback.RequestProgressBarStyleEnum.Embedded), .InhibitWriteToMediaFile = True}
        AppCallback.DisplayDockedProgressBar(Me, importParams.Progress)

        Await _MyriadDatabase.Media.ImportMediaFileAsync(currentItem.MediaId, currentItem.MediaItem.MediaLocation, importParams, False)

        AppCallback.ReleaseDockedProgressBar(Me, importParams.Progress)
        ' The reference is cleared once the bar has been handed back to AppCallback.
        importParams.Progress = Nothing

    End Sub

#End Region

#End Region

End Class
