Imports System.Collections.ObjectModel
Imports System.IO
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace AutoPlayer

    ''' <summary>
    ''' The auto-player's weekly schedule: its items, and the groups they form (a fixed-time item and the
    ''' items pinned after it). Times are seconds from the start of the week. Each change is saved through
    ''' the context's settings and handed to the callbacks.
    ''' </summary>
    Public Class AutoPlayerScheduleItems

        Private Const SecondsInWeek As Integer = 7 * 24 * 60 * 60
        Private ReadOnly _Context As AutoPlayerContext

        Public Sub New(context As AutoPlayerContext)
            _Context = context
        End Sub

        Public Property Groups As New ObservableCollection(Of AutoPlayerItemGroup)
        Public Property Items As New ObservableCollection(Of AutoPlayerItem)

#Region "Reading"

        ''' <summary>
        ''' Fills each item from the database (media items) or its pad file (playlists): title, artist,
        ''' duration, and whether it still exists.
        ''' </summary>
        Public Async Function ReadMediaItemsAsync() As Task
            For Each item In Items.ToList
                Await ReadItemAsync(item)
            Next
        End Function

        Private Async Function ReadItemAsync(item As AutoPlayerItem) As Task
            If item.Type = AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist Then
                Await ReadPadAsync(item)
            ElseIf item.MediaItemIds.Count > 0 AndAlso _Context.MyriadDatabase IsNot Nothing Then
                Dim media As MediaItem = Nothing
                Try
                    media = (Await _Context.MyriadDatabase.MediaBasic.ReadItemAsync(item.MediaItemIds(0)))?.Result
                Catch ex As Exception
                    ___BRDebug.AppendException(ex)
                End Try
                item.Exists = media IsNot Nothing
                If media IsNot Nothing Then SetFromMediaItem(item, media)
            Else
                item.Exists = False
            End If
        End Function

        Private Shared Sub SetFromMediaItem(item As AutoPlayerItem, media As MediaItem)
            item.MediaItem = media
            item.Title = media.ItemTitle
            item.Artist = If(media.ArtistNames, "")
            item.Duration = media.TotalLength
        End Sub

        Private Async Function ReadPadAsync(item As AutoPlayerItem) As Task
            item.Title = Path.GetFileNameWithoutExtension(If(item.PadFilename, ""))
            item.Artist = ""
            If String.IsNullOrWhiteSpace(item.PadFilename) OrElse Not File.Exists(item.PadFilename) OrElse _Context.MyriadDatabase Is Nothing Then
                item.Exists = False
                Exit Function
            End If
            Try
                Dim info As New ScheduledLogFile(_Context.MyriadDatabase, _Context.StationId, False)
                If Await info.LoadFileAsync(item.PadFilename, Now, True, ScheduledLogFile.LoadPeriodEnum.Day, -1.0F) Then
                    Dim list As New MediaList(info.MediaItems, False)
                    item.MediaList = list
                    item.Duration = list.MainLength
                    item.Exists = True
                Else
                    item.Exists = False
                End If
            Catch ex As Exception
                ___BRDebug.AppendException(ex)
                item.Exists = False
            End Try
        End Function

#End Region

#Region "Times and collisions"

        ''' <summary>
        ''' Orders each group by IndexInGroup and renumbers it from 0; the first item starts at the group's
        ''' start (Fixed), each later one where the one before it ends (PinToPrevious). Groups are kept in
        ''' start order.
        ''' </summary>
        Public Sub UpdateStartTimesAndIndexes()
            For Each group In Groups
                group.Items.Sort(Function(a, b) a.StartTime.IndexInGroup.CompareTo(b.StartTime.IndexInGroup))
                Dim second As Integer = CInt(group.StartTime.TotalSeconds)
                For i = 0 To group.Items.Count - 1
                    Dim item = group.Items(i)
                    item.ItemGroup = group
                    item.StartTime.IndexInGroup = i
                    item.StartTime.Type = If(i = 0, AutoPlayerItemTime.ItemStartType.Fixed, AutoPlayerItemTime.ItemStartType.PinToPrevious)
                    item.StartTime.SecondInWeek = second Mod SecondsInWeek
                    second += CInt(Math.Ceiling(item.Duration.TotalSeconds))
                Next
            Next
            Dim ordered = Groups.OrderBy(Function(g) g.StartTime).ToList
            For i = 0 To ordered.Count - 1
                Dim at = Groups.IndexOf(ordered(i))
                If at <> i Then Groups.Move(at, i)
            Next
        End Sub

        ''' <summary>
        ''' Flags every item of a group that is still playing when the next group (round the week) starts,
        ''' and the first item of that next group.
        ''' </summary>
        Public Sub CheckForCollisions()
            For Each item In Items
                item.HasTimeClash = False
            Next
            Dim ordered = Groups.Where(Function(g) g.Items.Count > 0).OrderBy(Function(g) g.StartTime).ToList
            If ordered.Count < 2 Then Exit Sub
            For i = 0 To ordered.Count - 1
                Dim group = ordered(i)
                Dim nextGroup = ordered((i + 1) Mod ordered.Count)
                Dim nextStart = nextGroup.StartTime.TotalSeconds + If(i = ordered.Count - 1, SecondsInWeek, 0)
                Dim second = group.StartTime.TotalSeconds
                Dim clash = False
                For Each item In group.Items
                    second += Math.Ceiling(item.Duration.TotalSeconds)
                    If second > nextStart Then
                        item.HasTimeClash = True
                        clash = True
                    End If
                Next
                If clash Then nextGroup.Items(0).HasTimeClash = True
            Next
        End Sub

