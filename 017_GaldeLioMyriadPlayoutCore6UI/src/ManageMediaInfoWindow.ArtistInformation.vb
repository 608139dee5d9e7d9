' Manages the artist section of the media information window: removing the selected artist from an
' artist group, saving the artist's external links, and reloading the artist's media items and
' external links whenever the selection changes. The reload functions each keep their own
' cancellation source, so starting a newer load marks any earlier load as stale and its result is
' dropped. The save and load paths share the link properties and the ArtistExternalInfoSaveNeeded
' flag, which the load clears and a complete save clears.
Imports System.ComponentModel.DataAnnotations
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPublicData.Core
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView

Partial Public Class ManageMediaInfoWindow
    Inherits System.Windows.Window

    Private Async Sub RemoveSelectedArtistFromArtistGroup(item As ArtistGroupInfo)
        If item IsNot Nothing AndAlso SelectedArtist IsNot Nothing Then
            Dim artistGroupName As String = item.ArtistGroupName
            ' The default button is No, so pressing Enter or closing the prompt leaves the group
            ' unchanged.
            If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToRemove0FromArtistGroup1Text, SelectedArtist.ArtistName, artistGroupName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return
            Dim _Result = Await MyriadDatabase.Media.RemoveArtistFromArtistGroupAsync(item.ArtistGroupId, SelectedArtist.ArtistId, MyriadMedia.WriteArtistGroupFlags.None)
            If _Result IsNot Nothing Then
                ' In Visual Basic a Nothing string compares equal to "", so any non-empty failure
                ' or exception text counts as a failure here and the success flag is not checked.
                If _Result.FailOrExceptionMessage > "" Then
                    MessageBox.Show(String.Format("{0}", _Result.ToString()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                ElseIf _Result.Result Then
                    SelectedArtistArtistGroups?.Remove(item)
                    ' Only the artist's own group list is changed above. The matching entry in the
                    ' cached ArtistGroups list is updated too, so both views agree without a
                    ' reload from the database.
                    Dim _ArtistGroup = (From AG In ArtistGroups Where AG.ArtistGroupId = item.ArtistGroupId).FirstOrDefault()
                    If _ArtistGroup?.Artists IsNot Nothing Then
                        Dim _ArtistList = _ArtistGroup.Artists
                        Dim sortedArtists = _ArtistList?.ToList()
                        sortedArtists.RemoveAll(Function(item2 As ArtistInfo) item2.ArtistId = SelectedArtist.ArtistId)
                        ' A new list replaces the old one rather than being changed in place, and
                        ' it is re-sorted by name. For example, members C, A and B with A removed
                        ' become B, C.
                        _ArtistGroup.Artists = sortedArtists.OrderBy(Function(artist) artist.ArtistName).ToList()
                    End If
                End If
            End If
        End If
    End Sub

    Private Async Sub SaveArtistExternalInfo()
        Dim _ArtistId As Integer = SelectedArtist.ArtistId
        ' The three writes run one after another, and each starts only if the previous one
        ' succeeded. If the Twitter write fails, Wikipedia and Bluesky are already stored, and the
        ' save-needed flag stays set so the user can retry.
        Dim _Result = Await MyriadDatabase.Media.WriteArtistExternalInfoAsync(_ArtistId, ArtistExternalInfo.ExternalInfoTypesEnum.Wikipedia, ArtistWikipedia)
        If Not CommonMethods.IsSuccess(_Result) Then
            MessageBox.Show(String.Format("{0}", _Result?.FailOrExceptionMessage()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Else
            Dim _BlueskyResult = Await MyriadDatabase.Media.WriteArtistExternalInfoAsync(_ArtistId, ArtistExternalInfo.ExternalInfoTypesEnum.BlueskyHandle, ArtistBlueskyHandle)
            If Not CommonMethods.IsSuccess(_BlueskyResult) Then
                MessageBox.Show(String.Format("{0}", _BlueskyResult?.FailOrExceptionMessage()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else
                Dim _TwitterResult = Await MyriadDatabase.Media.WriteArtistExternalInfoAsync(_ArtistId, ArtistExternalInfo.ExternalInfoTypesEnum.Twitter, ArtistTwitter)
                If Not CommonMethods.IsSuccess(_TwitterResult) Then
                    MessageBox.Show(String.Format("{0}", _TwitterResult?.FailOrExceptionMessage()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    ' The flag is cleared only here, after all three writes have succeeded.
                    ArtistExternalInfoSaveNeeded = False
                    MessageBox.Show(My.Resources.PlayoutStringResources.InformationHasBeenSavedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                End If
            End If
        End If
    End Sub

    Private Async Function UpdateArtistMediaItemsResultsAsync() As Task
        If Me._SelectedArtist IsNot Nothing Then
            ' Cancelling the previous source marks any load still running for an earlier selection
            ' as stale. That way a slow reply for an old artist cannot overwrite the list for the
            ' new one.
            Me._ReadArtistsItemsCts?.Cancel()
            Me._ReadArtistsItemsCts = New CancellationTokenSource
            Dim _CancellationToken = Me._ReadArtistsItemsCts.Token
            Try
                Dim _MediaItemsResult = Await MyriadDatabase.Media.ReadItemsByArtistAsync(Me._SelectedArtist.ArtistId)
                ' The token is not passed to the read call, so cancellation takes effect only
                ' through this check after the await. The query still runs, but its result is
                ' thrown away.
                If _CancellationToken.IsCancellationRequested Then Return
                SelectedArtistMediaItems = _MediaItemsResult?.Result
            Catch ex As Exception
                'Probably invalid media item id - ignore
            End Try
        Else
            ' With no artist selected the list is cleared rather than left showing the previous
            ' artist's items.
            SelectedArtistMediaItems = Nothing
        End If
    End Function

    Private Async Function UpdateArtistInformationAsync() As Task
        If Me._SelectedArtist IsNot Nothing Then
            ' Uses its own cancellation source, separate from the media items load, so the two
            ' loads for the same selection do not cancel each other.
            Me._ReadArtistInfoCts?.Cancel()
            Me._ReadArtistInfoCts = New CancellationTokenSource
            Dim _CancellationToken = Me._ReadArtistInfoCts.Token
            Try
                Dim _GetExternalInfoResult = Await MyriadDatabase.Media.ReadArtistExternalInfoAsync(Me._SelectedArtist.ArtistId, _CancellationToken)
                If _CancellationToken.IsCancellationRequested Then Return
                If _GetExternalInfoResult Is Nothing Then Return
                Dim _FetchFailure As String = _GetExternalInfoResult?.FailOrExceptionMessage
                If _FetchFailure > "" Then
                    MessageBox.Show(String.Format("{0}", _GetExternalInfoResult.ToString()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If
                ' FirstOrDefault takes the first entry of each type. A type with no entry becomes
                ' "" rather than Nothing, so Nothing appears only when no artist is selected.
                ArtistWikipedia = If(_GetExternalInfoResult.Result.FirstOrDefault(Function(info As ArtistExternalInfo)
                                                                                      Return info.ExternalInfoType = ArtistExternalInfo.ExternalInfoTypesEnum.Wikipedia
                                                                                  End Function)?.Information, "")
                ArtistBlueskyHandle = If(_GetExternalInfoResult.Result.FirstOrDefault(Function(info As ArtistExternalInfo)
                                                                                          Return info.ExternalInfoType = ArtistExternalInfo.ExternalInfoTypesEnum.BlueskyHandle
                                                                                      End Function)?.Information, "")
                ArtistTwitter = If(_GetExternalInfoResult.Result.FirstOrDefault(Function(info As ArtistExternalInfo)
                                                                                    Return info.ExternalInfoType = ArtistExternalInfo.ExternalInfoTypesEnum.Twitter
                                                                                End Function)?.Information, "")
                ArtistInstagram = If(_GetExternalInfoResult.Result.FirstOrDefault(Function(info As ArtistExternalInfo)
                                                                                      Return info.ExternalInfoType = ArtistExternalInfo.ExternalInfoTypesEnum.Instagram
                                                                                  End Function)?.Information, "")
            Catch ex As Exception
                'Probably invalid media item id - ignore
            End Try
        Else
            ArtistWikipedia = Nothing
            ArtistBlueskyHandle = Nothing
            ArtistTwitter = Nothing
            ArtistInstagram = Nothing
        End If
        ' This line is reached after a successful load, a caught exception, or a cleared
        ' selection. The early Returns for cancellation, a Nothing result or a failure message
        ' leave the flag as it was.
        ArtistExternalInfoSaveNeeded = False
    End Function


End Class
