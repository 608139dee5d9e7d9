' Handles three grid actions: going back to the previously browsed media id, deleting the selected
' media item, and moving a media item to another id. Each command handler first records a metric
' event tagged with how it was invoked. Delete and move both check their inputs, ask for
' confirmation, show a docked marquee progress bar while the database works, and release it
' afterwards. After a successful move, the source and destination cells in _AllViewModelItems are
' updated in place rather than reloading the whole grid.
Imports System.ComponentModel

Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports Prism.Commands

Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.ExtensionMethods
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Exports
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadPlayoutCore6.SmartInfo
Imports GaldeLio.MyriadPlayoutCore6.ViewModels

Partial Public Class MediaGridView
    Inherits UserControl
    Implements INotifyPropertyChanged
    Implements IViewTileEngine
    Implements IViewTileSmartInfoSource
    Implements IViewTileEditable
    Implements IViewRibbon
    Implements IViewTileReplication
    Implements IViewTilePlayout
    Implements IViewTileQae
    Implements IViewTileDatabase
    Implements IViewTileStation
    Implements IViewTileHardware
    Implements IViewTileNotification
    Implements IViewTilePreferences
    Implements IJogable
    Implements GongSolutions.Wpf.DragDrop.IDropTarget


#Region "Code Block"

#Region "Methods Block"

#Region "Backstage"

#Region "Navigation"

    ' Navigates back to the previously browsed media item
    Private Async Sub ExecuteNavigationBackAsync()
        ' The caller type is worked out from the current stack trace and sent with the metric, so
        ' usage can be split by how the command was triggered.
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)

        Dim eventProperities As New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString}
        }
        MetricsWatcher.TrackEvent("NavigationBack", eventProperities, Nothing)

        ' The current base id is saved before SetBaseMediaId runs and is only stored as the last
        ' id after the display update. Pressing Back twice therefore returns to the start: base
        ' 100 with last 50 becomes base 50 with last 100.
        Dim lastCurrentMediaId As Long
        lastCurrentMediaId = _BaseMediaId
        SetBaseMediaId(_LastBaseMediaId, False)
        Await UpdateMediaDisplayAsync(MediaItemSelection.PreserveIndex, False)
        _LastBaseMediaId = lastCurrentMediaId
        ' The last id has just changed, so any control bound to this command must re-check whether
        ' it can run.
        Me.NavigationBackCommand.RaiseCanExecuteChanged()
    End Sub

#End Region

#Region "Edit Commands"

#Region "Delete"

    Private Async Sub ExecuteDeleteItemAsync()
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)

        Dim eventProperities As New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString}
        }
        MetricsWatcher.TrackEvent("DeleteItem", eventProperities, Nothing)

        ' If nothing is selected the method returns without a message, though the metric above has
        ' already been recorded.
        If _AllViewModelItems Is Nothing OrElse _AllViewModelItems.SelectedItem Is Nothing Then
            Exit Sub
        End If
        ' The item is captured before the dialog, so the id that is deleted is the one named in
        ' the prompt.
        Dim deleteViewModel = _AllViewModelItems.SelectedItem
        ' No is both the default button and the cancel result, so pressing Enter leaves the item
        ' alone.
        If MessageBox.Show(String.Format(PlayoutStringResources.AreYouSureYouWantToDeleteItem01Text,
                                         deleteViewModel.MediaId, deleteViewModel.ItemTitle), ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub

        Using New WaitCursor()
            ' The progress bar may be Nothing. The caption and display steps are skipped in that
            ' case, but the same value is still passed to the delete and release calls.
            Dim progress As ProgressClass = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.Marquee)
            If progress IsNot Nothing Then
                progress.MultiLineCaption = String.Format(Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.DatabaseResources.DeletingMediaItemValueText, deleteViewModel.MediaId.ToString)
                AppCallback.DisplayDockedProgressBar(Me, progress)
            End If
            ' The database delete runs on a thread-pool thread so the UI stays responsive while
            ' the wait cursor is shown.
            Await Task.Run(Function() _MyriadDatabase.Media.DeleteItemAsync(deleteViewModel.MediaId, progress, False))
            AppCallback.ReleaseDockedProgressBar(Me, progress)
        End Using
    End Sub

#End Region


#End Region

#End Region

#Region "Method Token: dragdrop"

#Region "Method Token: drop"