#End Region

#Region "Editing"

        ''' <summary>
        ''' Where an item can go: before each item of a group and at each group's end (when moving, not
        ''' beside the item itself), and each free minute of the week as the start of a new group.
        ''' </summary>
        Public Function GetInsertItemInfos(apItem As AutoPlayerItem) As List(Of AutoPlayerInsertItemInfo)
            Dim result As New List(Of AutoPlayerInsertItemInfo)
            Dim busy As New List(Of Tuple(Of Double, Double))
            For Each group In Groups
                Dim others = group.Items.Where(Function(i) i IsNot apItem).ToList
                If others.Count = 0 Then Continue For
                Dim second = group.StartTime.TotalSeconds
                For i = 0 To others.Count - 1
                    result.Add(New AutoPlayerInsertItemInfo With {.DestinationGroup = group, .IndexInDestinationGroup = i, .StartTime = TimeSpan.FromSeconds(second Mod SecondsInWeek)})
                    second += Math.Ceiling(others(i).Duration.TotalSeconds)
                Next
                result.Add(New AutoPlayerInsertItemInfo With {.DestinationGroup = group, .IndexInDestinationGroup = others.Count, .StartTime = TimeSpan.FromSeconds(second Mod SecondsInWeek)})
                busy.Add(Tuple.Create(group.StartTime.TotalSeconds, second))
            Next
            For minuteInWeek = 0 To SecondsInWeek \ 60 - 1
                Dim s As Double = minuteInWeek * 60
                If Not busy.Any(Function(b) (s >= b.Item1 AndAlso s <= b.Item2) OrElse (s + SecondsInWeek <= b.Item2)) Then
                    result.Add(New AutoPlayerInsertItemInfo With {.DestinationGroup = Nothing, .IndexInDestinationGroup = 0, .StartTime = TimeSpan.FromSeconds(s)})
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds a media item or a pad list where the info points: into its destination group, or as a new
        ''' group at its start time.
        ''' </summary>
        Public Async Function AddItemAsync(info As AutoPlayerInsertItemInfo) As Task(Of AutoPlayerItem)
            If info Is Nothing Then Return Nothing
            Dim item As New AutoPlayerItem With {.StartTime = New AutoPlayerItemTime(CInt(info.StartTime.TotalSeconds))}
            Select Case info.ItemType
                Case AutoPlayerInsertItemInfo.ItemTypeEnum.MediaItem
                    Dim media = info.MediaItemViewModel?.MediaItem
                    If media Is Nothing Then Return Nothing
                    item.Type = AutoPlayerItem.ItemTypeEnum.MediaItem
                    item.MediaItemIds.Add(media.MediaId)
                    SetFromMediaItem(item, media)
                    item.Exists = True
                Case AutoPlayerInsertItemInfo.ItemTypeEnum.PadList
                    If String.IsNullOrWhiteSpace(info.PadFilename) Then Return Nothing
                    item.Type = AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist
                    item.PadFilename = info.PadFilename
                    Await ReadPadAsync(item)
                Case Else
                    Return Nothing
            End Select
            Items.Add(item)
            Dim changed = PlaceItem(item, info.DestinationGroup, info.IndexInDestinationGroup, info.StartTime)
            Finish(changed, Nothing)
            Return item
        End Function

        ''' <summary>
        ''' Moves a scheduled item where the info points. A playing item can't be moved.
        ''' </summary>
        Public Async Function MoveItemAsync(info As AutoPlayerInsertItemInfo) As Task(Of AutoPlayerItem)
            Dim item = info?.APItem
            If item Is Nothing OrElse Not Items.Contains(item) Then Return Nothing
            Dim playingGroup = _Context.AutoPlayerEngine?.CurrentItem?.ItemGroup
            If playingGroup IsNot Nothing AndAlso (playingGroup Is item.ItemGroup OrElse playingGroup Is info.DestinationGroup) Then
                Throw New InvalidOperationException(My.Resources.PlayoutStringResources.ThisItemGroupCannotBeChangedAsAnItemWithinCurrentlyPlayingText)
            End If
            If info.DestinationGroup IsNot Nothing AndAlso info.DestinationGroup Is item.ItemGroup AndAlso info.IndexInDestinationGroup = item.ItemGroup.Items.IndexOf(item) Then
                Throw New InvalidOperationException(My.Resources.PlayoutStringResources.YouCannotMoveAnItemOntoItselfText)
            End If
            Dim removedGroup = TakeFromGroup(item)
            Dim changed = PlaceItem(item, info.DestinationGroup, info.IndexInDestinationGroup, info.StartTime)
            If removedGroup IsNot Nothing AndAlso Groups.Contains(removedGroup) AndAlso Not changed.Contains(removedGroup) Then changed.Add(removedGroup)
            Finish(changed, If(removedGroup IsNot Nothing AndAlso Not Groups.Contains(removedGroup), removedGroup, Nothing))
            Await Task.CompletedTask
            Return item
        End Function

        Public Sub RemoveItem(item As AutoPlayerItem)
            If item Is Nothing OrElse Not Items.Contains(item) Then Exit Sub
            Items.Remove(item)
            Dim group = TakeFromGroup(item)
            If group Is Nothing Then
                Finish(New List(Of AutoPlayerItemGroup), Nothing)
            ElseIf Groups.Contains(group) Then
                Finish(New List(Of AutoPlayerItemGroup) From {group}, Nothing)
            Else
                Finish(New List(Of AutoPlayerItemGroup), group)
            End If
        End Sub

        Public Sub Clear()
            Dim old = Groups.ToList
            Items.Clear()
            Groups.Clear()
            Save()
            For Each g In old
                _Context.NotifyCallbacks(Sub(cb) cb.ItemGroupRemoved(g))
            Next
        End Sub

        ''' <summary>
        ''' Removes the groups that start on a day (display index 0 to 6) with their items.
        ''' </summary>
        Public Sub ClearItemsFromDay(day As Integer)
            Dim old = Groups.Where(Function(g) g.StartTime.Days = day).ToList
            For Each g In old
                For Each it In g.Items
                    Items.Remove(it)
                Next
                Groups.Remove(g)
            Next
            Save()
            For Each g In old
                _Context.NotifyCallbacks(Sub(cb) cb.ItemGroupRemoved(g))
            Next
        End Sub

        Private Function TakeFromGroup(item As AutoPlayerItem) As AutoPlayerItemGroup
            Dim group = item.ItemGroup
            If group Is Nothing Then Return Nothing
            group.Items.Remove(item)
            For i = 0 To group.Items.Count - 1
                group.Items(i).StartTime.IndexInGroup = i
            Next
            If group.Items.Count = 0 Then
                Groups.Remove(group)
            ElseIf group.Items(0).StartTime.Type <> AutoPlayerItemTime.ItemStartType.Fixed Then
                group.Items(0).StartTime.Type = AutoPlayerItemTime.ItemStartType.Fixed
            End If
            item.ItemGroup = Nothing
            Return group
        End Function

        Private Function PlaceItem(item As AutoPlayerItem, destination As AutoPlayerItemGroup, index As Integer, startTime As TimeSpan) As List(Of AutoPlayerItemGroup)
            If destination Is Nothing OrElse Not Groups.Contains(destination) Then
                destination = New AutoPlayerItemGroup(_Context) With {.StartTime = TimeSpan.FromSeconds(CInt(startTime.TotalSeconds) Mod SecondsInWeek)}
                Groups.Add(destination)
                index = 0
            End If
            index = Math.Max(0, Math.Min(index, destination.Items.Count))
            destination.Items.Insert(index, item)
            item.ItemGroup = destination
            For i = 0 To destination.Items.Count - 1
                destination.Items(i).StartTime.IndexInGroup = i
            Next
            Return New List(Of AutoPlayerItemGroup) From {destination}
        End Function

        Private Sub Finish(changed As List(Of AutoPlayerItemGroup), removed As AutoPlayerItemGroup)
            UpdateStartTimesAndIndexes()
            CheckForCollisions()
            Save()
            If removed IsNot Nothing Then _Context.NotifyCallbacks(Sub(cb) cb.ItemGroupRemoved(removed))
            For Each g In changed
                Dim group = g
                _Context.NotifyCallbacks(Sub(cb) cb.ItemGroupChanged(group))
            Next
        End Sub

        Private Sub Save()
            If Not String.IsNullOrWhiteSpace(_Context.Settings?.CurrentFilename) Then _Context.Settings.Write(_Context)
        End Sub

