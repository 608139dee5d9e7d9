' Manages the window's item-title list: renaming, adding, deleting the selected titles and purging
' titles no media item uses. Each action records a metrics event, asks the user for input or
' confirmation, calls the media database asynchronously and then updates the lists in memory.
' _AllItemTitles holds the full sorted set and is used for duplicate-name checks.
' VisibleItemTitles is the list shown to the user, and SelectedItemTitle or _SelectedItemTitles
' pass the user's choice into each action. A database result with a non-empty failure message is
' shown to the user and stops any list update.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.Types
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.Types
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Types
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Data

Partial Public Class ManageMediaInfoWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IDisposable
    Implements IViewTileEditable

#Region "Methods for GENRES, MOODS, RELATED SINGERS, STYLESS, SubAccounts, Publishers"


    Private Async Sub RenameItemTitleAsync()
        MetricsWatcher.TrackEvent("RenameItemTitle")

        ' The input box starts with the current title. The method returns early on cancel, on
        ' blank text, on unchanged text, or on a name that already exists.
        Dim OldItemTitle = SelectedItemTitle.ItemTitle
        Dim NewItemTitle = OldItemTitle
        If GoodInputbox.Show(Me, PlayoutStringResources.WhatNewTitleForThisItemTitleQuestionText,
                      NewItemTitle,
                      NewItemTitle,
                      PlayoutStringResources.RenameItemTitleText) = False Then
            Exit Sub
        End If
        NewItemTitle = NewItemTitle.Trim()
        ' Both sides are trimmed, so an edit that only adds spaces, such as " Intro " for "Intro",
        ' counts as no change.
        If String.IsNullOrWhiteSpace(NewItemTitle) OrElse String.Equals(NewItemTitle.Trim, SelectedItemTitle.ItemTitle.Trim, System.StringComparison.InvariantCulture) Then Exit Sub
        ' The check runs against the full list, not the visible one, so a hidden title with the
        ' same name still blocks the rename.
        If _AllItemTitles.Any(Function(ExistingTitle) ExistingTitle.ItemTitle = NewItemTitle) Then
            MessageBox.Show(String.Format(PlayoutStringResources.YouAlreadyHaveAnItemTitleWithName0Text, NewItemTitle),
                            GetApplicationTitle, MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
            Return
        End If


        Dim ItemTitle As New ItemTitleInfo(SelectedItemTitle.ItemTitleId, NewItemTitle)

        Dim Result = Await MyriadDatabase.Media.RenameItemTitleAsync(ItemTitle)

        If Result IsNot Nothing Then
            ' A non-empty failure message wins over Result.Result. If Result is Nothing, the
            ' method does nothing and the title keeps its old text.
            If Result.FailOrExceptionMessage > "" Then
                MessageBox.Show(String.Format("{0}", Result.ToString),
                               GetApplicationTitle, MessageBoxButton.OK,
                               MessageBoxImage.Exclamation)
            ElseIf Result.Result = True Then
                ' The title text is changed in place only after the database reports success.
                SelectedItemTitle.ItemTitle = NewItemTitle
            End If
        End If

    End Sub


    Private Async Sub AddItemTitle()
        MetricsWatcher.TrackEvent("AddItemTitle")

        Dim NewItemTitle As String = ""
        If GoodInputbox.Show(Me, PlayoutStringResources.WhatNameForNewItemTitleQuestionText,
                             NewItemTitle,
                             "",
                             PlayoutStringResources.AddNewItemTitleText,
                             New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.NoRestriction)) Then
            ' Surrounding spaces are trimmed before the blank and duplicate checks, so "  Jingle "
            ' is stored as "Jingle".
            NewItemTitle = NewItemTitle.Trim
            If String.IsNullOrWhiteSpace(NewItemTitle) Then
                MessageBox.Show(PlayoutStringResources.YouMustEnterNameForNewItemtitleText, GetApplicationTitle, MessageBoxButton.OK,
                         MessageBoxImage.Exclamation)
                Exit Sub
            End If

            If Me._AllItemTitles.Any(Function(s) s.ItemTitle = NewItemTitle) Then
                MessageBox.Show(String.Format(PlayoutStringResources.YouAlreadyHaveAnItemtitleCalled0Text, NewItemTitle),
                             GetApplicationTitle, MessageBoxButton.OK,
                             MessageBoxImage.Exclamation)
                Exit Sub
            End If
            ' Only a positive id counts as success. Zero or a negative value leaves both lists
            ' untouched.
            Dim NewItemTitleId = Await MyriadDatabase.Media.ReadOrInsertItemTitleAsync(NewItemTitle, False)
            If NewItemTitleId > 0 Then
                Dim NewItem As New ItemTitleInfo(NewItemTitleId, NewItemTitle)
                ' This variable points to the same list as _AllItemTitles, so Add changes the
                ' field's list. The field is then replaced with a new copy sorted by title.
                Dim NewItemTitleList As List(Of ItemTitleInfo) = _AllItemTitles
                NewItemTitleList.Add(NewItem)
                Me._AllItemTitles = NewItemTitleList.OrderBy(Function(ItemTitle) ItemTitle.ItemTitle).ToList

                ' The new title is added to the end of the visible list and is not re-sorted
                ' there.
                Me.VisibleItemTitles.Add(NewItem)

                ' Any other filter is reset to All. The new title is then looked up by id in
                ' VisibleItemTitles, which gives Nothing if it is not there.
                If ItemTitleViewType <> MyriadMedia.MediaFieldInUseEnum.All Then
                    ItemTitleViewType = MyriadMedia.MediaFieldInUseEnum.All
                End If

                SelectedItemTitle = VisibleItemTitles.Where(Function(ft) ft.ItemTitleId = NewItem.ItemTitleId).FirstOrDefault
            End If
        End If

    End Sub
    Private Async Sub DeleteItemTitles()
        ' The selection is copied first, so removing items from the visible list inside the loop
        ' does not change the set being deleted.
        Dim CartTitles As List(Of ItemTitleInfo) = Me._SelectedItemTitles.ToList()

        Dim CustomAttributes = GetPropertiesFromPairsArray(New String() {"SelectedCount", CartTitles.Count})
        MetricsWatcher.TrackEvent("DeleteItemTitles", CustomAttributes)

        Dim ProgressBar As ProgressBarWindow = Nothing
        Dim Progress As ProgressClass = Nothing

        Try
            Me.IsBusy = True

            If MessageBox.Show(String.Format(PlayoutStringResources.AreYouSureYouWantToDeleteSelectedItemTitlesQuestionText, CartTitles.Count),
           GetApplicationTitle, MessageBoxButton.YesNo,
           MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                ' Leaving here still runs Finally, which clears IsBusy.
                Exit Sub
            End If

            ' The progress window appears only for more than 10 titles. With fewer, Progress stays
            ' Nothing, and the null checks below skip all progress reporting and the cancel
            ' option.
            If CartTitles.Count > 10 Then
                Progress = New ProgressClass(PlayoutStringResources.DeletingItemTitlesText)
                Progress.ShowCancel = True
                ProgressBar = New ProgressBarWindow(Progress)
                ProgressBar.Owner = Me
                ProgressBar.MaxWidth = 400
                HelperWpf.CenterOverElement(ProgressBar, Me)
                ProgressBar.Show()
            End If

            Using WaitCursor = New WaitCursor()
                Progress?.SetStarted()
                Dim SomethingDeleted = False
                For n As Integer = 0 To CartTitles.Count - 1
                    Dim ItemTitle = CartTitles(n)
                    If Progress IsNot Nothing Then
                        If Progress.Cancel Then
                            Exit For
                        End If
                        ' The percentage is taken before each delete. With 25 titles, n = 5 gives
                        ' 20, and the last title shows 96, not 100.
                        Progress.CurrentActionProgress = CDbl(n * 100) / CDbl(CartTitles.Count)
                        Progress.CurrentActionCaption = String.Format(PlayoutStringResources.Deleting0Text, ItemTitle.ItemTitle)
                    End If

                    ' Titles are deleted one at a time. The first failure stops the loop, and
                    ' titles deleted before it stay deleted.
                    Dim Result = Await MyriadDatabase.Media.DeleteItemTitleAsync(ItemTitle.ItemTitleId)
                    If Result?.FailOrExceptionMessage > "" Then
                        WaitCursor.DisableCursorOverride = True
                        MessageBox.Show(String.Format("'{0}':  {1}", ItemTitle.ItemTitle, Result.FailOrExceptionMessage), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit For
                    ElseIf (Result?.Result = True) Then
                        ' The full list drops entries by id, but the visible list drops the exact
                        ' selected object, which works only if the selection holds the same
                        ' instances.
                        Me._AllItemTitles.RemoveAll(Function(t) t.ItemTitleId = ItemTitle.ItemTitleId)
                        Me.VisibleItemTitles?.Remove(ItemTitle)


                        SomethingDeleted = True
                    End If
                Next

                ' The selection moves to the first visible title only when at least one delete
                ' succeeded.
                If SomethingDeleted Then
                    SelectedItemTitle = Me._VisibleItemTitles?.FirstOrDefault()
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Finally
            ' Finally clears the busy flag and closes any progress window after success, cancel, a
            ' failure or an exception.
            Me.IsBusy = False
            If ProgressBar IsNot Nothing Then
                ProgressBar?.Close()
                ProgressBar = Nothing
            End If
            Progress = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every title that no media item uses, in one database call.
    ''' </summary>
    Private Async Sub DeleteUnusedItemTitlesAsync()
        MetricsWatcher.TrackEvent("DeleteUnusedItemTitles")

        If MessageBox.Show(PlayoutStringResources.AreYouSureYouWantToRemoveAllItemTitlesThatAreNotInUseOnMediaItemsQuestionText, GetApplicationTitle, MessageBoxButton.YesNo,
          MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            Exit Sub
        End If

        ' Result is used without a null check here. On success, Result.Result holds the number of
        ' deleted titles, which the closing message reports.
        Dim Result = Await MyriadDatabase.Media.DeleteAllUnusedItemTitlesAsync()
        If Result.FailOrExceptionMessage > "" Then
            MessageBox.Show(String.Format("{0}", Result.ToString()),
                           GetApplicationTitle,
                           MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        Else
            ' The purged titles are not known locally, so both lists are reloaded from the
            ' database, the full list first and then the visible one, instead of being edited in
            ' place.
            Await UpdateAllItemTitlesAsync()
            Await UpdateVisibleItemTitlesAsync()
            MessageBox.Show(String.Format(PlayoutStringResources.ValueUnusedItemTitlesHaveBeenDeletedText, Result.Result),
               GetApplicationTitle, MessageBoxButton.OK,
               MessageBoxImage.Information)
        End If


    End Sub
#End Region

End Class
