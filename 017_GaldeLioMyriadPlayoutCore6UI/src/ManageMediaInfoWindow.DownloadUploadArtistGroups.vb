' Lets the user download a crowd-sourced artist group collection from the public data web service
' and merge it into the local artist groups, optionally uploading the local groups first.
' DownloadArtistGroupsAsync asks for upload consent when auto-upload is off and runs
' UploadArtistGroupsToMpdAsync before downloading. It then lists the available collections,
' downloads the chosen one, and builds a list of new or extended groups for the user to pick
' before they go to ImportArtistGroupsAsync. A progress window and a wait cursor cover the network
' calls, and Finally blocks release both on every exit path.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadPublicData.Core.Artists
Imports System.Windows

Partial Public Class ManageMediaInfoWindow

#Region "Download artists, albums and groups"

    ''' <summary>
    ''' Being an Async Sub, nothing awaits it, so every failure is caught here and passed to
    ''' ReportError instead of escaping.
    ''' </summary>
    Private Async Sub DownloadArtistGroupsAsync()
        Dim myProgressWindow As ProgressBarWindow = Nothing
        Try
            ' Answering Yes stores the setting in the database, so the question is not asked
            ' again. Answering No only skips the upload for this run.
            Dim myIsAutoUploadEnabled As Boolean = _MyriadDatabase.PublicData.IsArtistGroupAutoUploadEnabled
            If myIsAutoUploadEnabled = False Then
                Select Case MessageBox.Show(PlayoutStringResources.BeforeDownloadingCrowdSourcedListArtistGroupsAreYouHappyForYourArtistGroupsToBeAnonymouslyUploadedToGaldeLioQuestionText, PlayoutStringResources.UploadArtistGroupsText, MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
                    Case MessageBoxResult.Yes
                        myIsAutoUploadEnabled = True
                        _MyriadDatabase.PublicData.IsArtistGroupAutoUploadEnabled = True
                    Case MessageBoxResult.No
                        myIsAutoUploadEnabled = False
                    Case MessageBoxResult.Cancel
                        ' Cancel leaves before the progress window exists, so the outer Finally
                        ' has nothing to close.
                        Return
                End Select
            End If
            Dim myProgress As New ProgressClass(PlayoutStringResources.DownloadArtistGroupInfoText, True)
            myProgressWindow = New ProgressBarWindow(myProgress)
            myProgressWindow.Owner = Me
            HelperWpf.CenterOverElement(myProgressWindow, Me)
            myProgressWindow.Show()
            If myIsAutoUploadEnabled Then
                myProgress.CurrentActionCaption = PlayoutStringResources.CheckingSyncingWithMyriadPublicDataServiceText
                ' The upload runs before the download. Progress jumps to 50 only on this path.
                Await UploadArtistGroupsToMpdAsync()
                myProgress.CurrentActionProgress = 50
            End If
            Dim myArtistGroups As MPDArtistGroupCollection = Nothing
            Dim myWaitCursor As New GaldeLio.Common6.WaitCursor
            Try
                myProgress.CurrentActionCaption = PlayoutStringResources.DownloadingFromMyriadPublicDataWebServiceText
                Dim myResult = Await _MyriadDatabase.PublicData.ReadAvailableArtistGroupCollectionsAsync
                ' A non-empty failure message stops the download. The cursor override is switched
                ' off first so the message box shows the normal cursor.
                If String.IsNullOrEmpty(myResult?.FailOrExceptionMessage) = False Then
                    myWaitCursor.DisableCursorOverride = True
                    MessageBox.Show(myResult.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If
                myProgress.CurrentActionProgress = 100
                myProgress.CurrentActionSuccess = ProgressItem.SuccessEnum.Succeeded
                ' The window is closed and cleared before the selection dialog opens, so the outer
                ' Finally does not close it a second time.
                myProgressWindow.Close()
                myProgressWindow = Nothing
                Dim myItems As New Dictionary(Of String, Object)
                For Each myCollectionInfo In myResult.Result
                    ' Keys are collection ids as strings and values are display names. A repeated
                    ' id would make Dictionary.Add throw, which ends up in ReportError.
                    myItems.Add(myCollectionInfo.CollectionId.ToString, myCollectionInfo.Name)
                Next
                myWaitCursor.DisableCursorOverride = True
                Dim mySelectedValue As String = SelectItemWindow.Show(Me, myItems, New SelectItemWindow.SelectItemParams With {.DialogTitle = "Select the Artist Group Collection to download"})
                ' A blank selection means the user cancelled the selection dialog.
                If String.IsNullOrWhiteSpace(mySelectedValue) Then Return
                myWaitCursor.DisableCursorOverride = False
                ' The selected key is turned back into the integer id the service expects.
                Dim myArtistGroupCollectionId As Integer = Convert.ToInt32(mySelectedValue)
                Dim myCollectionResult = Await _MyriadDatabase.PublicData.ReadArtistGroupCollectionAsync(myArtistGroupCollectionId)
                If String.IsNullOrEmpty(myCollectionResult?.FailOrExceptionMessage) = False Then
                    MessageBox.Show(myCollectionResult.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If
                myArtistGroups = myCollectionResult.Result
            Finally
                If myWaitCursor IsNot Nothing Then myWaitCursor.Dispose()
            End Try
            Dim myAddedGroups As New List(Of SelectableArtistGroup)
            ' Each downloaded group becomes a pre-selected entry if it is new, or if it brings at
            ' least one name the matching local group lacks.
            For Each myMpdArtistGroup In myArtistGroups.ArtistGroups
                ' Groups with no name list are skipped entirely.
                If myMpdArtistGroup.ArtistNames Is Nothing Then Continue For
                ' Downloaded groups are matched to existing ones by Guid only, not by name.
                Dim myGroupToAddTo As ArtistGroupInfo = ArtistGroups.FirstOrDefault(Function(group) group.Guid = myMpdArtistGroup.Guid)
                If myGroupToAddTo Is Nothing Then
                    ' A new group gets id 0 and keeps the downloaded Guid, so a later download of
                    ' the same collection matches it instead of adding it again.
                    Dim myNewGroup As New ArtistGroupInfo(0, myMpdArtistGroup.Name) With {.Guid = myMpdArtistGroup.Guid}
                    myNewGroup.Artists = myMpdArtistGroup.ArtistNames.Select(Function(artistName) New ArtistInfo(0, artistName)).ToList
                    myAddedGroups.Add(New SelectableArtistGroup(myNewGroup, True))
                Else
                    ' Names are added to a copy of the existing group. The copy is offered only
                    ' when AddArtist returns True for some name. For example, local {A, B} and
                    ' downloaded {B, C} would offer the copy only if adding C reports True.
                    Dim myNewGroup As ArtistGroupInfo = myGroupToAddTo.GetCopy
                    Dim myAddedNames As Boolean = False
                    For Each myArtistName In myMpdArtistGroup.ArtistNames
                        If myNewGroup.AddArtist(myArtistName) Then myAddedNames = True
                    Next
                    If myAddedNames Then myAddedGroups.Add(New SelectableArtistGroup(myNewGroup, True))
                End If
            Next
            If myAddedGroups.Count = 0 Then
                MessageBox.Show(PlayoutStringResources.ThereAreNoNewArtistGroupsThatYouDontAlreadyHaveInYourDatabaseText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If
            Dim myWindow As New SelectArtistGroupsWindow With {.Owner = Me}
            myWindow.ArtistGroups = myAddedGroups
            ' ShowDialog returns a nullable Boolean, so both False and Nothing count as cancel.
            If myWindow.ShowDialog <> True Then Return
            ' The window changes IsSelected on the same objects, so only the groups left ticked
            ' are imported.
            Await ImportArtistGroupsAsync(myAddedGroups.Where(Function(group) group.IsSelected).Select(Function(group) group.ArtistGroup).ToList)
        Catch ex As Exception
            ReportError(PlayoutStringResources.CommunicatingWithMyriadPublicDataServiceText, ex, False)
        Finally
            If myProgressWindow IsNot Nothing Then myProgressWindow.Close()
            myProgressWindow = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Catches its own errors, so a failed upload is reported and the caller still goes on to
    ''' download.
    ''' </summary>
    Private Async Function UploadArtistGroupsToMpdAsync() As Task
        Try
            Dim myResult = Await _MyriadDatabase.PublicData.UploadArtistGroupsAsync(False)
            ' A message is shown only for a False result that carries text. A Nothing result is
            ' silently ignored.
            If myResult IsNot Nothing AndAlso myResult.Result = False AndAlso String.IsNullOrEmpty(myResult.FailOrExceptionMessage) = False Then
                MessageBox.Show($"{myResult.FailOrExceptionMessage}", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        Catch ex As Exception
            ReportError(PlayoutStringResources.UploadingArtistGroupInformationToMyriadWebServiceText, ex, False)
        End Try
    End Function

#End Region

End Class