#End Region

#Region "Pad lists"

        ''' <summary>
        ''' Re-reads every scheduled item of a pad file after it was edited.
        ''' </summary>
        Public Async Function UpdateItemsFromPadAsync(padFilename As String) As Task
            Dim changed As New List(Of AutoPlayerItemGroup)
            For Each item In Items.Where(Function(i) i.Type = AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist AndAlso String.Equals(i.PadFilename, padFilename, StringComparison.OrdinalIgnoreCase)).ToList
                Await ReadPadAsync(item)
                If item.ItemGroup IsNot Nothing AndAlso Not changed.Contains(item.ItemGroup) Then changed.Add(item.ItemGroup)
            Next
            If changed.Count = 0 Then Exit Function
            UpdateStartTimesAndIndexes()
            CheckForCollisions()
            For Each g In changed
                Dim group = g
                _Context.NotifyCallbacks(Sub(cb) cb.ItemGroupChanged(group))
            Next
        End Function

        Public Async Function OnPlaylistFileChangedAsync(fullPath As String) As Task
            Await UpdateItemsFromPadAsync(fullPath)
        End Function

        Public Sub OnPlaylistFileCreated()
            _Context.NotifyCallbacks(Sub(cb) cb.PlaylistCreated())
        End Sub

        ''' <summary>
        ''' Items of a deleted pad file stay in the schedule, marked as no longer there.
        ''' </summary>
        Public Sub OnPlaylistFileDeleted(fullPath As String)
            For Each item In Items.Where(Function(i) i.Type = AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist AndAlso String.Equals(i.PadFilename, fullPath, StringComparison.OrdinalIgnoreCase))
                item.Exists = False
            Next
            _Context.NotifyCallbacks(Sub(cb) cb.PlaylistDeleted())
        End Sub

        ''' <summary>
        ''' The names are relative to the auto-player folder; items of the old file follow it to the new one.
        ''' </summary>
        Public Async Function OnPlaylistFileRenamedAsync(oldName As String, newName As String) As Task
            Dim folder = _Context.MyriadDatabase?.FileLocations?.AutoPlayer
            If Not String.IsNullOrWhiteSpace(folder) Then
                Dim oldPath = Path.Combine(folder, oldName)
                Dim newPath = Path.Combine(folder, newName)
                Dim renamed = Items.Where(Function(i) i.Type = AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist AndAlso String.Equals(i.PadFilename, oldPath, StringComparison.OrdinalIgnoreCase)).ToList
                For Each item In renamed
                    item.PadFilename = newPath
                Next
                If renamed.Count > 0 Then
                    Save()
                    Await UpdateItemsFromPadAsync(newPath)
                End If
            End If
            _Context.NotifyCallbacks(Sub(cb) cb.PlaylistRenamed())
        End Function

#End Region

    End Class

End Namespace
