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

End Class
