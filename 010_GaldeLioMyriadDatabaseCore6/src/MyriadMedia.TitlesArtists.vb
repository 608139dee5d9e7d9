' The library's shared title and artist names: the id of a title or artist, added when new.
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class MyriadMedia

    ''' <summary>
    ''' The id of the title (trimmed, at most 250 characters), added when no item has it yet;
    ''' 0 for a blank title or a failure.
    ''' </summary>
    Public Async Function ReadOrInsertItemTitleAsync(itemTitle As String, silentMode As Boolean) As Task(Of Integer)
        If String.IsNullOrWhiteSpace(itemTitle) Then Return 0
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("SELECT TOP 1 ItemTitleId FROM [ItemTitles] WHERE ItemTitle=@ItemTitle; IF @@ROWCOUNT=0 BEGIN INSERT INTO [ItemTitles] (ItemTitle) VALUES (@ItemTitle) SELECT CAST(SCOPE_IDENTITY() AS int) END", connection)
                    command.Parameters.Add("@ItemTitle", SqlDbType.NVarChar).Value = ModGeneral.StringLeft(itemTitle, 250).Trim
                    Dim id As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250)
                    Return If(id Is Nothing OrElse id Is DBNull.Value, 0, CInt(id))
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.AddingNewTitle0ToDatabaseText, itemTitle), ex, silentMode, False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The id of the artist (trimmed, at most 250 characters), added when new; 0 for a blank
    ''' name, and a failed result for a failure.
    ''' </summary>
    Public Async Function ReadOrInsertArtistNameAsync(artistName As String) As Task(Of IntegerResult)
        If String.IsNullOrWhiteSpace(artistName) Then Return New IntegerResult(0)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("SELECT TOP 1 ArtistId FROM [Artists] WHERE ArtistName=@ArtistName; IF @@ROWCOUNT=0 BEGIN INSERT INTO [Artists] (ArtistName) VALUES (@ArtistName) SELECT CAST(SCOPE_IDENTITY() AS int) END", connection)
                    command.Parameters.Add("@ArtistName", SqlDbType.NVarChar).Value = ModGeneral.StringLeft(artistName, 250).Trim
                    Dim id As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250)
                    Return New IntegerResult(If(id Is Nothing OrElse id Is DBNull.Value, 0, CInt(id)))
                End Using
            End Using
        Catch ex As Exception
            Return New IntegerResult(0, ex) With {.FailMessage = ___BRDebug.ReportError(artistName, ex, True, False)}
        End Try
    End Function

    ''' <summary>
    ''' The artist groups ([ArtistGroups]), without those marked deleted unless asked for, each with
    ''' its artists ([ArtistGroupArtists] joined to [Artists]) when readMembers is set.
    ''' </summary>
    Public Async Function ReadAllArtistGroupsAsync(includeDeleted As Boolean, readMembers As Boolean) As Task(Of ObjectResult(Of List(Of ArtistGroupInfo)))
        Try
            Dim groups As New Dictionary(Of Integer, ArtistGroupInfo)
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("SELECT ArtistGroupId,ArtistGroupName,Guid,LastModifiedDateUtc,ItemStatus FROM [ArtistGroups] WHERE @includeDeleted=1 OR (ItemStatus & @deleted)=0 ORDER BY ArtistGroupName", connection)
                    command.Parameters.Add("@includeDeleted", SqlDbType.Bit).Value = includeDeleted
                    command.Parameters.Add("@deleted", SqlDbType.Int).Value = CInt(ItemStatusFlags.Deleted)
                    Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(command)
                        Do While Await reader.ReadAsync()
                            Dim group As New ArtistGroupInfo(DatabaseMethods.SafeItem(reader, "ArtistGroupId", 0), DatabaseMethods.SafeItem(reader, "ArtistGroupName", "")) With {
                                .Guid = DatabaseMethods.SafeItem(reader, "Guid", Guid.Empty),
                                .LastModifiedDateTimeUtc = Date.SpecifyKind(DatabaseMethods.SafeItem(reader, "LastModifiedDateUtc", Date.MinValue), DateTimeKind.Utc),
                                .ItemStatus = CType(DatabaseMethods.SafeItem(reader, "ItemStatus", 0), ItemStatusFlags),
                                .Artists = New List(Of ArtistInfo)}
                            groups(group.ArtistGroupId) = group
                        Loop
                    End Using
                End Using
                If readMembers AndAlso groups.Count > 0 Then
                    Using command As New SqlCommand("SELECT [ArtistGroupArtists].ArtistGroupId,[Artists].ArtistId,[Artists].ArtistName FROM [ArtistGroupArtists] INNER JOIN [Artists] ON [Artists].ArtistId=[ArtistGroupArtists].ArtistId", connection)
                        Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(command)
                            Do While Await reader.ReadAsync()
                                Dim group As ArtistGroupInfo = Nothing
                                If groups.TryGetValue(DatabaseMethods.SafeItem(reader, "ArtistGroupId", 0), group) Then
                                    group.Artists.Add(New ArtistInfo(DatabaseMethods.SafeItem(reader, "ArtistId", 0), DatabaseMethods.SafeItem(reader, "ArtistName", "")))
                                End If
                            Loop
                        End Using
                    End Using
                End If
            End Using
            Return New ObjectResult(Of List(Of ArtistGroupInfo))(groups.Values.ToList)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of ArtistGroupInfo))(ex) With {.FailMessage = ___BRDebug.ReportError("reading artist groups", ex, True, False)}
        End Try
    End Function

    ''' <summary>
    ''' The artists ([Artists]): all of them, or those in use by media items or by artist groups, or
    ''' those no media item uses.
    ''' </summary>
    Public Async Function ReadAllArtistsAsync(isInUse As MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ArtistInfo)))
        Dim sql As String = "SELECT ArtistId,ArtistName,Verified FROM [Artists]"
        Select Case isInUse
            Case MediaFieldInUseEnum.InUse, MediaFieldInUseEnum.InUseInSongs
                sql &= " WHERE EXISTS (SELECT 1 FROM [MediaArtists] WHERE [MediaArtists].ArtistId=[Artists].ArtistId)"
            Case MediaFieldInUseEnum.InUseInGroup
                sql &= " WHERE EXISTS (SELECT 1 FROM [ArtistGroupArtists] WHERE [ArtistGroupArtists].ArtistId=[Artists].ArtistId)"
            Case MediaFieldInUseEnum.NotInUse
                sql &= " WHERE NOT EXISTS (SELECT 1 FROM [MediaArtists] WHERE [MediaArtists].ArtistId=[Artists].ArtistId)"
        End Select
        Try
            Dim artists As New List(Of ArtistInfo)
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand(sql & " ORDER BY ArtistName", connection)
                    Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(command)
                        Do While Await reader.ReadAsync()
                            artists.Add(New ArtistInfo(DatabaseMethods.SafeItem(reader, "ArtistId", 0), DatabaseMethods.SafeItem(reader, "ArtistName", ""),
                                                       DatabaseMethods.SafeItem(Of Integer?)(reader, "Verified")))
                        Loop
                    End Using
                End Using
            End Using
            Return New ObjectResult(Of List(Of ArtistInfo))(artists)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of ArtistInfo))(ex) With {.FailMessage = ___BRDebug.ReportError("reading artists", ex, True, False)}
        End Try
    End Function

    ''' <summary>
    ''' Writes an artist group and its artists: as new when its id is 0 and no group has its Guid,
    ''' else over that group. A replicated copy (ReplicationUpdate) or InhibitAutoUpdateLastModified
    ''' keeps the group's own last-modified time. Returns the group's id, 0 on failure.
    ''' </summary>
    Public Async Function WriteArtistGroupAsync(info As ArtistGroupInfo, flags As WriteArtistGroupFlags) As Task(Of IntegerResult)
        If info Is Nothing Then Return New IntegerResult(0)
        Dim keepLastModified As Boolean = (flags And (WriteArtistGroupFlags.ReplicationUpdate Or WriteArtistGroupFlags.InhibitAutoUpdateLastModified)) <> 0
        If info.Guid = Guid.Empty Then info.Guid = Guid.NewGuid
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim groupId As Integer
                Using command As New SqlCommand("IF @ArtistGroupId=0 SELECT @ArtistGroupId=ArtistGroupId FROM [ArtistGroups] WHERE Guid=@Guid; " &
                                                "IF @ArtistGroupId=0 BEGIN INSERT INTO [ArtistGroups] (ArtistGroupName,Guid,LastModifiedDateUtc,ItemStatus) VALUES (@ArtistGroupName,@Guid,@LastModifiedDateUtc,@ItemStatus) SET @ArtistGroupId=CAST(SCOPE_IDENTITY() AS int) END " &
                                                "ELSE UPDATE [ArtistGroups] SET ArtistGroupName=@ArtistGroupName,Guid=@Guid,LastModifiedDateUtc=@LastModifiedDateUtc,ItemStatus=@ItemStatus WHERE ArtistGroupId=@ArtistGroupId; " &
                                                "DELETE FROM [ArtistGroupArtists] WHERE ArtistGroupId=@ArtistGroupId; SELECT @ArtistGroupId", connection)
                    command.Parameters.Add("@ArtistGroupId", SqlDbType.Int).Value = info.ArtistGroupId
                    command.Parameters.Add("@ArtistGroupName", SqlDbType.NVarChar).Value = If(info.ArtistGroupName, "")
                    command.Parameters.Add("@Guid", SqlDbType.UniqueIdentifier).Value = info.Guid
                    command.Parameters.Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = If(keepLastModified AndAlso info.LastModifiedDateTimeUtc > Date.MinValue, info.LastModifiedDateTimeUtc, Date.UtcNow)
                    command.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = CInt(info.ItemStatus)
                    groupId = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250))
                End Using
                For Each artist In If(info.Artists, New List(Of ArtistInfo)).Where(Function(a) a.ArtistId > 0).Select(Function(a) a.ArtistId).Distinct
                    Using command As New SqlCommand("INSERT INTO [ArtistGroupArtists] (ArtistGroupId,ArtistId) VALUES (@ArtistGroupId,@ArtistId)", connection)
                        command.Parameters.Add("@ArtistGroupId", SqlDbType.Int).Value = groupId
                        command.Parameters.Add("@ArtistId", SqlDbType.Int).Value = artist
                        Await command.ExecuteNonQueryAsync()
                    End Using
                Next
                Return New IntegerResult(groupId)
            End Using
        Catch ex As Exception
            Return New IntegerResult(0, ex) With {.FailMessage = ___BRDebug.ReportError($"writing artist group {info.ArtistGroupName}", ex, True, False)}
        End Try
    End Function

    ''' <summary>
    ''' When the item's audio file in the media store was last written, and its size.
    ''' </summary>
    Public Function ReadMediaItemFileInfo(mediaId As Integer) As ReadMediaItemFileInfoResult
        Try
            Dim audioFile As String = ReadItemLocation(mediaId, DataLocations.LocationTypeEnum.Network, True)
            If audioFile = "" Then Return New ReadMediaItemFileInfoResult($"Media item {mediaId} has no audio file", Nothing)
            Dim info As New IO.FileInfo(audioFile)
            Return New ReadMediaItemFileInfoResult(info.LastWriteTimeUtc, info.Length)
        Catch ex As Exception
            Return New ReadMediaItemFileInfoResult(___BRDebug.ReportError($"reading the file of media item {mediaId}", ex, True, False), ex)
        End Try
    End Function

    ''' <summary>
    ''' The item titles ([ItemTitles]): all of them, those media items use, or those none uses.
    ''' </summary>
    Public Async Function ReadAllItemTitlesAsync(isInUse As MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ItemTitleInfo)))
        Dim sql As String = "SELECT ItemTitleId,ItemTitle FROM [ItemTitles]"
        Select Case isInUse
            Case MediaFieldInUseEnum.InUse, MediaFieldInUseEnum.InUseInSongs, MediaFieldInUseEnum.InUseInGroup
                sql &= " WHERE EXISTS (SELECT 1 FROM [Media] WHERE [Media].ItemTitleId=[ItemTitles].ItemTitleId)"
            Case MediaFieldInUseEnum.NotInUse
                sql &= " WHERE NOT EXISTS (SELECT 1 FROM [Media] WHERE [Media].ItemTitleId=[ItemTitles].ItemTitleId)"
        End Select
        Try
            Dim titles As New List(Of ItemTitleInfo)
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand(sql & " ORDER BY ItemTitle", connection)
                    Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(command)
                        Do While Await reader.ReadAsync()
                            titles.Add(New ItemTitleInfo(DatabaseMethods.SafeItem(reader, "ItemTitleId", 0), DatabaseMethods.SafeItem(reader, "ItemTitle", "")))
                        Loop
                    End Using
                End Using
            End Using
            Return New ObjectResult(Of List(Of ItemTitleInfo))(titles)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of ItemTitleInfo))(ex) With {.FailMessage = ___BRDebug.ReportError("reading item titles", ex, True, False)}
        End Try
    End Function

    ''' <summary>
    ''' Gives a title a new text; every item with that title shows it.
    ''' </summary>
    Public Function RenameItemTitleAsync(info As ItemTitleInfo) As Task(Of BooleanResult)
        Return ExecuteTitleArtistCommandAsync("UPDATE [ItemTitles] SET ItemTitle=@Name WHERE ItemTitleId=@Id", info.ItemTitleId, ModGeneral.StringLeft(If(info.ItemTitle, ""), 250).Trim, $"renaming item title {info.ItemTitle}")
    End Function

    ''' <summary>
    ''' Gives an artist a new name; every item by that artist shows it.
    ''' </summary>
    Public Function RenameArtistAsync(info As ArtistInfo) As Task(Of BooleanResult)
        Return ExecuteTitleArtistCommandAsync("UPDATE [Artists] SET ArtistName=@Name WHERE ArtistId=@Id", info.ArtistId, ModGeneral.StringLeft(If(info.ArtistName, ""), 250).Trim, $"renaming artist {info.ArtistName}")
    End Function

    ''' <summary>
    ''' Removes an artist, its links to media items and its places in artist groups.
    ''' </summary>
    Public Function DeleteArtistAsync(artistId As Integer, artistName As String) As Task(Of BooleanResult)
        Return ExecuteTitleArtistCommandAsync("DELETE FROM [MediaArtists] WHERE ArtistId=@Id; DELETE FROM [ArtistGroupArtists] WHERE ArtistId=@Id; DELETE FROM [Artists] WHERE ArtistId=@Id", artistId, Nothing, $"deleting artist {artistName}")
    End Function

    ''' <summary>
    ''' Removes an artist group and its list of artists.
    ''' </summary>
    Public Function DeleteArtistGroupAsync(artistGroupId As Integer) As Task(Of BooleanResult)
        Return ExecuteTitleArtistCommandAsync("DELETE FROM [ArtistGroupArtists] WHERE ArtistGroupId=@Id; DELETE FROM [ArtistGroups] WHERE ArtistGroupId=@Id", artistGroupId, Nothing, $"deleting artist group {artistGroupId}")
    End Function

    ''' <summary>
    ''' Adds an artist to a group (once), and marks the group modified unless the flags keep its time.
    ''' </summary>
    Public Function AddArtistToArtistGroupAsync(artistGroupId As Integer, artistId As Integer, flags As WriteArtistGroupFlags) As Task(Of BooleanResult)
        Return ExecuteArtistGroupMemberCommandAsync("IF NOT EXISTS (SELECT 1 FROM [ArtistGroupArtists] WHERE ArtistGroupId=@GroupId AND ArtistId=@ArtistId) INSERT INTO [ArtistGroupArtists] (ArtistGroupId,ArtistId) VALUES (@GroupId,@ArtistId)",
                                                    artistGroupId, artistId, flags)
    End Function

    ''' <summary>
    ''' Takes an artist out of a group, and marks the group modified unless the flags keep its time.
    ''' </summary>
    Public Function RemoveArtistFromArtistGroupAsync(artistGroupId As Integer, artistId As Integer, flags As WriteArtistGroupFlags) As Task(Of BooleanResult)
        Return ExecuteArtistGroupMemberCommandAsync("DELETE FROM [ArtistGroupArtists] WHERE ArtistGroupId=@GroupId AND ArtistId=@ArtistId", artistGroupId, artistId, flags)
    End Function

    ''' <summary>
    ''' Deletes every artist that no media item and no artist group uses; returns how many.
    ''' </summary>
    Public Async Function DeleteAllUnusedArtistsAsync() As Task(Of IntegerResult)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("DELETE FROM [Artists] WHERE NOT EXISTS (SELECT 1 FROM [MediaArtists] WHERE [MediaArtists].ArtistId=[Artists].ArtistId) AND NOT EXISTS (SELECT 1 FROM [ArtistGroupArtists] WHERE [ArtistGroupArtists].ArtistId=[Artists].ArtistId)", connection)
                    Return New IntegerResult(Await command.ExecuteNonQueryAsync())
                End Using
            End Using
        Catch ex As Exception
            Return New IntegerResult(0, ex) With {.FailMessage = ___BRDebug.ReportError("deleting the unused artists", ex, True, False)}
        End Try
    End Function

    ''' <summary>
    ''' Moves the items and group places of each artist onto the destination artist, then deletes
    ''' the others; returns how many artists were merged.
    ''' </summary>
    Public Async Function MergeArtistsAsync(artists As List(Of ArtistInfo), destinationArtist As ArtistInfo) As Task(Of IntegerResult)
        Dim merged As Integer = 0
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                For Each artist In artists.Where(Function(a) a.ArtistId <> destinationArtist.ArtistId)
                    Using command As New SqlCommand("UPDATE [MediaArtists] SET ArtistId=@DestId WHERE ArtistId=@Id AND NOT EXISTS (SELECT 1 FROM [MediaArtists] m WHERE m.MediaId=[MediaArtists].MediaId AND m.ArtistId=@DestId); " &
                                                    "DELETE FROM [MediaArtists] WHERE ArtistId=@Id; " &
                                                    "UPDATE [ArtistGroupArtists] SET ArtistId=@DestId WHERE ArtistId=@Id AND NOT EXISTS (SELECT 1 FROM [ArtistGroupArtists] g WHERE g.ArtistGroupId=[ArtistGroupArtists].ArtistGroupId AND g.ArtistId=@DestId); " &
                                                    "DELETE FROM [ArtistGroupArtists] WHERE ArtistId=@Id; DELETE FROM [Artists] WHERE ArtistId=@Id", connection)
                        command.Parameters.Add("@Id", SqlDbType.Int).Value = artist.ArtistId
                        command.Parameters.Add("@DestId", SqlDbType.Int).Value = destinationArtist.ArtistId
                        Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                    End Using
                    merged += 1
                Next
            End Using
            Return New IntegerResult(merged)
        Catch ex As Exception
            Return New IntegerResult(merged, ex) With {.FailMessage = ___BRDebug.ReportError($"merging artists into {destinationArtist.ArtistName}", ex, True, False)}
        End Try
    End Function

    Private Async Function ExecuteTitleArtistCommandAsync(sql As String, id As Integer, name As String, action As String) As Task(Of BooleanResult)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand(sql, connection)
                    command.Parameters.Add("@Id", SqlDbType.Int).Value = id
                    If name IsNot Nothing Then command.Parameters.Add("@Name", SqlDbType.NVarChar).Value = name
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                End Using
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError(action, ex, True, False)}
        End Try
    End Function

    Private Async Function ExecuteArtistGroupMemberCommandAsync(sql As String, artistGroupId As Integer, artistId As Integer, flags As WriteArtistGroupFlags) As Task(Of BooleanResult)
        Dim keepLastModified As Boolean = (flags And (WriteArtistGroupFlags.ReplicationUpdate Or WriteArtistGroupFlags.InhibitAutoUpdateLastModified)) <> 0
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand(sql & If(keepLastModified, "", "; UPDATE [ArtistGroups] SET LastModifiedDateUtc=@Now WHERE ArtistGroupId=@GroupId"), connection)
                    command.Parameters.Add("@GroupId", SqlDbType.Int).Value = artistGroupId
                    command.Parameters.Add("@ArtistId", SqlDbType.Int).Value = artistId
                    command.Parameters.Add("@Now", SqlDbType.DateTime).Value = Date.UtcNow
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                End Using
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError($"changing the artists of artist group {artistGroupId}", ex, True, False)}
        End Try
    End Function

End Class
