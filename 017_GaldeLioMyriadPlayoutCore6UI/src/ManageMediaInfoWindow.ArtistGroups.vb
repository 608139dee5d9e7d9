' Adds, deletes, restores and renames artist groups in the media info window. Each action asks the
' user first, then writes to the Myriad database asynchronously, and changes the window's group
' collections and selection only after the write reports no failure. The handlers are Async Sub,
' so callers cannot await them. Failures show an exclamation message box and end the handler.
' Restore reloads every group after writing, while add, delete and rename patch the local
' collections directly.
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports ___ProductIds
Imports ___BRGeneral

Partial Public Class ManageMediaInfoWindow
    Inherits Window


#Region "Handle Deleted Items"

#Region "Artists"

    Private Async Sub AddArtistGroup()

        Me.MetricsWatcher.TrackEvent(NameOf(Me.AddArtistGroup))

        Dim newGroupName As String = ""
        Dim ans As MessageBoxResult = GoodInputbox.Show(Me, My.Resources.PlayoutStringResources.WhatNameForNewArtistGroupQuestionText, newGroupName, "", My.Resources.PlayoutStringResources.AddNewArtistGroupText, New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.All))
        If ans = False Then Exit Sub

        ' Surrounding spaces are dropped before the blank and duplicate checks, so "  Rock " is
        ' stored as "Rock".
        newGroupName = newGroupName.Trim
        If String.IsNullOrWhiteSpace(newGroupName) Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouMustEnterNameForNewArtistGroupText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' Duplicates are found by an exact name match against the in-memory _ArtistGroups list.
        If Me._ArtistGroups.Any(Function(g As ArtistGroupInfo) g.ArtistGroupName = newGroupName) = True Then
            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YouAlreadyHaveAnArtistGroupCalled0Text, newGroupName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' The new group starts with id 0. If an artist already has exactly the group's name, that
        ' artist becomes the first member, so a group named "Abba" starts out holding the artist
        ' "Abba".
        Dim newItem As New ArtistGroupInfo(0, newGroupName)
        Dim a As ArtistInfo = Me._AllArtists.FirstOrDefault(Function(x As ArtistInfo) x.ArtistName = newGroupName)
        If a IsNot Nothing Then
            newItem.Artists = New List(Of ArtistInfo)
            newItem.Artists.Add(a)
        End If
        Dim fn As IntegerResult = Await Me.MyriadDatabase.Media.WriteArtistGroupAsync(newItem, MyriadMedia.WriteArtistGroupFlags.None)
        ' A non-empty failure message ends the handler before the group is added locally, so the
        ' list never shows a group the database rejected.
        If fn?.FailOrExceptionMessage > "" Then
            MessageBox.Show(String.Format("{0}", fn), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        Me.ArtistGroups.Add(newItem)
        Me.SelectedArtistGroup = newItem

    End Sub

    Private Async Sub DeleteArtistGroup(item As ArtistGroupInfo)

        Me.MetricsWatcher.TrackEvent(NameOf(Me.DeleteArtistGroup))

        Dim ans As MessageBoxResult = MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToDeleteArtistGroup0QuestionText, item?.ArtistGroupName), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
        ' Only an explicit No stops here, and No is also the default button.
        If ans = MessageBoxResult.No Then Exit Sub

        ' The database delete runs before any local change.
        Dim r As BooleanResult = Await Me.MyriadDatabase.Media.DeleteArtistGroupAsync(item.ArtistGroupId)
        If r?.FailOrExceptionMessage > "" Then
            MessageBox.Show(String.Format("{0}", r.FailOrExceptionMessage), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' Local removal happens only when the database reports success.
        If r?.Result Then
            Me.ArtistGroups?.Remove(item)
            If Me.SelectedArtistArtistGroups IsNot Nothing Then
                ' Enumerating a ToList snapshot lets matches be removed from the live collection
                ' mid-loop. Matching is by id, so a different instance of the same group is also
                ' removed.
                For Each itm As ArtistGroupInfo In Me.SelectedArtistArtistGroups.ToList
                    If itm.ArtistGroupId = item.ArtistGroupId Then
                        Me.SelectedArtistArtistGroups.Remove(itm)
                    End If
                Next
            End If
            ' Selection moves to the first remaining group, or to Nothing when none remain.
            Me.SelectedArtistGroup = Me.ArtistGroups.FirstOrDefault
        End If

    End Sub

    Private Async Sub RestoreArtistGroupAsync(item As ArtistGroupInfo)

        If item Is Nothing Then Exit Sub

        Me.MetricsWatcher.TrackEvent("RestoreArtistGroup")

        Dim ans As MessageBoxResult = MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToRestoreArtistGroup0QuestionText, item?.ArtistGroupName), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
        If ans = MessageBoxResult.No Then Exit Sub

        ' A name containing "(Deleted", in any letter case, is trimmed with ModGeneral.ParseLine
        ' before saving.
        If item.ArtistGroupName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            item.ArtistGroupName = ModGeneral.ParseLine(item.ArtistGroupName, 0, "(Deleted", 0, True, True)
        End If

        ' Only the Deleted bit is cleared; every other status flag keeps its value.
        item.ItemStatus = item.ItemStatus And Not ItemStatusFlags.Deleted

        Dim fn As IntegerResult = Await Me.MyriadDatabase.Media.WriteArtistGroupAsync(item, MyriadMedia.WriteArtistGroupFlags.None)
        If fn?.FailOrExceptionMessage > "" Then
            MessageBox.Show(String.Format("{0}", fn.FailOrExceptionMessage), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' A positive result triggers a full reload of the groups rather than a local patch, and
        ' selection then moves to the first group.
        If fn?.Result > 0 Then
            Await Me.UpdateAllArtistGroupsAsync()
            Me.SelectedArtistGroup = Me.ArtistGroups?.FirstOrDefault
        End If

    End Sub

    Private Async Sub RenameArtistGroupAsync()

        ' With no group selected there is nothing to rename.
        If Me.SelectedArtistGroup Is Nothing Then Exit Sub

        Me.MetricsWatcher.TrackEvent("RenameArtistGroup")

        Dim newGroupName As String = Me.SelectedArtistGroup.ArtistGroupName
        ' The input box opens prefilled with the current name.
        Dim ans As MessageBoxResult = GoodInputbox.Show(Me, My.Resources.PlayoutStringResources.WhatNewNameForThisArtistGroupQuestionText, newGroupName, newGroupName, My.Resources.PlayoutStringResources.RenameArtistGroupText, Nothing)
        If ans = False Then Exit Sub

        newGroupName = newGroupName.Trim
        ' A blank name, or one equal to the current name after trimming both, ends the rename
        ' silently without writing.
        If String.IsNullOrWhiteSpace(newGroupName) OrElse String.Equals(newGroupName.Trim, Me.SelectedArtistGroup.ArtistGroupName.Trim, StringComparison.InvariantCulture) Then
            Exit Sub
        End If

        If Me._ArtistGroups.Any(Function(a As ArtistGroupInfo) a.ArtistGroupName = newGroupName) = True Then
            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YouAlreadyHaveAnArtistGroupWithName0Text, newGroupName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' A clone carries the new name to the database, so the selected group keeps its old name
        ' if the write fails.
        Dim newItem As ArtistGroupInfo = CloneObject.CloneEx(Me.SelectedArtistGroup)
        newItem.ArtistGroupName = newGroupName
        Dim fn As IntegerResult = Await Me.MyriadDatabase.Media.WriteArtistGroupAsync(newItem, MyriadMedia.WriteArtistGroupFlags.None)
        If fn?.FailOrExceptionMessage > "" Then

            MessageBox.Show(String.Format("{0}", fn.FailOrExceptionMessage), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub

        End If

        ' On success the name and modification time are copied onto the selected object itself, so
        ' that same instance is updated in place.
        If fn?.Result > 0 Then
            With Me.SelectedArtistGroup
                .ArtistGroupName = newItem.ArtistGroupName
                .LastModifiedDateTimeUtc = newItem.LastModifiedDateTimeUtc
            End With
        End If

    End Sub

#End Region



#End Region

End Class