#Region "Method Token: movemedia"

    ''' <summary>
    ''' A missing source id falls back to the grid selection. The destination is always picked in
    ''' the browse dialog, and a supplied or last-browsed id only sets where browsing starts. Checks
    ''' run in order: source permission, destination validity, destination permission, not the same
    ''' item, and confirmation to overwrite.
    ''' </summary>
    Private Async Sub MoveMediaAsync(sourceMediaId As Integer?,
                                     destMediaId As Integer?)
        ' check source
        If Not sourceMediaId.HasValue() Then
            If _AllViewModelItems IsNot Nothing AndAlso _AllViewModelItems.SelectedItem IsNot Nothing Then
                sourceMediaId = _AllViewModelItems.SelectedMediaId
                ' A selected id of 0 is treated as no real item.
                If sourceMediaId = 0 Then Exit Sub
            Else
                Exit Sub
            End If
        End If
        Dim database As MyriadDatabase = _MyriadDatabase

        ' Permission on the source is checked before the browse dialog, so a user who cannot edit
        ' the item is never asked to pick a destination.
        If Not DbCoreShared.CanEditMediaItem(sourceMediaId.Value, _CurrentUser) Then
            MessageBox.Show(String.Format(PlayoutStringResources.YouDoNotHaveCorrectPermissionsToMoveMediaItem0Text, sourceMediaId.Value.ToString),
                            ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' browse for destination
        If Not destMediaId.HasValue() Then
            destMediaId = CurrentUser.Preferences.MediaItems.LastBrowsedMediaId
        End If
        ' A result of zero or less is treated as cancelled.
        destMediaId = DbCoreUIShared.BrowseForMediaId(MyriadDatabase, StationId, CurrentUser, Me, destMediaId.Value, MediaContentTypesEnum.Audio)
        If destMediaId <= 0 Then Exit Sub
        ' check destination
        If Not database.Media.IsMediaIdValid(destMediaId.Value) Then
            ' The message gives the database's configured maximum media id as the upper bound of
            ' the valid range.
            MessageBox.Show(String.Format(PlayoutStringResources.YouMustEnterValidIdFrom1To0Text, database.DatabaseSettings.Media.MaxMediaId),
                            ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        If Not DbCoreShared.CanEditMediaItem(destMediaId.Value, _CurrentUser) Then
            MessageBox.Show(String.Format(PlayoutStringResources.YouDoNotHaveCorrectPermissionsToMoveThisMediaItemInto0Text, destMediaId.ToString),
                            ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        Dim db As MyriadMedia = database.Media
        ' The same-item check comes after both permission checks, so a permission message takes
        ' priority.
        If destMediaId.Value = sourceMediaId.Value Then
            MessageBox.Show(PlayoutStringResources.YouCannotMoveAnItemOntoItselfText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        Dim destMediaItem As MediaItem = db.ReadItem(destMediaId.Value, False)
        ' An existing item with a negative TotalLength counts as a free slot and is overwritten
        ' without asking. Any length of zero or more asks first, with No as the default.
        If destMediaItem IsNot Nothing AndAlso destMediaItem.TotalLength >= TimeSpan.Zero Then
            If MessageBox.Show(String.Format(PlayoutStringResources.MediaItemAlreadyInUseBy122AreYouSureYouWantToOverwriteItQuestionText, destMediaId.ToString, destMediaItem.ToString, Environment.NewLine),
                               ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
        End If
        ' move item
        Dim progress As ProgressClass = AppCallback.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.Marquee)
        If progress IsNot Nothing Then
            progress.MultiLineCaption = String.Format(PlayoutStringResources.MovingMediaItem0To1Text, sourceMediaId.Value.ToString, destMediaId.ToString)
            AppCallback.DisplayDockedProgressBar(Me, progress)
        End If
        ' The grid is only updated when the database reports that the move succeeded.
        Dim success As Boolean = Await db.MoveItemAsync(sourceMediaId.Value, destMediaId.Value, progress, False)
        If success Then
            ' refresh the old cell which still appears selected but is actually unselected
            Dim sourceIndex As Integer = _AllViewModelItems.IndexOfMediaId(sourceMediaId.Value)
            If sourceIndex >= 0 Then
                With _AllViewModelItems(sourceIndex)
                    ' The source cell gets a blank MediaItem with only its id, and every attribute
                    ' is cleared, so it displays as an empty slot.
                    .MediaItem = New MediaItem(sourceMediaId.Value)
                    .HasOrphanedMedia = False
                    .ItemTypeInfo = Nothing
                    .CategoryAttribute = Nothing
                    .SecondCategoryAttribute = Nothing
                    .TypeAttribute = Nothing
                    .GenderAttribute = Nothing
                    .EraAttribute = Nothing
                    .EnergyAttribute = Nothing
                    .TempoAttribute = Nothing
                    .TextureAttribute = Nothing
                    .MoodAttribute = Nothing
                    .BurnoutAttribute = Nothing
                    .TagAttributes = Nothing
                End With
            End If
            ' refresh the new cell which still thinks it is empty
            Dim destIndex As Integer = _AllViewModelItems.IndexOfMediaId(destMediaId.Value)
            If destIndex >= 0 Then
                ' Status, location and orphan details are always read. Images and album details
                ' are added only when the tile preferences exist and turn them on.
                Dim additionalInfo As MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.Status _
                                                                  Or MediaItemAdditionalInfoEnum.Location _
                                                                  Or MediaItemAdditionalInfoEnum.OrphanedMediaItems
                If _TilePreferences IsNot Nothing AndAlso _TilePreferences.ShowImages Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.Images
                If _TilePreferences IsNot Nothing AndAlso _TilePreferences.ShowAlbumInformation Then additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.ImageAlbumDetails
                _AllViewModelItems(destIndex).MediaItem = db.ReadItem(destMediaId.Value, StationId, additionalInfo, True, False)
                _AllViewModelItems(destIndex).HasOrphanedMedia = False
                ' set the item viewmodel values
                DbCoreShared.SetMediaItemViewModelFromDatabase(_AllViewModelItems(destIndex), _MyriadDatabase, StationId, _AttributesStationId)
            End If
        End If
        ' The progress bar is released whether or not the move succeeded. Earlier exits return
        ' before any progress bar is requested.
        AppCallback.ReleaseDockedProgressBar(Me, progress)
    End Sub

#End Region

#End Region

#End Region

#End Region

#End Region

End Class
