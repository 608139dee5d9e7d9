' Three actions on the media items selected in the search results grid, plus the constructor that
' turns one media item view model into a flat export row. Each action copies the grid selection
' into a working list and asks GetCannotEditItems which items the user may not edit. It then
' either leaves the grid selection alone, deselects those items and stops, or drops them from the
' working list and carries on. CheckExternalReferencesAsync then writes suggested external
' references to the database with a progress window. The two import actions pass the working list
' to an import window, which is initialised before it is shown.
Imports System.ComponentModel
Imports System.Data
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Windows
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports Microsoft.Win32

Partial Public Class MediaReportWindow
    Inherits Window
    Implements INotifyPropertyChanged

    Partial Private Class ExportMediaItem

        ''' <summary>
        ''' Copies the view model into plain values for export; text that may be Nothing becomes an
        ''' empty string, while Type, Gender, Era, Intro, Extro and Ending are copied unchanged.
        ''' </summary>
        Public Sub New(item As MediaItemViewModel)
            With item
                Me.ItemType = If(.ItemTypeInfo.ItemTypeDescription, "")
                Me.MediaId = .MediaId
                Me.ExternalReference = .ExternalReference
                Me.Title = If(.ItemTitle, "")
                Me.Artists = If(.MediaItem.ArtistNames, "")
                Me.Description = If(.ItemDescription, "")
                Me.Category = If(.FirstCategoryAttributeName, "")
                Me.SecondaryCategory = If(.SecondCategoryAttributeName, "")
                Me.Type = .FirstTypeAttributeName
                Me.Gender = .FirstGenderAttributeName
                Me.Era = .FirstEraAttributeName
                ' Tags are ordered by AttributeNumber and joined with " / ", so tags numbered 3
                ' "Rock" and 1 "Pop" give "Pop / Rock"; with no tags the result is an empty
                ' string.
                Me.Tags = Join(.TagAttributes.OrderBy(Function(sa) sa.AttributeNumber).Select(Function(sa) sa.Description).ToArray(), " / ")
                Me.Intro = .IntroEnd
                Me.Extro = .Extro
                ' Flag columns hold the upper-case yes text when set and an empty string
                ' otherwise.
                Me.HasHook = If(.HasHook, PlayoutStringResources.YesTextUpper, "")
                Me.HasLoops = If(.MediaItem.HasLoops, PlayoutStringResources.YesTextUpper, "")
                ' The ?. operator gives Nothing when MediaItem is Nothing, and If then puts an
                ' empty string in its place.
                Me.FirstReleaseYear = If(.MediaItem?.FirstReleaseYear, "")
                Me.Ending = .Ending
                Me.AddedDate = If(.MediaItem.CreatedDateTime, "")
                Me.LastModifiedDate = If(.MediaItem.LastModifiedDateTime, "")
                Me.StartDate = If(.MediaItem?.StartDateTime, "")
                Me.EndDate = If(.MediaItem?.EndDateTime, "")
                Me.DeleteDate = If(.MediaItem?.DeleteDateTime, "")
            End With
        End Sub
    End Class

    ''' <summary>
    ''' Async Sub, so callers cannot await it or see its errors; errors inside the Try block are
    ''' shown to the user in a message box.
    ''' </summary>
    Private Async Sub CheckExternalReferencesAsync()
        Const ___procName As String = "CheckExternalReferencesAsync"
        Const ___file As String = "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6.UI\MediaItems\MediaReportWindow.xaml.vb"
        ___BRDebug.EnterMethod2(DebugMode.User, "", ___procName, ___file, 1542)

        ' The selection is copied into a list so that items the user may not edit can be taken out
        ' of this run without changing what is selected in the grid.
        Dim lstMediaItemsToEdit As New List(Of MediaItemViewModel)
        For Each mediaItemToEdit As MediaItemViewModel In Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems
            lstMediaItemsToEdit.Add(mediaItemToEdit)
        Next ' mediaItemToEdit As MediaItemViewModel In Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems

        ' Answering No to "continue" stops the action, and the user may also choose to deselect
        ' those items; answering Yes only drops them from the working list.
        Dim lstItemsWeCannotEdit As List(Of MediaItemViewModel) = GetCannotEditItems(lstMediaItemsToEdit)
        If lstItemsWeCannotEdit IsNot Nothing AndAlso lstItemsWeCannotEdit.Count > 0 Then
            If MessageBox.Show(String.Format(PlayoutStringResources.ThereAre0ItemsThatYouDoNotHavePermissionToEditTheseWillNotBeChangedDoYouWantToContinueQuestionText, lstItemsWeCannotEdit.Count), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = System.Windows.MessageBoxResult.No Then
                If MessageBox.Show(PlayoutStringResources.DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = System.Windows.MessageBoxResult.Yes Then
                    lstItemsWeCannotEdit.ForEach(Sub(mi As MediaItemViewModel)
                                                     Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Remove(mi)
                                                 End Sub)
                End If
                Return
            Else
                lstItemsWeCannotEdit.ForEach(Sub(mi As MediaItemViewModel)
                                                 lstMediaItemsToEdit.Remove(mi)
                                             End Sub)
            End If
        End If

        ' The list can be empty here even if items were selected: with 3 selected and all 3
        ' uneditable, continuing leaves 0 items and this warning is shown.
        If lstMediaItemsToEdit Is Nothing OrElse lstMediaItemsToEdit.Count = 0 Then
            MessageBox.Show(PlayoutStringResources.YouMustSelectAtLeastOneItemBeforeYouCanUseCheckExternalReferencesToolText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ___BRDebug.ExitMethod2(DebugMode.User, "No items selected", ___procName, ___file, 1567)
            Return
        End If

        ' No is the default button; any answer other than No counts as agreement.
        Dim blnIsOkay As Boolean = (MessageBox.Show(PlayoutStringResources.AreYouSureYouWantToCheckAllItemsHaveExternalReferencesText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> System.Windows.MessageBoxResult.No)
        If Not blnIsOkay Then
            ___BRDebug.ExitMethod2(DebugMode.User, "User cancelled", ___procName, ___file, 1575)
            Return
        End If

        ' Declared outside the Using block so the summary message after it can report how many
        ' items changed, even if an error stopped the loop.
        Dim intItemsChanged As Integer = 0

        Using waits As New WaitCursor
            Dim p As ProgressBarWindow = Nothing
            Try
                ' IsBusy is set before any work starts and is cleared in Finally on every path out
                ' of the Try.
                Me.IsBusy = True

                Dim pc As New ProgressClass
                p = New ProgressBarWindow
                p.Owner = Me
                p.Progress = pc
                ' The progress object is attached to the window before the window is shown, so the
                ' window has it from the first display.
                pc.SetStarted()

                pc.CurrentActionCaption = PlayoutStringResources.CheckingExternalReferencesOnMediaItemsEllipsisText
                p.Show()

                Dim m As New MassMediaProcessingParams
                Dim intTotal As Integer = lstMediaItemsToEdit.Count
                Dim lastIndex As Integer = intTotal - 1

                ' Items are handled one after another; each database call is awaited before the
                ' next item starts.
                For x As Integer = 0 To lastIndex
                    Dim mi As MediaItemViewModel = lstMediaItemsToEdit(x)
                    If mi Is Nothing Then
                        GoTo nextx
                    End If

                    ' Progress is set before each item is processed, so with 4 items it reads 0,
                    ' 25, 50 and 75, and reaches 100 only after the loop.
                    pc.CurrentActionProgress = 100.0 * (CDbl(x) / CDbl(intTotal))

                    Dim viewmodelThis As MediaItemViewModel = mi
                    ' Only items that have a MediaItem and a blank or whitespace external
                    ' reference are touched; an existing reference is never replaced.
                    If viewmodelThis.MediaItem IsNot Nothing AndAlso String.IsNullOrWhiteSpace(viewmodelThis.MediaItem.ExternalReference) Then
                        Dim strUniqueExternalReference As String = Await _MyriadDatabase.Media.GetSuggestedUniqueExternalReferenceAsync(viewmodelThis.MediaItem)
                        ' In VB, Nothing compares equal to "", so a Nothing or empty suggestion
                        ' fails this test and the item is skipped.
                        If strUniqueExternalReference > "" Then
                            viewmodelThis.MediaItem.ExternalReference = strUniqueExternalReference

                            ' The count goes up only when SetItemExternalReferenceAsync returns
                            ' True; the view model is updated before this call.
                            Dim blnUpdateResponse As Boolean = Await _MyriadDatabase.Media.SetItemExternalReferenceAsync(viewmodelThis.MediaItem.MediaId, strUniqueExternalReference, False)
                            If blnUpdateResponse Then
                                intItemsChanged += 1
                            End If
                        End If
                    End If

' Target for items that are Nothing, so they are skipped without changing the progress value.
nextx:
                    ' reference next item
                Next

                pc.CurrentActionProgress = 100.0
                ' Set to Nothing after closing so that Finally does not close the window a second
                ' time.
                p.Close()
                p = Nothing

                ' The number of changed items is sent as an invariant-culture string on the
                ' CheckExternalReferences metrics event.
                MetricsWatcher.TrackEvent("CheckExternalReferences", GetPropertiesFromPairsArray(
                                             "ItemsChangedCount", ToInvariantString(intItemsChanged)))

            Catch ex As Exception
                ' An error ends the loop early; items already written stay written and stay
                ' counted.
                MessageBox.Show(ex.Message, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Error)
            Finally
                ' Closes the progress window only when an error left it open.
                If p IsNot Nothing Then p.Close()
                Me.IsBusy = False
                ' restore the cursor (back to normal) 
            End Try
        End Using

        ' This summary is shown after a successful run and after an error, reporting the count
        ' reached so far.
        MessageBox.Show(String.Format(PlayoutStringResources.ValueItemsHaveBeenUpdatedText, intItemsChanged), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        ___BRDebug.ExitMethod2(DebugMode.User, "", ___procName, ___file, 1658)
    End Sub

    ''' <summary>
    ''' Before the permission checks, this action requires advert scheduling to be enabled in the
    ''' settings for the grid's attribute station; if it is off, the user is told so and nothing
    ''' else happens.
    ''' </summary>
    Private Async Sub ImportFromAdvertManager()
        Dim lstMediaItemsToEdit As New List(Of MediaItemViewModel)
        For Each mediaItemToEdit As MediaItemViewModel In Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems
            lstMediaItemsToEdit.Add(mediaItemToEdit)
        Next ' mediaItemToEdit As MediaItemViewModel In Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems
        If Me._MyriadDatabase.GetStationSettings(Me.MediaLibraryControl.AttributesStationId, False).Scheduling.ScheduleAdverts = False Then
            MessageBox.Show(PlayoutStringResources.BeforeYouCanImportInfoFromAdvertManagerNeedToEnableAdvertSchedulerText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        ' Same permission flow as in CheckExternalReferencesAsync: No stops the action and can
        ' deselect the items, Yes drops them from the working list.
        Dim lstItemsWeCannotEdit As List(Of MediaItemViewModel) = GetCannotEditItems(lstMediaItemsToEdit)
        If lstItemsWeCannotEdit IsNot Nothing AndAlso lstItemsWeCannotEdit.Count > 0 Then
            If MessageBox.Show(String.Format(PlayoutStringResources.ThereAre0ItemsThatYouDoNotHavePermissionToEditTheseWillNotBeUpdatedDoYouWantToContinueQuestionText, lstItemsWeCannotEdit.Count), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = System.Windows.MessageBoxResult.No Then
                If MessageBox.Show(PlayoutStringResources.DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = System.Windows.MessageBoxResult.Yes Then
                    lstItemsWeCannotEdit.ForEach(Sub(mi As MediaItemViewModel)
                                                     Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Remove(mi)
                                                 End Sub)
                End If
                Return
            Else
                lstItemsWeCannotEdit.ForEach(Sub(mi As MediaItemViewModel)
                                                 lstMediaItemsToEdit.Remove(mi)
                                             End Sub)
            End If
        End If

        ' An empty list here means every selected item was dropped, or none were selected.
        If lstMediaItemsToEdit Is Nothing OrElse lstMediaItemsToEdit.Count = 0 Then
            MessageBox.Show(PlayoutStringResources.YouMustSelectAtLeastOneItemBeforeYouCanUseImportFromAutotrackToolText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        ' The window gets the filtered list, the library control's database and its attribute
        ' station id, and is owned by this window.
        Dim w As New ImportInfoFromAdManager4Window(lstMediaItemsToEdit, Me.MediaLibraryControl.MyriadDatabase, Me.MediaLibraryControl.AttributesStationId) With {.Owner = Me}
        ' InitialiseAsync is awaited before ShowDialog, so the window has finished its async setup
        ' before it appears; ShowDialog then blocks until the window closes.
        Await w.InitialiseAsync()
        w.ShowDialog()
    End Sub

    ''' <summary>
    ''' Follows the same selection and permission flow as ImportFromAdvertManager but has no station
    ''' settings check, and opens the playout import window.
    ''' </summary>
    Private Async Sub ExecuteImportFromAutoTrack()
        Dim lstMediaItemsToEdit As New List(Of MediaItemViewModel)
        For Each mediaItemToEdit As MediaItemViewModel In Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems
            lstMediaItemsToEdit.Add(mediaItemToEdit)
        Next ' mediaItemToEdit As MediaItemViewModel In Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems

        Dim lstItemsWeCannotEdit As List(Of MediaItemViewModel) = GetCannotEditItems(lstMediaItemsToEdit)
        If lstItemsWeCannotEdit IsNot Nothing AndAlso lstItemsWeCannotEdit.Count > 0 Then
            If MessageBox.Show(String.Format(PlayoutStringResources.ThereAre0ItemsThatYouDoNotHavePermissionToEditTheseWillNotBeUpdatedDoYouWantToContinueQuestionText, lstItemsWeCannotEdit.Count), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = System.Windows.MessageBoxResult.No Then
                If MessageBox.Show(PlayoutStringResources.DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = System.Windows.MessageBoxResult.Yes Then
                    lstItemsWeCannotEdit.ForEach(Sub(mi As MediaItemViewModel)
                                                     Me.MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Remove(mi)
                                                 End Sub)
                End If
                Return
            Else
                lstItemsWeCannotEdit.ForEach(Sub(mi As MediaItemViewModel)
                                                 lstMediaItemsToEdit.Remove(mi)
                                             End Sub)
            End If
        End If

        ' An empty list here means every selected item was dropped, or none were selected.
        If lstMediaItemsToEdit Is Nothing OrElse lstMediaItemsToEdit.Count = 0 Then
            MessageBox.Show(PlayoutStringResources.YouMustSelectAtLeastOneItemBeforeYouCanUseImportFromAutotrackToolText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        ' Receives the same filtered list, database and station id as the other import window.
        Dim w As New ImportInfoFromPlayout4Window(lstMediaItemsToEdit, Me.MediaLibraryControl.MyriadDatabase, Me.MediaLibraryControl.AttributesStationId) With {.Owner = Me}
        ' The window's async setup finishes before it is shown as a modal dialog.
        Await w.InitialiseAsync()
        w.ShowDialog()
    End Sub

End Class
