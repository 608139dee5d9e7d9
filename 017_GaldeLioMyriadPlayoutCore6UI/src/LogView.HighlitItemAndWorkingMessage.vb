' Keeps the log view's command states, selection and smart info panel in step with the highlighted
' log item, and manages a short-lived "updating" toast. Highlight changes from either of two
' sources are marshalled onto the UI thread. There, every dependent command re-queries CanExecute
' and listeners are notified. ShowWorkingUpdatingMessage stores its toast in
' DatabaseLoadedToastMessage, and FadeOutWorkingUpdatingMessage hides and clears it, so the two
' work as a pair.
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadDatabaseCore6.Enums
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadDatabaseCore6.Utils
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GongSolutions.Wpf.DragDrop
Imports GongSolutions.Wpf.DragDrop.Utilities
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports System.Windows
Imports Xceed.Wpf.Toolkit

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' Handles highlight changes from both _Qae and _QaeAlt. changedFromItem gates the outward
    ''' event and the smart info display, and windowRelative is not read here.
    ''' </summary>
    Private Sub _Qae_HighlitItemChanged(ByVal item As QaeLogItemViewModel, ByVal changedFromItem As Boolean, ByVal windowRelative As Boolean) Handles _Qae.HighlitItemChanged, _QaeAlt.HighlitItemChanged

        ' Dispatcher.Invoke is synchronous, so the raising thread waits until the UI updates below
        ' have finished.
        Dispatcher.Invoke(
            Sub()

                ' Until both the database and the log are set, highlight changes are ignored
                ' entirely, including the command state refreshes.
                If Me._MyriadDatabaseBasic IsNot Nothing AndAlso Me._Log IsNot Nothing Then

                    Try
                        ' Only the advanced grid tracks the selection through
                        ' AdvancedSelectedItem. A Nothing item leaves the previous selection in
                        ' place.
                        If Me.AdvancedLogDisplayMode Then
                            If item IsNot Nothing Then
                                Me.AdvancedSelectedItem = item
                            End If
                        End If

                        ' Each command's CanExecute depends on the highlighted item, so bound
                        ' buttons and menu entries stay stale unless CanExecuteChanged is raised
                        ' for each of them.
                        Me.AddNewItemCommand.RaiseCanExecuteChanged()
                        Me.ChangeHighlitItemChainTypeCommand.RaiseCanExecuteChanged()
                        Me.ToggleHighlitItemFlagsCommand.RaiseCanExecuteChanged()
                        Me.ToggleRequestPositionCommand.RaiseCanExecuteChanged()
                        Me.UpdateItemWithListenerRequestCommand.RaiseCanExecuteChanged()
                        Me.ToggleItemLockedCommand.RaiseCanExecuteChanged()
                        Me.ChangeHighlitItemChainTypeCommand.RaiseCanExecuteChanged()
                        Me.ChangeRestOfHourChainTypeCommand.RaiseCanExecuteChanged()
                        Me.ChangeHourModeCommand.RaiseCanExecuteChanged()

                        Me.CopyItemsCommand.RaiseCanExecuteChanged()
                        Me.CutItemsCommand.RaiseCanExecuteChanged()
                        Me.PasteItemsCommand.RaiseCanExecuteChanged()

                        Me.SwapItemCommand.RaiseCanExecuteChanged()
                        Me.RequestJumpToMediaItemCommand.RaiseCanExecuteChanged()
                        Me.AddToPadCommand.RaiseCanExecuteChanged()
                        Me.PreviewItemCommand.RaiseCanExecuteChanged()
                        Me.SoftDeleteRestoreItemCommand.RaiseCanExecuteChanged()
                        Me.EditItemCommand.RaiseCanExecuteChanged()
                        Me.DisplayItemInfoCommand.RaiseCanExecuteChanged()
                        Me.SegEditCommand.RaiseCanExecuteChanged()
                        Me.ReplaceItemCommand.RaiseCanExecuteChanged()
                        Me.DeleteItemCommand.RaiseCanExecuteChanged()

                        Me.ExportHourToFileCommand.RaiseCanExecuteChanged()
                        Me.MixdownHourToFileCommand.RaiseCanExecuteChanged()
                        Me.MixdownHourToMediaItemCommand.RaiseCanExecuteChanged()
                        Me.SendToHindenburgCommand.RaiseCanExecuteChanged()
                        Me.SendToStationExportCommand.RaiseCanExecuteChanged()

                        Me.ReplicateToRemoteCommand.RaiseCanExecuteChanged()
                        Me.ReplicateFromRemoteCommand.RaiseCanExecuteChanged()

                        Me.ScrollItemUpCommand.RaiseCanExecuteChanged()
                        Me.ScrollItemDownCommand.RaiseCanExecuteChanged()
                        Me.ScrollPageDownCommand.RaiseCanExecuteChanged()
                        Me.ScrollPageUpCommand.RaiseCanExecuteChanged()

                        Me.RefreshHourTimingCommand.RaiseCanExecuteChanged()
                        Me.RemoveHourPlayedInformationCommand.RaiseCanExecuteChanged()
                        Me.PreCalculateHourTimingCommand.RaiseCanExecuteChanged()

                        Me.RunTestedLogItemsReportCommand.RaiseCanExecuteChanged()

                        Me.RunLogAnalysisCommand.RaiseCanExecuteChanged()

                        ' Highlight changes that did not originate from an item skip the outward
                        ' event and the automatic smart info display.
                        If changedFromItem Then

                            RaiseEvent HighlitItemChangedEvent(item)

                            If Me.SmartInfoEnabled AndAlso Me._TilePreferences IsNot Nothing Then

                                Try
                                    If Me._TilePreferences.AutoShowSmartInfo Then
                                        ' auto display the smart info view

                                        Dim targetItem = item
                                        ' IndexOf returns -1 when the item is not in the current
                                        ' sequence, and then the highlighted item itself is shown.
                                        ' If item is Nothing, reading LogItem throws, and the
                                        ' inner Catch drops the smart info display.
                                        Dim sequenceIndex = Me.CurrentSequenceLogDisplayItems.IndexOf(item.LogItem)
                                        If sequenceIndex >= 0 Then

                                            ' Searches forward from the highlighted item,
                                            ' including it, for the first command or the first
                                            ' item with notes on itself or its media item. For
                                            ' example, if the highlighted item at index 3 has no
                                            ' notes and index 5 is a command, index 5 is shown.
                                            ' AndAlso stops a missing media item from being read.
                                            Dim itemWithNotes = Me.CurrentSequenceLogDisplayItems.Skip(sequenceIndex).Where(Function(l) l.EffectiveItemType = MyriadItemTypes.Command Or l.HasNotes Or (l.MediaItem IsNot Nothing AndAlso l.MediaItem.HasNotes)).FirstOrDefault
                                            If itemWithNotes IsNot Nothing Then
                                                ' set the target item to the item with notes
                                                targetItem = PlayoutCoreShared.GetNewViewItem(Me._MyriadDatabaseBasic, Me._Log.MyriadItemTypeDetailsDictionary, itemWithNotes, Me._AttributesStationId)
                                            End If
                                        End If

                                        ' The flag is set before the event is raised, so
                                        ' DisplaySmartInfoEvent handlers already see it.
                                        Me.SmartInfoShouldBeYielded = True

                                        RaiseEvent DisplaySmartInfoEvent(Me, New IViewTileSmartInfoSource.DisplaySmartInfoItemEventArgs(Me.SmartInfoEngineId, Me.StationId, targetItem))
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If


                        ' Gap time and hour editability depend on the highlighted item, so their
                        ' bindings are refreshed after every handled change.
                        Me.NotifyPropertyChanged(NameOf(GapTimeText))
                        Me.NotifyPropertyChanged(NameOf(IsHighlitHourEditable))

                    Catch
                    End Try
                End If
            End Sub)
    End Sub

    ''' <summary>
    ''' Hides the current toast, if there is one, and ignores failures from HideToast. Clearing the
    ''' field afterwards makes repeated calls do nothing.
    ''' </summary>
    Private Sub FadeOutWorkingUpdatingMessage()
        If Me.DatabaseLoadedToastMessage IsNot Nothing Then

            Try
                Me.DatabaseLoadedToastMessage.HideToast()
            Catch
            End Try

            Me.DatabaseLoadedToastMessage = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Must run on the UI thread because it creates and shows a WPF toast. Assigning
    ''' DatabaseLoadedToastMessage replaces any earlier toast reference without hiding that toast.
    ''' </summary>
    Private Async Function ShowWorkingUpdatingMessage() As Task


        ' Note: no need to dispatch along as the it is called from the UI thread


        Dim parentElement As System.Windows.FrameworkElement
        ' The toast is anchored to whichever list is in use: the list box in simple mode, or the
        ' grid view in advanced mode.
        If Me.AdvancedLogDisplayMode = False Then
            parentElement = LogItemsListBox
        Else
            parentElement = LogItemsGridView
        End If

        ' use a toast
        DatabaseLoadedToastMessage = New MaterialToast(parentElement, MaterialToastLocationEnum.Bottom) With {
                            .SlidingDirection = System.Windows.Controls.Orientation.Vertical,
                            .Content = My.Resources.PlayoutStringResources.UpdatingDisplayText,
                            .DisplayTime = TimeSpan.FromSeconds(5),
                            .HideOnClick = True,
                            .IsCloseButtonVisible = False,
                            .CornerRadius = New CornerRadius(2),
                            .MaterialAccent = MaterialControls.MaterialAccentEnum.Orange
                    }
        ' Callers that await this method resume only after the 100 ms delay that follows
        ' ShowToast, which gives the toast time to render before further work starts.
        DatabaseLoadedToastMessage.ShowToast()

        ' wait for a period to ensure the toast shows 
        Await Task.Delay(100)
    End Function

    ''' <summary>
    ''' This is an Async Sub with no Await, so its whole body runs before the call returns, and
    ''' callers cannot await it. Dispatcher.Invoke runs SetLogViewItemsInvoked on the UI thread and
    ''' blocks until it finishes.
    ''' </summary>
    Public Async Sub SetLogViewItems(ByVal preserveLogViewSelection As PreserveLogViewSelection)

        Dispatcher.Invoke(
            Sub()

                Me.SetLogViewItemsInvoked(preserveLogViewSelection)


            End Sub)

    End Sub

End Class
