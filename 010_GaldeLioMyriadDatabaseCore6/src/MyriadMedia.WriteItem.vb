Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6

Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Core.Menus.UI
Imports System.Data.SqlClient
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule.UI

Partial Public Class MyriadMedia
    Implements IMedia, System.ComponentModel.INotifyPropertyChanged

#Region "Item Write"


    ''' <summary>
    ''' Writes a MediaItem to the Database
    ''' </summary>
    ''' <param name="mediaItem">The MediaItem to Write</param>
    ''' <param name="additionalInfo">A bit mask indicating extra data outside of the mediaitem class to write</param>
    ''' <param name="flags">Additional write options<seealso cref="WriteMediaItemFlags"/></param>
    ''' <returns>True if successfull other wise returns false if an error was encountered</returns>
    Public Function WriteItem(mediaItem As GaldeLio.MyriadMediaEngineCore6.MediaItem, Optional additionalInfo As GaldeLio.MyriadCore6.MediaItemAdditionalInfoEnum = GaldeLio.MyriadCore6.MediaItemAdditionalInfoEnum.None, Optional flags As WriteMediaItemFlags = WriteMediaItemFlags.WriteMetadataToFile) As Boolean
        ' DebugId labels the EnterMethod trace and is built before the null check, so a Nothing
        ' item still gets a label. Every return path below calls ExitMethod first, which keeps the
        ' Enter/Exit trace pairs balanced.
        Dim DebugId = If(mediaItem Is Nothing, "<No MediaItem>", mediaItem.ToString)
        EnterMethod(DebugId)

        ' A missing item, or an id that IsMediaIdValid rejects, ends the call with False before
        ' any event, cache or database work happens.
        If (mediaItem Is Nothing) OrElse Not IsMediaIdValid(mediaItem.MediaId) Then
            ExitMethod("No mediaItem Or ID Not valid")
            Return False
        End If

        'Create New Event Args and raise the event
        Dim newEventArgs As MyriadMediaPreviewActionEventArgs = New MyriadMediaPreviewActionEventArgs(MyriadMediaEventArgsBase.ActionFlags.WriteMediaItem) With
            {.MediaId = mediaItem.MediaId,
             .ParamObject = mediaItem}
        ' Subscribers receive the item as ParamObject and may set Cancel. VB event handlers run
        ' synchronously, so Cancel can be read as soon as RaiseEvent returns. The same args object
        ' is later wrapped in the ActionEvent raised after commit.
        RaiseEvent PreviewActionEvent(Me, newEventArgs)

        ' A cancelled write returns True, not False, so callers see success even though nothing
        ' was stored. The only trace is a history entry with the cancelled text, and that entry is
        ' skipped when InhibitWriteHistory is set.
        If newEventArgs.Cancel Then

            If (flags And WriteMediaItemFlags.InhibitWriteHistory) = 0 Then
                LogActionToHistory(
                   SecurityLogging.MediaWallEventIdsEnum.Written,
                   mediaItem.MediaId,
                   "",
                   My.Resources.GeneralResources.CancelledText,
                   0)
            End If

            ExitMethod("Cancelled")
            Return True

        End If

        ' SilentMode is passed to ReportError on most failure paths and also to
        ' WriteItemSchedulingInternal, ReadLastDeckPosition and WriteToFile. One flag therefore
        ' controls how errors are surfaced across the whole write.
        Dim SilentMode As Boolean = (flags And WriteMediaItemFlags.SilentMode) <> 0
        Dim NoItemsMode As Boolean = False

        Dim vMediaItem = mediaItem
        ' An empty Guid is replaced with a new one here. The Guid column itself is only written
        ' when additionalInfo equals &HFFFF.
        If vMediaItem.Guid.Equals(System.Guid.Empty) Then vMediaItem.Guid = Guid.NewGuid()

        ' When GetFirstAttribute returns 0 for the arguments 0 and TitularGenre, and an ingest
        ' category name is set, that name is looked up as a TitularGenre attribute for the item's
        ' type. VB's > "" comparison treats Nothing as empty, so a Nothing name skips this step.
        If _
           vMediaItem.GetFirstAttribute(0, AttributeTypeInfo.AttributesTypeEnum.TitularGenre) = 0 And
           vMediaItem.IngestCategoryName > "" Then

            Dim vAttributeInfo As StationAttribute = _MyriadDatabase.FindAttributeByDescription(vMediaItem.IngestCategoryName, 0, vMediaItem.ItemType, AttributeTypeInfo.AttributesTypeEnum.TitularGenre, True)

            If Not vAttributeInfo Is Nothing Then
                ' The argument order (station, type, index, number) matches the derived packets
                ' built further down, so this adds a station-0 TitularGenre attribute at index 1
                ' carrying the found attribute number. It is stored only when the Attributes bit
                ' is set in additionalInfo.
                Dim vItemAttribute As New ItemAttribute(0, AttributeTypeInfo.AttributesTypeEnum.TitularGenre, 1, vAttributeInfo.AttributeNumber)

                vMediaItem.ItemAttributes.Add(vItemAttribute)

            End If

        End If

        ' With the NewItemsAutoSetExtRef setting on, a blank or whitespace-only reference is
        ' replaced by GetSuggestedUniqueExternalReference. This happens before the trim below, so
        ' the suggestion is trimmed as well.
        If _MyriadDatabase.DatabaseSettings.Media.NewItemsAutoSetExtRef AndAlso String.IsNullOrWhiteSpace(vMediaItem.ExternalReference) Then
            vMediaItem.ExternalReference = _MyriadDatabase.Media.GetSuggestedUniqueExternalReference(mediaItem)
        End If

        ' Both references are trimmed so stored values carry no outer spaces. The > "" test also
        ' keeps Nothing away from Trim, which would throw on it.
        If vMediaItem.ExternalReference > "" Then

            vMediaItem.ExternalReference = vMediaItem.ExternalReference.Trim()

        End If

        If (vMediaItem.SourceReference > "") Then vMediaItem.SourceReference = vMediaItem.SourceReference.Trim()

        ' The cache is updated here, ahead of the transaction, and CacheCleanup runs straight
        ' after the add.
        Me.CacheAdd(mediaItem, -1)
        Me.CacheCleanup()

        'remedy unscrupulous operators that do not initialise the MediaItem.Revision
        vMediaItem.Revision += 1

        ' CreatedDateTime is filled in only when it is absent, so re-saving keeps the original
        ' creation time. The value is local DateTime.Now.
        If Not vMediaItem.CreatedDateTime.HasValue Then
            vMediaItem.CreatedDateTime = DateTime.Now
        End If

        ' LastModifiedDateTime is set whenever InhibitAutoUpdateLastModified is clear. With the
        ' flag set, a missing value is still filled in, so this step never leaves it empty. The
        ' same flag also skips WriteMediaItemChanged before commit.
        If Not vMediaItem.LastModifiedDateTime.HasValue OrElse (flags And WriteMediaItemFlags.InhibitAutoUpdateLastModified) = 0 Then
            vMediaItem.LastModifiedDateTime = DateTime.Now
        End If

        'No errors creating, setting, etc the media items so add them to the database
        Try

            ' Each SqlCommand created below uses this connection and is enlisted in
            ' vSqlTransaction, and only reaching Commit makes the changes permanent. Early returns
            ' call Rollback. If an exception escapes to the outer Catch, leaving the Using blocks
            ' without Commit disposes the transaction, and SQL Server rolls it back.
            Using SqlConnection As System.Data.SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Using vSqlTransaction As System.Data.SqlClient.SqlTransaction = SqlConnection.BeginTransaction

                    ' The title is trimmed before the lookup, so ' News ' and 'News' resolve to
                    ' the same ItemTitles row.
                    If Not String.IsNullOrWhiteSpace(vMediaItem.ItemTitle) Then
                        vMediaItem.ItemTitle = vMediaItem.ItemTitle.Trim()
                    End If


                    'Does a title exists in the database?      UDPATE 23_03_16
                    If vMediaItem.ItemTitle > "" Then

                        ' The lookup uses WHERE ItemTitle=@ItemTitle, so whether a title that
                        ' differs only in letter case matches depends on the column's collation.
                        ' Under a case-insensitive collation it does match, and the check below
                        ' then rewrites the stored text to the item's casing; for example, stored
                        ' 'the news' becomes 'The News'.
                        Append($"Trying To update ItemTitle '{vMediaItem.ItemTitle}'", DebugMode.Info, DebugIndent.None)

                        Using vSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT ItemTitleId,ItemTitle FROM [ItemTitles] WHERE ItemTitle=@ItemTitle", SqlConnection, vSqlTransaction)
                            vSqlCommand.Parameters.Add("@ItemTitle", SqlDbType.NVarChar).Value = vMediaItem.ItemTitle
                            Try

                                ' The reader is not wrapped in Using; it is closed explicitly in
                                ' both branches before another command runs. This matters because
                                ' a connection without multiple active result sets allows only one
                                ' open reader at a time.
                                Dim vSqlReader As SqlDataReader = Common6.DatabaseMethods.ExecuteReaderRetry(vSqlCommand, 5, 250)

                                'If we have a record
                                If vSqlReader.Read Then

                                    Dim DatabaseTitle = DatabaseMethods.SafeItem(vSqlReader, "ItemTitle", "")
                                    vMediaItem.ItemTitleId = DatabaseMethods.SafeItem(vSqlReader, "ItemTitleId", 0)

                                    ' Closing the reader here, before the UPDATE, is required;
                                    ' with it still open, the UPDATE on the same connection would
                                    ' throw.
                                    vSqlReader.Close()

                                    ' The rewrite runs only when the id is above 0 and the stored
                                    ' text differs from the item's title. A failed rewrite is
                                    ' reported, and the write carries on with the id already
                                    ' found, so case correction is best effort.
                                    If vMediaItem.ItemTitleId > 0 And DatabaseTitle <> vMediaItem.ItemTitle Then

                                        'Update with the new title

                                        Append($"Case Correcting ItemTitleId: {vMediaItem.ItemTitleId}", DebugMode.Info, DebugIndent.None)

                                        Try
                                            Using _cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE ItemTitles SET ItemTitle=@ItemTitle WHERE ItemTitleID=@ItemTitleId", SqlConnection, vSqlTransaction)
                                                _cmd.Parameters.AddWithValue("@ItemTitle", vMediaItem.ItemTitle)
                                                _cmd.Parameters.AddWithValue("@ItemTitleId", vMediaItem.ItemTitleId)
                                                Common6.DatabaseMethods.ExecuteNonQueryRetry(_cmd, 5, 250)
                                            End Using
                                        Catch ex As Exception
                                            ReportError($"updating the Case for ItemTitleId {vMediaItem.ItemTitleId}", ex, True)
                                        End Try

                                    End If
                                Else

                                    vSqlReader.Close()

                                    ' The XElement only holds the multi-line SQL, and its Value
                                    ' returns the text. The batch inserts the title and returns
                                    ' SCOPE_IDENTITY cast to int, which is the id generated in
                                    ' this scope, in the same round trip.
                                    Dim _sqlString = New XElement("sql",
           "
                                             BEGIN
                                                INSERT INTO [ItemTitles] (ItemTitle)
                                                VALUES (@ItemTitle)
                                                SELECT CAST(SCOPE_IDENTITY() AS int)
                                            END
                                        ")

                                    Dim vSqlString = _sqlString.Value

                                    'Doesnt, so insert it and get itemTitleId
                                    Using vSqlCommand1 As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString, SqlConnection, vSqlTransaction)
                                        ' The stored title is cut to its first 250 characters with
                                        ' StringLeft, then trimmed again in case the cut leaves a
                                        ' trailing space.
                                        vSqlCommand1.Parameters.Add("@ItemTitle", SqlDbType.NVarChar).Value = ModGeneral.StringLeft(vMediaItem.ItemTitle, 250).Trim

                                        ' A returned 0 is treated as a failed insert. The error is
                                        ' reported, the transaction rolled back and False
                                        ' returned, so no Media row is written without a title id.
                                        Dim vItemTitleId As Integer = DatabaseMethods.ExecuteScalarRetry(vSqlCommand1, 5, 10)
                                        If vItemTitleId = 0 Then

                                            Append("failed To insert title somehow", DebugMode.Info, DebugIndent.None)

                                            ReportError(String.Format(My.Resources.DatabaseResources.AddingNewTitle0ToDatabaseText, vMediaItem.ItemTitle), Nothing, SilentMode)
                                            vSqlTransaction.Rollback()
                                            ExitMethod("Failed To add title")
                                            Return False

                                        End If

                                        vMediaItem.ItemTitleId = vItemTitleId


                                    End Using


                                End If
                            Catch ex As Exception
                                ' Any exception from the lookup or the insert ends the whole
                                ' write, and nothing written so far in this transaction survives
                                ' the rollback.
                                vSqlTransaction.Rollback()
                                ReportError(String.Format(My.Resources.DatabaseResources.CheckingCreatingTitle0InDatabaseText, vMediaItem.ItemTitle), ex, SilentMode, False)
                                ExitMethod("failed To check/create ItemTitle")
                                Return False
                            End Try
                        End Using
                    Else
                        ' An empty or Nothing title stores ItemTitleId 0, which detaches the item
                        ' from any title row it was linked to before.
                        vMediaItem.ItemTitleId = 0
                    End If


                    'Does a album exist in the database?      UPDATE 23_03_16
                    If vMediaItem.AlbumTitle > "" Then

                        ' Albums follow the same lookup, case-correct or insert sequence as
                        ' titles, yielding AlbumId. The Media row only receives that id when bit
                        ' 1024 of additionalInfo is set.
                        Append($"Trying To update Album '{vMediaItem.AlbumTitle}'", DebugMode.Info, DebugIndent.None)

                        Using vSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT AlbumId,AlbumTitle FROM [Albums] WHERE AlbumTitle = @AlbumTitle", SqlConnection, vSqlTransaction)
                            vSqlCommand.Parameters.Add("@AlbumTitle", SqlDbType.NVarChar).Value = vMediaItem.AlbumTitle
                            Try
                                ' As with titles, the reader is closed by hand in each branch
                                ' before the next command runs on this connection.
                                Dim vSqlReader As SqlDataReader = Common6.DatabaseMethods.ExecuteReaderRetry(vSqlCommand, 5, 250)

                                'If we have a record
                                If vSqlReader.Read Then

                                    Dim DatabaseAlbumTitle = DatabaseMethods.SafeItem(vSqlReader, "AlbumTitle", "")
                                    vMediaItem.AlbumId = DatabaseMethods.SafeItem(vSqlReader, "AlbumId", 0)

                                    vSqlReader.Close()

                                    ' A stored album text that differs is overwritten with the
                                    ' item's text. A failure here is reported but does not stop
                                    ' the write.
                                    If vMediaItem.AlbumId > 0 And DatabaseAlbumTitle <> vMediaItem.AlbumTitle Then

                                        Append($"Case Correcting AlbumId: {vMediaItem.AlbumId}", DebugMode.Info, DebugIndent.None)

                                        Try
                                            Using _cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE Albums SET AlbumTitle=@AlbumTitle WHERE AlbumID=@AlbumId", SqlConnection, vSqlTransaction)
                                                _cmd.Parameters.AddWithValue("@AlbumTitle", vMediaItem.AlbumTitle)
                                                _cmd.Parameters.AddWithValue("@AlbumId", vMediaItem.AlbumId)
                                                Common6.DatabaseMethods.ExecuteNonQueryRetry(_cmd, 5, 250)
                                            End Using
                                        Catch ex As Exception
                                            ReportError($"updating the Case for Album {vMediaItem.AlbumId}", ex, True)
                                        End Try

                                    End If

                                Else

                                    vSqlReader.Close()

                                    Dim _sqlString = New XElement("sql",
           "
                                                BEGIN 
                                                    INSERT INTO [Albums] (AlbumTitle)
                                                    VALUES (@AlbumTitle)
                                                    SELECT CAST(SCOPE_IDENTITY() AS int)
                                                END
                                            ")


                                    Dim vSqlString = _sqlString.Value

                                    'Doesnt, so insert it and get AlbumId
                                    Using vSqlCommand1 As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString, SqlConnection, vSqlTransaction)
                                        ' New album titles are cut to 250 characters and trimmed,
                                        ' the same as item titles.
                                        vSqlCommand1.Parameters.Add("@AlbumTitle", SqlDbType.NVarChar).Value = StringLeft(vMediaItem.AlbumTitle, 250).Trim

                                        ' A 0 id from the insert batch aborts the write with a
                                        ' rollback, leaving no partial title or album rows.
                                        Dim vAlbumId As Integer = DatabaseMethods.ExecuteScalarRetry(vSqlCommand1, 5, 10)

                                        If vAlbumId = 0 Then

                                            Append("failed To insert album somehow", DebugMode.Info, DebugIndent.None)

                                            ReportError(String.Format(My.Resources.DatabaseResources.AddingNewAlbum0ToDatabaseText, vMediaItem.AlbumTitle), Nothing, SilentMode)
                                            vSqlTransaction.Rollback()
                                            ExitMethod("Failed To add album")
                                            Return False
                                        End If
                                        vMediaItem.AlbumId = vAlbumId
                                    End Using

                                End If
                            Catch ex As Exception
                                ' A failure here also undoes the title work already done in this
                                ' transaction.
                                vSqlTransaction.Rollback()
                                ReportError(String.Format(My.Resources.DatabaseResources.CheckingCreatingForAlbum0InDatabaseText, vMediaItem.AlbumTitle), ex, SilentMode, False)
                                ExitMethod("failed To check/create AlbumTitle")
                                Return False
                            End Try
                        End Using
                    Else
                        ' With no album title, AlbumId is set to 0. It reaches the database only
                        ' when the AlbumId column is part of the statement.
                        vMediaItem.AlbumId = 0
                    End If

                    ' Artist resolution is skipped when the list is empty. The MediaArtists rows
                    ' are still cleared further down, so such an item ends with no artist links.
                    If vMediaItem.Artists.Count > 0 Then
                        '' ** Attempt to write/create Artists
                        Dim readArtistSqlCommand = New SqlCommand("SELECT ArtistId,ArtistName,Verified FROM [Artists] WHERE ArtistName=@ArtistName", SqlConnection, vSqlTransaction)
                        ' The lookup, update and insert commands are prepared once with
                        ' placeholder values. Only their parameter values change for each artist,
                        ' and they are disposed after the loop.
                        readArtistSqlCommand.Parameters.AddWithValue("@ArtistName", "")

                        Dim vSqlCommandUpdate = New SqlClient.SqlCommand("UPDATE Artists SET ArtistName=@ArtistName,Verified=@Verified WHERE ArtistID=@ArtistId", SqlConnection, vSqlTransaction)
                        vSqlCommandUpdate.Parameters.AddWithValue("@ArtistName", "")
                        vSqlCommandUpdate.Parameters.AddWithValue("@ArtistId", 0)
                        vSqlCommandUpdate.Parameters.AddWithValue("@Verified", DBNull.Value)

                        Dim _sqlString = New XElement("sql",
                            "
                                        BEGIN
                                            INSERT INTO [Artists] (ArtistName,Verified)
                                            VALUES (@ArtistName,@Verified)
                                            SELECT CAST(SCOPE_IDENTITY() AS int)
                                        END
                                    ")


                        Dim vInsertSqlString = _sqlString.Value

                        Dim vInsertSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(vInsertSqlString, SqlConnection, vSqlTransaction)
                        vInsertSqlCommand.Parameters.AddWithValue("@ArtistName", "")
                        ' @Verified is given an explicit Int type, so both DBNull and an integer
                        ' Verified value bind to the same parameter.
                        vInsertSqlCommand.Parameters.Add("@Verified", SqlDbType.Int).Value = DBNull.Value

                        Dim ArtistLen = vMediaItem.Artists.Count

                        ' The loop is 1-based and uses A - 1 as the list index, matching the
                        ' 1-based ArtistIndex written to MediaArtists later.
                        For A = 1 To ArtistLen

                            Dim vArtist = vMediaItem.Artists(A - 1)

                            ' Blank or whitespace names are skipped and keep whatever ArtistId
                            ' they already carry. Only non-zero ids are linked later.
                            If Not String.IsNullOrWhiteSpace(vArtist.ArtistName) Then

                                ' ** Does a artist exists in the database? Copes with the same artist in a different case
                                Append($"Trying To update Artist '{vArtist.ArtistName}'", DebugMode.Info, DebugIndent.None)

                                Try
                                    ' The name is trimmed for the lookup. As with titles, a name
                                    ' that differs only in case matches only under a
                                    ' case-insensitive collation.
                                    readArtistSqlCommand.Parameters("@ArtistName").Value = vArtist.ArtistName.Trim()

                                    Dim vSqlReader As SqlDataReader = Common6.DatabaseMethods.ExecuteReaderRetry(readArtistSqlCommand, 5, 250)
                                    Dim verifiedChanged As Boolean

                                    ' If we have a record
                                    If vSqlReader.Read Then

                                        Dim DbArtistName As String = DatabaseMethods.SafeItem(vSqlReader, "ArtistName", "")
                                        vArtist.ArtistId = DatabaseMethods.SafeItem(vSqlReader, "ArtistId", 0)
                                        verifiedChanged = False
                                        ' Verified is first read as a string with a Nothing
                                        ' default, and Nothing means no stored value. If a value
                                        ' is stored, a change is flagged when the item's Verified
                                        ' is Nothing or differs; if none is stored, any item value
                                        ' is a change. Examples: stored 1 with item Nothing is a
                                        ' change and the update writes NULL; stored NULL with item
                                        ' 1 is a change; 1 with 1, or NULL with Nothing, is not.
                                        If DatabaseMethods.SafeItem(vSqlReader, "Verified", CStr(Nothing)) IsNot Nothing Then

                                            Dim VerifiedNotSpecified = If(vArtist.Verified Is Nothing, True, (DatabaseMethods.SafeItem(Of Integer)(vSqlReader, "Verified", 0) <> vArtist.Verified))
                                            verifiedChanged = VerifiedNotSpecified
                                        Else
                                            verifiedChanged = (vArtist.Verified IsNot Nothing)
                                        End If


                                        ' The reader must be closed before the UPDATE reuses the
                                        ' connection.
                                        vSqlReader.Close()

                                        ' For a found id, an update happens when the stored name
                                        ' differs from the item's name or the Verified state
                                        ' changed. It writes the trimmed name and the item's
                                        ' Verified value, using DBNull for Nothing.
                                        If vArtist.ArtistId > 0 And (DbArtistName <> vArtist.ArtistName Or verifiedChanged) Then

                                            Append($"Case Correcting ArtistId: {vArtist.ArtistId} or marking as verified", DebugMode.Info, DebugIndent.None)

                                            Try
                                                vSqlCommandUpdate.Parameters("@ArtistId").Value = vArtist.ArtistId
                                                vSqlCommandUpdate.Parameters("@ArtistName").Value = vArtist.ArtistName.Trim()
                                                vSqlCommandUpdate.Parameters("@Verified").Value = If(vArtist.Verified Is Nothing, DBNull.Value, vArtist.Verified)

                                                Common6.DatabaseMethods.ExecuteNonQueryRetry(vSqlCommandUpdate, 5, 250)

                                            Catch ex As Exception
                                                ' A failed update is only reported; the artist keeps
                                                ' the id found above and the write continues.
                                                ReportError($"updating the Case for ArtistId {vArtist.ArtistId}", ex, True)
                                            End Try


                                        End If

                                    Else

                                        ' With no match, the reader is closed and the artist is
                                        ' inserted with its name cut to 250 characters and
                                        ' trimmed.
                                        vSqlReader.Close()

                                        ' ** Try writing the new Artist
                                        vInsertSqlCommand.Parameters("@ArtistName").Value = StringLeft(vArtist.ArtistName, 250).Trim
                                        vInsertSqlCommand.Parameters("@Verified").Value = If(vArtist.Verified Is Nothing, DBNull.Value, vArtist.Verified)

                                        ' The insert batch returns the new identity. A result of 0
                                        ' aborts the whole write.
                                        Dim vArtistId As Integer = DatabaseMethods.ExecuteScalarRetry(vInsertSqlCommand, 5, 10)

                                        If vArtistId = 0 Then

                                            Append("failed To insert artist somehow", DebugMode.Info, DebugIndent.None)

                                            ReportError(String.Format(My.Resources.DatabaseResources.AddingNewArtist0ToDatabaseText, vArtist.ArtistName), Nothing, SilentMode)
                                            vSqlTransaction.Rollback()
                                            ExitMethod("Failed To add artist")
                                            Return False
                                        End If

                                        ' The new id is set on the artist taken from
                                        ' vMediaItem.Artists. The MediaArtists loop later reads
                                        ' ArtistId from mediaItem.Artists at the same position.
                                        vArtist.ArtistId = vArtistId

                                    End If

                                Catch ex As Exception
                                    ' A lookup or insert exception rolls back the title, album and
                                    ' earlier artist work.
                                    vSqlTransaction.Rollback()
                                    ReportError(String.Format(My.Resources.DatabaseResources.CheckingCreatingArtist0InDatabaseText, vArtist.ArtistName), ex, SilentMode, False)
                                    ExitMethod("failed To check/create ArtistName")
                                    Return False
                                End Try

                            End If

                            vArtist = Nothing

                        Next

                        ' The reusable commands are disposed once the loop finishes normally.
                        readArtistSqlCommand.Dispose()
                        vSqlCommandUpdate.Dispose()
                        vInsertSqlCommand.Dispose()
                    End If

                    ' The base UPDATE lists every Media column that is always written. Parameter
                    ' values come from AddCommandParameters, so a column added here needs a
                    ' matching parameter there and matching entries in both INSERT lists below.
                    Dim _updateSqlString = New XElement(XName.Get("sql", ""),
                                " 
                                            UPDATE [Media] 
                                            SET [ExternalReference]=@ExternalReference,ItemTitleId=@ItemTitleId,ItemDescription=@ItemDescription,DisplayAs=@DisplayAs,DisplayBy=@DisplayBy
                                            ,ItemType=@ItemType,IsSweeper=@IsSweeper,[Location]=@Location,[Levels]=@Levels,ContentType=@ContentType
                                            ,CreatedDateUtc=@CreatedDateUtc,LastModifiedDateUtc=@LastModifiedDateUtc
                                            ,[ItemStatus]=@ItemStatus,ItemStatusReference=@ItemStatusReference
                                            ,StartDateUtc=@StartDateUtc,EndDateUtc=@EndDateUtc,[Length]=@Length
                                            ,MediaStart=@MediaStart,IntroStart=@IntroStart,IntroMiddle=@IntroMiddle,IntroEnd=@IntroEnd,HookStart=@HookStart,HookEnd=@HookEnd,Loops=@Loops,ExtroStart=@ExtroStart,MediaEnd=@MediaEnd, TimeStretchOption=@TimeStretchOption
                                            ,MediaStartMediaId=@MediaStartMediaId,IntroStartMediaId=@IntroStartMediaId,IntroMiddleMediaId=@IntroMiddleMediaId,IntroEndMediaId=@IntroEndMediaId,HookStartMediaId=@HookStartMediaId,HookEndMediaId=@HookEndMediaId,ExtroStartMediaId=@ExtroStartMediaId,MediaEndMediaId=@MediaEndMediaId
                                            ,OutCue=@OutCue,Ending=@Ending
                                            ,BackColor=@BackColor,TextColor=@TextColor
                                            ,BoundItemMediaId=@BoundItemMediaId, BoundItemPosition=@BoundItemPosition
                                        ")

                    '  N.B. Revision Is Not Updated => But used for optimistic locking
                    Dim vSqlStringBuilder As New System.Text.StringBuilder(_updateSqlString.Value)

                    ' Individual bits of additionalInfo add optional columns: 512 adds
                    ' FirstReleaseYear, 1024 AlbumId, 2048 DeleteDateUtc, and 8192 both
                    ' OriginalMediaLocation and MusicBrainzId. For example, 1536 (512 + 1024)
                    ' appends only FirstReleaseYear and AlbumId. The INSERT below repeats these
                    ' same tests so both statements carry the same columns.
                    If (additionalInfo And 512) <> 0 Then vSqlStringBuilder.Append(", FirstReleaseYear =@FirstReleaseYear")
                    If (additionalInfo And 1024) <> 0 Then vSqlStringBuilder.Append(", AlbumId =@AlbumId")
                    If (additionalInfo And 2048) <> 0 Then vSqlStringBuilder.Append(", DeleteDateUtc =@DeleteDateUtc")
                    If (additionalInfo And 8192) <> 0 Then
                        vSqlStringBuilder.Append(", OriginalMediaLocation =@OriginalMediaLocation")
                        vSqlStringBuilder.Append(", MusicBrainzId =@MusicBrainzId")
                    End If
                    ' Revision, Guid and SourceReference are written only when additionalInfo
                    ' equals &HFFFF exactly; 65535 also has all four bits above set. A mask such
                    ' as &HFFFE leaves these three out, so the in-memory Revision increment is not
                    ' persisted in that case.
                    If additionalInfo = &HFFFF Then
                        vSqlStringBuilder.Append(", Revision =@Revision")
                        vSqlStringBuilder.Append(", [Guid]=@Guid")
                        vSqlStringBuilder.Append(", [SourceReference]=@SourceReference")
                    End If
                    vSqlStringBuilder.Append(" WHERE [MediaId]=@MediaId")

                    Using vSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlStringBuilder.ToString, SqlConnection, vSqlTransaction)
                        ' AddCommandParameters receives the same mask that was used to build the
                        ' SQL. Its last argument is False here and True for the INSERT.
                        AddCommandParameters(mediaItem, vSqlCommand, additionalInfo, False)
                        Try
                            ' The number of rows affected decides the path. Above 0 means a Media
                            ' row with this MediaId already existed; 0 means none did, so the item
                            ' is inserted under the id it already carries.
                            Dim vRowsAffected As Integer = DatabaseMethods.ExecuteNonQueryRetry(vSqlCommand, 5, 250)
                            If vRowsAffected > 0 Then 'there was an existing item updated

                                Append("Existing Media Item UPDATED", DebugMode.Info, DebugIndent.None)

                                ' TreatDestMediaItemAsEmpty makes an update behave like an insert
                                ' for the child tables: their old rows are not deleted before the
                                ' new ones are added.
                                If flags.HasFlag(WriteMediaItemFlags.TreatDestMediaItemAsEmpty) Then NoItemsMode = True

                            Else
                                'no existing items updated so insert instead

                                NoItemsMode = True 'if we are inserting then it ridiculous to have yet still have these other records, so suppress any existing records
                                Append("No Media Item UPDATED, so INSERTING", DebugMode.Info, DebugIndent.None)

                                ' The INSERT uses the same fixed columns and optional bits as the
                                ' UPDATE, plus MediaId. The column list and the VALUES list must
                                ' stay in the same order, because SQL pairs them by position.
                                Dim vSqlStringBuilder2 As New System.Text.StringBuilder("INSERT INTO [Media](")
                                vSqlStringBuilder2.Append("MediaId, ExternalReference,ContentType, itemType, IsSweeper, ItemTitleId, ItemDescription, DisplayAs, DisplayBy, [Location], [Levels]")
                                vSqlStringBuilder2.Append(", CreatedDateUtc, LastModifiedDateUtc")
                                vSqlStringBuilder2.Append(", [ItemStatus], ItemStatusReference")
                                vSqlStringBuilder2.Append(", StartDateUtc, EndDateUtc, [Length]")
                                vSqlStringBuilder2.Append(", MediaStart, IntroStart, IntroMiddle, IntroEnd, HookStart, HookEnd, Loops, ExtroStart, MediaEnd,TimeStretchOption")
                                vSqlStringBuilder2.Append(", MediaStartMediaId, IntroStartMediaId, IntroMiddleMediaId, IntroEndMediaId, HookStartMediaId, HookEndMediaId, ExtroStartMediaId, MediaEndMediaId")
                                vSqlStringBuilder2.Append(", OutCue, Ending, BackColor, TextColor, BoundItemMediaId, BoundItemPosition")
                                If (additionalInfo And 512) <> 0 Then vSqlStringBuilder2.Append(", FirstReleaseYear")
                                If (additionalInfo And 1024) <> 0 Then vSqlStringBuilder2.Append(", AlbumId")
                                If (additionalInfo And 2048) <> 0 Then vSqlStringBuilder2.Append(", DeleteDateUtc")
                                If (additionalInfo And 8192) <> 0 Then
                                    vSqlStringBuilder2.Append(", OriginalMediaLocation, MusicBrainzId")
                                End If
                                If additionalInfo = &HFFFF Then
                                    vSqlStringBuilder2.Append(", Revision")
                                    vSqlStringBuilder2.Append(", [Guid]")
                                    vSqlStringBuilder2.Append(", [SourceReference]")
                                End If


                                vSqlStringBuilder2.Append(")")
                                vSqlStringBuilder2.Append("VALUES(")
                                vSqlStringBuilder2.Append("@MediaId,@ExternalReference,@ContentType,@ItemType,@IsSweeper,@ItemTitleId,@ItemDescription,@DisplayAs,@DisplayBy,@Location,@Levels")
                                vSqlStringBuilder2.Append(",@CreatedDateUtc,@LastModifiedDateUtc")
                                vSqlStringBuilder2.Append(",@ItemStatus,@ItemStatusReference")
                                vSqlStringBuilder2.Append(",@StartDateUtc,@EndDateUtc,@Length")
                                vSqlStringBuilder2.Append(",@MediaStart,@IntroStart,@IntroMiddle,@IntroEnd,@HookStart,@HookEnd,@Loops,@ExtroStart,@MediaEnd,@TimeStretchOption")
                                vSqlStringBuilder2.Append(",@MediaStartMediaId,@IntroStartMediaId,@IntroMiddleMediaId,@IntroEndMediaId,@HookStartMediaId,@HookEndMediaId,@ExtroStartMediaId,@MediaEndMediaId")
                                vSqlStringBuilder2.Append(",@OutCue,@Ending,@BackColor,@TextColor, @BoundItemMediaId,@BoundItemPosition")
                                If (additionalInfo And 512) <> 0 Then vSqlStringBuilder2.Append(",@FirstReleaseYear")
                                If (additionalInfo And 1024) <> 0 Then vSqlStringBuilder2.Append(",@AlbumId")
                                If (additionalInfo And 2048) <> 0 Then vSqlStringBuilder2.Append(",@DeleteDateUtc")
                                If (additionalInfo And 8192) <> 0 Then
                                    vSqlStringBuilder2.Append(",@OriginalMediaLocation")
                                    vSqlStringBuilder2.Append(",@MusicBrainzId")
                                End If
                                If additionalInfo = &HFFFF Then
                                    vSqlStringBuilder2.Append(",@Revision")
                                    vSqlStringBuilder2.Append(",@Guid")
                                    vSqlStringBuilder2.Append(",@SourceReference")
                                End If
                                vSqlStringBuilder2.Append(")")
                                Using vSqlCommand1 As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlStringBuilder2.ToString, SqlConnection, vSqlTransaction)
                                    ' The INSERT gets its own parameters on a new command; the
                                    ' last argument, True, is what separates this call from the
                                    ' UPDATE one.
                                    AddCommandParameters(mediaItem, vSqlCommand1, additionalInfo, True)
                                    Append($"{DatabaseMethods.ExecuteNonQueryRetry(vSqlCommand1, 5, 250)} INSERTed", DebugMode.Info, DebugIndent.None)
                                End Using

                            End If

                        Catch ex As Exception
                            ' One Catch covers both the UPDATE and the INSERT. Either one failing
                            ' undoes the lookup rows created earlier in this transaction.
                            vSqlTransaction.Rollback()
                            ReportError(String.Format(My.Resources.DatabaseResources.WritingMediaItemToDatabaseText, mediaItem.MediaId), ex, SilentMode, False)
                            ExitMethod("failed To write mediaItem")
                            Return False
                        End Try

                    End Using

                    'Write related Artist(s) (there maybe none) after deleting all artist records
                    Dim vDeleteArtistsSql = New XElement("sql", "
                                                     DELETE FROM MediaArtists WHERE MediaId=@MediaId
                                                 ")
                    ' MediaArtists is cleared on every save, whether the row was inserted or
                    ' updated, so after commit the links match the current Artists list.
                    ' ExecuteScalarRetry is used for this DELETE and its result is not read.
                    Using vSqlCommand4 As SqlClient.SqlCommand = New SqlClient.SqlCommand(vDeleteArtistsSql.Value, SqlConnection, vSqlTransaction)
                        vSqlCommand4.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId

                        Try
                            DatabaseMethods.ExecuteScalarRetry(vSqlCommand4, 5, 10)
                        Catch ex As Exception
                            vSqlTransaction.Rollback()
                            ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyOldArtistsNamesForMediaItemText, mediaItem.MediaId), ex, SilentMode, False)
                            ExitMethod("failed To delete from MediaArtists")
                            Return False
                        End Try


                    End Using

                    Dim vSqlString5 = New XElement("sql", "
                                                     INSERT INTO MediaArtists 
                                                    (MediaId,ArtistId,ArtistIndex)
                                                    VALUES(@MediaId,@ArtistId,@ArtistIndex)
                                                 ")
                    Using vSqlCommand5 As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString5.Value, SqlConnection, vSqlTransaction)
                        ' These are placeholder values; the real ones are set for each artist in
                        ' the loop.
                        vSqlCommand5.Parameters.Add("@MediaId", SqlDbType.Int).Value = 0
                        vSqlCommand5.Parameters.Add("@ArtistId", SqlDbType.Int).Value = 0
                        vSqlCommand5.Parameters.Add("@ArtistIndex", SqlDbType.SmallInt).Value = 0

                        ' ArtistIndex is the 1-based list position and keeps gaps where entries
                        ' are skipped. For example, artists [A id 7, blank id 0, C id 9] give rows
                        ' (7, 1) and (9, 3).
                        Dim vArtistsLen As Integer = (mediaItem.Artists.Count)

                        For A As Integer = 1 To vArtistsLen


                            ' Only artists whose ArtistId is not 0 get a link row.
                            If mediaItem.Artists(A - 1).ArtistId <> 0 Then

                                vSqlCommand5.Parameters("@MediaId").Value = mediaItem.MediaId
                                vSqlCommand5.Parameters("@ArtistId").Value = mediaItem.Artists(A - 1).ArtistId
                                vSqlCommand5.Parameters("@ArtistIndex").Value = A

                                Try
                                    DatabaseMethods.ExecuteNonQueryRetry(vSqlCommand5, 5, 250)
                                Catch ex As Exception
                                    vSqlTransaction.Rollback()
                                    ReportError(String.Format(My.Resources.DatabaseResources.AddingArtist0ToMediaItem1Text, mediaItem.ItemSubTitle, mediaItem.MediaId), ex, SilentMode, False)
                                    ExitMethod("failed to insert into MediaArtists")
                                    Return False
                                End Try

                            End If


                        Next


                    End Using


                    'First delete any existing records for this item, then append records for every info associated to this item
                    If Not NoItemsMode Then

                        ' Unlike attributes, notes and custom fields, MediaInfos is rebuilt on
                        ' every save regardless of additionalInfo. The old rows are deleted unless
                        ' NoItemsMode is set.
                        Dim vSqlString2 As String = "DELETE FROM [MediaInfos] WHERE MediaId=@MediaId" 'template to delete

                        Using vSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString2, SqlConnection, vSqlTransaction)
                            vSqlCommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId

                            Try
                                DatabaseMethods.ExecuteScalarRetry(vSqlCommand, 5, 10)
                            Catch ex As Exception
                                vSqlTransaction.Rollback()
                                ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyOldInfosForMediaItem0Text, mediaItem.MediaId), ex, SilentMode, False)
                                ExitMethod("failed to delete from MediaInfos")
                                Return False
                            End Try


                        End Using

                    End If

                    'Lets write our Infos
                    Dim vItemInfos As New List(Of MediaItemInfo)

                    ' Rotator types store one MediaItemId info per related item, with
                    ' InfoIndex as its list position and the related MediaId as value; the
                    ' selected one is flagged Selected. A StationBreak stores one MediaItemId
                    ' info per related item with its station, and RequireAllMediaItemsValid
                    ' with value 1 when required. CommandExecute
                    ' stores CommandText.
                    Select Case mediaItem.ContentType 'Check the ContentType
                        Case MediaContentTypesEnum.RotatorRandom,
                         MediaContentTypesEnum.RotatorSequence,
                         MediaContentTypesEnum.RotatorSequenceNextAvailable

                            For vIndex As Integer = 0 To (mediaItem.RelatedMediaItems.Count - 1)

                                With mediaItem.RelatedMediaItems.Item(vIndex)

                                    Dim vInfo = New MediaItemInfo(MediaItemInfo.InfoTypeEnum.MediaItemId, vIndex, .MediaId)

                                    ' Only the entry at SelectedRelatedMediaItemIndex is flagged.
                                    ' With three related items and index 1, positions 0 and 2 keep
                                    ' their default state and position 1 gets Selected. An index
                                    ' outside the list flags none.
                                    If vIndex = mediaItem.SelectedRelatedMediaItemIndex Then
                                        vInfo.InfoState = MediaItemInfo.BitMapEnum.Selected
                                    End If

                                    vItemInfos.Add(vInfo)

                                End With

                            Next

                        Case MediaContentTypesEnum.StationBreak

                            For vIndex As Integer = 0 To (mediaItem.RelatedMediaItems.Count - 1)
                                ' InfoIndex holds the position in RelatedMediaItems, so the stored
                                ' index records the list order.
                                Dim vInfo = New MediaItemInfo(MediaItemInfo.InfoTypeEnum.MediaItemId, vIndex, mediaItem.RelatedMediaItems.Item(vIndex).MediaId)
                                vInfo.StationId = mediaItem.RelatedMediaItems.Item(vIndex).RelatedMediaItemStationId
                                vItemInfos.Add(vInfo)
                            Next

                            If mediaItem.RequireAllRelatedMediaItemsToBeValid Then
                                vItemInfos.Add(New MediaItemInfo(MediaItemInfo.InfoTypeEnum.RequireAllMediaItemsValid, 0, 1))
                            End If

                        Case MediaContentTypesEnum.CommandExecute
                            vItemInfos.Add(New MediaItemInfo(MediaItemInfo.InfoTypeEnum.CommandExecute, 0, mediaItem.CommandText))

                    End Select


                    'Add NowPlaying info for this item
                    If mediaItem.NowPlayingItems.Any Then
                        ' NowPlaying entries are stored as a single JSON string. With
                        ' IgnoreAndPopulate, properties that hold their default values are left
                        ' out of the JSON.
                        Dim NowPlayingInfo = JsonConvert.SerializeObject(mediaItem.NowPlayingItems, New JsonSerializerSettings With {
                            .DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate
                        })
                        vItemInfos.Add(New MediaItemInfo(MediaItemInfo.InfoTypeEnum.NowPlayingItems, 0, NowPlayingInfo))
                    End If


                    ' Nothing is inserted when no infos were gathered, so after the delete above a
                    ' plain item has no MediaInfos rows.
                    If vItemInfos.Count > 0 Then

                        Dim _sqlString4 = New XElement(XName.Get("sql", ""),
                                                       "
                                                           INSERT INTO MediaInfos (MediaId,InfoType,InfoIndex,StationId,InfoState,Value,StringValue)
                                                           VALUES(@MediaId,@InfoType,@InfoIndex,@StationId,@InfoState,@Value,@StringValue)
                                                       ")
                        Dim vSqlString4 As String = _sqlString4.Value

                        ' One command is reused for every info. @MediaId stays fixed and the other
                        ' parameters are overwritten for each row.
                        Using vSqlCommand4 As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString4.Trim, SqlConnection, vSqlTransaction)
                            vSqlCommand4.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                            vSqlCommand4.Parameters.Add("@InfoType", SqlDbType.Int).Value = 0
                            vSqlCommand4.Parameters.Add("@InfoIndex", SqlDbType.Int).Value = 0
                            vSqlCommand4.Parameters.Add("@StationId", SqlDbType.Int).Value = 0
                            vSqlCommand4.Parameters.Add("@InfoState", SqlDbType.Int).Value = 0
                            vSqlCommand4.Parameters.Add("@Value", SqlDbType.Int).Value = DBNull.Value
                            vSqlCommand4.Parameters.Add("@StringValue", SqlDbType.NVarChar).Value = DBNull.Value

                            For Each vInfo In vItemInfos

                                With vInfo

                                    vSqlCommand4.Parameters("@InfoType").Value = .InfoType
                                    vSqlCommand4.Parameters("@InfoIndex").Value = .InfoIndex
                                    ' Values that mean "nothing" become SQL NULL: a Nothing
                                    ' StationId, a Value of 0 and a blank StringValue. A stored
                                    ' NULL Value can therefore stand for 0.
                                    vSqlCommand4.Parameters("@StationId").Value = If(.StationId, DBNull.Value)
                                    vSqlCommand4.Parameters("@InfoState").Value = .InfoState
                                    vSqlCommand4.Parameters("@Value").Value = If(.Value = 0, DBNull.Value, .Value)
                                    vSqlCommand4.Parameters("@StringValue").Value = If(String.IsNullOrWhiteSpace(.StringValue), DBNull.Value, .StringValue)

                                    Try
                                        ' Any failed info insert rolls back everything written so
                                        ' far, including the Media row.
                                        vSqlCommand4.ExecuteNonQuery()
                                    Catch ex As Exception
                                        vSqlTransaction.Rollback()
                                        ReportError(String.Format(My.Resources.DatabaseResources.AddingInfo0ToMediaItem1Text, vInfo.ToString, mediaItem.MediaId), ex, SilentMode, False)
                                        ExitMethod("failed to insert into MediaInfos")
                                        Return False
                                    End Try

                                End With

                            Next

                        End Using

                    End If

                    'get or put default schedule packet
                    Dim vDefaultSchedulesPackets = ReadAllMediaPacketsForItem(mediaItem.MediaId)?.Result
                    If vDefaultSchedulesPackets Is Nothing Then vDefaultSchedulesPackets = New List(Of ReadMediaPacketsForItemResult)

                    'Lets write our Attributes
                    If (additionalInfo And MediaItemAdditionalInfoEnum.Attributes) <> 0 Then

                        ' ** First delete any existing records for this item, then append records for every attributes associated to this item
                        If Not NoItemsMode Then

                            ' Old attribute rows are removed only when the Attributes bit is set
                            ' and NoItemsMode is off.
                            Dim vSqlString1 As String = "DELETE FROM [MediaAttributes] WHERE MediaId=@MediaId" 'template to delete
                            Using vSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString1, SqlConnection, vSqlTransaction)
                                vSqlCommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                                Try
                                    DatabaseMethods.ExecuteScalarRetry(vSqlCommand, 5, 10)
                                Catch ex As Exception
                                    vSqlTransaction.Rollback()
                                    ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyOldAttributesForMediaItem0Text, mediaItem.MediaId), ex, SilentMode, False)
                                    ExitMethod("failed to delete from MediaAttributes")
                                    Return False
                                End Try


                            End Using

                        End If

                        ' Distinct drops repeated attributes, using the type's own equality,
                        ' before insert. Attributes with an AttributeNumber of 0 or less are not
                        ' stored.
                        If mediaItem.ItemAttributes IsNot Nothing AndAlso mediaItem.ItemAttributes.Count > 0 Then

                            Dim vSqlString As String = "INSERT INTO [MediaAttributes]
    ([MediaId],[StationId],[AttributeType],[AttributeIndex],[AttributeNumber],[AttributeLevel],[ThrowDepth],[ThrowCount],[InPacket])
VALUES
    (@MediaId, @StationId, @AttributeType, @AttributeIndex, @AttributeNumber, @AttributeLevel, @ThrowDepth, @ThrowCount, @InPacket)"
                            Using vSqlCommand As New SqlClient.SqlCommand(vSqlString, SqlConnection, vSqlTransaction)
                                vSqlCommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                                vSqlCommand.Parameters.Add("@StationId", SqlDbType.Int).Value = 0
                                vSqlCommand.Parameters.Add("@AttributeType", SqlDbType.Int).Value = 0
                                vSqlCommand.Parameters.Add("@AttributeIndex", SqlDbType.Int).Value = 0
                                vSqlCommand.Parameters.Add("@AttributeNumber", SqlDbType.Int).Value = 0
                                vSqlCommand.Parameters.Add("@AttributeLevel", SqlDbType.Int).Value = DBNull.Value
                                vSqlCommand.Parameters.Add("@ThrowDepth", SqlDbType.Int).Value = DBNull.Value
                                vSqlCommand.Parameters.Add("@ThrowCount", SqlDbType.Int).Value = DBNull.Value
                                vSqlCommand.Parameters.Add("@InPacket", SqlDbType.Int).Value = DBNull.Value

                                For Each vItemAttribute In mediaItem.ItemAttributes.Distinct()
                                    If vItemAttribute.AttributeNumber > 0 Then
                                        vSqlCommand.Parameters("@StationId").Value = vItemAttribute.StationId
                                        vSqlCommand.Parameters("@AttributeType").Value = vItemAttribute.AttributeType
                                        vSqlCommand.Parameters("@AttributeIndex").Value = vItemAttribute.AttributeIndex
                                        vSqlCommand.Parameters("@AttributeNumber").Value = vItemAttribute.AttributeNumber
                                        ' Default values are stored as NULL: AttributeLevel 0,
                                        ' ThrowDepth 0 or 100, and ThrowCount 0. For example,
                                        ' ThrowDepth 100 stores NULL while 40 stores 40.
                                        vSqlCommand.Parameters("@AttributeLevel").Value = If(vItemAttribute.AttributeLevel = 0, DBNull.Value, vItemAttribute.AttributeLevel)
                                        vSqlCommand.Parameters("@ThrowDepth").Value = If(vItemAttribute.ThrowDepth = 0 OrElse vItemAttribute.ThrowDepth = 100, DBNull.Value, vItemAttribute.ThrowDepth)
                                        vSqlCommand.Parameters("@ThrowCount").Value = If(vItemAttribute.ThrowCount = 0, DBNull.Value, vItemAttribute.ThrowCount)
                                        ' InPacket is 1 when any default packet, on any station,
                                        ' has a CategoryNumber equal to this attribute's number.
                                        ' For example, packets with 12 mark attribute 12 as 1 and
                                        ' attribute 15 as 0.
                                        vSqlCommand.Parameters("@InPacket").Value = If(vDefaultSchedulesPackets.Any(Function(p) p.CategoryNumber = vItemAttribute.AttributeNumber), 1, 0)
                                        Try
                                            DatabaseMethods.ExecuteNonQueryRetry(vSqlCommand, 5, 250)
                                        Catch ex As Exception
                                            vSqlTransaction.Rollback()
                                            ReportError(String.Format(My.Resources.DatabaseResources.AddingAttribute0ToMediaItem1Text, vItemAttribute.ToString, mediaItem.MediaId), ex, SilentMode, False)
                                            ExitMethod("failed to insert into MediaAttributes")
                                            Return False
                                        End Try
                                    End If

                                Next

                            End Using
                        End If

                        ' The MediaDeck rows currently held for this item are loaded into
                        ' vMeOnDeck. That list then decides which rows to delete and which
                        ' attributes still need a new row.
                        Dim vMeOnDeck As New List(Of MediaDeckItem)

                        Using vSqlCommand As New SqlClient.SqlCommand("SELECT * FROM MediaDeck WHERE MediaId=@MediaId ORDER by StationId", SqlConnection, vSqlTransaction)
                            vSqlCommand.Parameters.AddWithValue("@MediaId", vMediaItem.MediaId)

                            ' The reader's Using block ends before the DELETE and INSERT commands
                            ' run, because only one open reader is allowed on the connection.
                            Using vSqlDataReader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(vSqlCommand, 5, 250)

                                While vSqlDataReader.Read
                                    Dim vMediaDeckItem = New MediaDeckItem With {
                                            .StationId = DatabaseMethods.SafeItem(Of Integer)(vSqlDataReader, "StationId", 0),
                                            .ItemType = CType(DatabaseMethods.SafeItem(Of Integer)(vSqlDataReader, "ItemType", 0), MediaItemTypes)
                                        }

                                    ' FillMediaDeckItemFromReader supplies the remaining fields
                                    ' from the same row.
                                    Schedule.Storage.FillMediaDeckItemFromReader(vSqlDataReader, vMediaDeckItem)

                                    vMeOnDeck.Add(vMediaDeckItem)
                                End While

                            End Using

                            ' The wanted deck entries are the item's TitularGenre attributes; with
                            ' EnablePerStationAttributes off, only station-0 attributes count.
                            ' ToList builds a separate list, so the removals and additions below
                            ' do not change vMediaItem.ItemAttributes.
                            Dim itemAttributes = If(_MyriadDatabase.DatabaseSettings.Media.EnablePerStationAttributes, vMediaItem.ItemAttributes.Where(Function(i) i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TitularGenre).ToList(), vMediaItem.ItemAttributes.Where(Function(i) i.StationId = 0 AndAlso i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TitularGenre).ToList())


                            'stations that are related to a parent station
                            Dim vRelatedPerStation As List(Of Integer) = _MyriadDatabase.Stations.Values.Where(Function(s) s.ParentStationId.HasValue).Select(Function(s) s.StationId).ToList()

                            'packets of related stations are derived from their parent station below
                            itemAttributes.RemoveAll(Function(a) vRelatedPerStation.Contains(a.StationId))

                            ' ToList takes a snapshot because the loop adds to itemAttributes, and
                            ' a List cannot be changed while it is being enumerated. For example,
                            ' if stations 4 and 5 have parent 1, attribute (station 1, index 1,
                            ' number 12) adds (4, 1, 12) and (5, 1, 12). Attributes already on 4
                            ' or 5 were removed above, so child stations get only what their
                            ' parent has.
                            For Each packet In itemAttributes.ToList
                                'apply the packet to every station related to the packet's station
                                Dim _stationIds = _MyriadDatabase.Stations.Values.Where(Function(s) s.ParentStationId = packet.StationId).Select(Function(s) s.StationId).ToList
                                For Each stationId In _stationIds
                                    itemAttributes.Add(New ItemAttribute(stationId, AttributeTypeInfo.AttributesTypeEnum.TitularGenre, packet.AttributeIndex, packet.AttributeNumber))
                                Next
                            Next


                            ' One DELETE removes a single deck row, identified by station,
                            ' category index and category number, with the parameters set for each
                            ' row.
                            Using vSqlCommand1 = New SqlClient.SqlCommand("DELETE FROM MediaDeck WHERE MediaId=@MediaID AND StationId=@StationId AND CategoryIndex=@CategoryIndex AND CategoryNumber=@CategoryNumber", SqlConnection, vSqlTransaction)

                                vSqlCommand1.Parameters.Add("@MediaId", SqlDbType.Int).Value = vMediaItem.MediaId
                                vSqlCommand1.Parameters.Add("@StationId", SqlDbType.Int).Value = 0
                                vSqlCommand1.Parameters.Add("@CategoryIndex", SqlDbType.Int).Value = 0
                                vSqlCommand1.Parameters.Add("@CategoryNumber", SqlDbType.Int).Value = 0

                                ' A deck row is deleted if scheduling is inhibited for its
                                ' station, if a default packet exists for that station and this
                                ' item, or if no TitularGenre attribute with the same station,
                                ' index and number remains. For example, row (4, 1, 12) stays
                                ' while (4, 1, 12) is in itemAttributes; if the parent's genre
                                ' changes to 15, the row is deleted.
                                For Each DeckItem In vMeOnDeck.Where(Function(m)

                                                                         ''Need to ensure that the related station still handled by our branded station

                                                                         Dim packetStationId = m.StationId
                                                                         ' For a child station, the inhibit and packet checks
                                                                         ' use the parent's id. The Contains test means a
                                                                         ' parent is present, so .Value is read from a filled
                                                                         ' value.
                                                                         If vRelatedPerStation.Contains(packetStationId) = True Then
                                                                             packetStationId = _MyriadDatabase.Stations.Values.Where(Function(s) s.StationId = packetStationId AndAlso s.ParentStationId.HasValue).Select(Function(s) s.ParentStationId).FirstOrDefault().Value
                                                                         End If

                                                                         Dim bResult = False
                                                                         'N.B. Tricky part, the m.station may have been derived from a packet not linked to the item
                                                                         If mediaItem.IsItemSchedulingInhibited(packetStationId) Then bResult = True
                                                                         If vDefaultSchedulesPackets.Any(Function(p) p.StationId = packetStationId AndAlso p.MediaId = mediaItem.MediaId) Then bResult = True
                                                                         ' The attribute match uses the row's own StationId,
                                                                         ' because derived attributes carry the child
                                                                         ' station's id.
                                                                         If itemAttributes.Any(Function(a) a.StationId = m.StationId AndAlso a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TitularGenre AndAlso a.AttributeIndex = m.CategoryIndex AndAlso (CType(a, SimpleItemAttribute)).AttributeNumber = m.CategoryNumber) = False Then bResult = True

                                                                         Return bResult

                                                                     End Function).ToList
                                    vSqlCommand1.Parameters("@StationId").Value = DeckItem.StationId
                                    vSqlCommand1.Parameters("@CategoryIndex").Value = DeckItem.CategoryIndex
                                    vSqlCommand1.Parameters("@CategoryNumber").Value = DeckItem.CategoryNumber

                                    ' A row leaves vMeOnDeck only when the DELETE actually removed
                                    ' something. The insert loop treats whatever remains as
                                    ' already present.
                                    If DatabaseMethods.ExecuteNonQueryRetry(vSqlCommand1, 5, 250) > 0 Then

                                        vMeOnDeck.Remove(DeckItem)

                                    End If


                                Next

                            End Using

                            Dim SqlString1 = "INSERT INTO [dbo].[MediaDeck]
           ([MediaId]
           ,[StationId]
           ,[ItemType]
           ,[CategoryIndex]
           ,[CategoryNumber]
           ,[Position])
     VALUES
           (@MediaId
           ,@StationId
           ,@ItemType
           ,@CategoryIndex
           ,@CategoryNumber
           ,@Position)"

                            ' ItemType is fixed to the item's type; station, category and position
                            ' are set for each attribute.
                            Using vSqlCommand2 As New SqlClient.SqlCommand(SqlString1, SqlConnection, vSqlTransaction)
                                vSqlCommand2.Parameters.Add("@MediaId", SqlDbType.Int).Value = vMediaItem.MediaId
                                vSqlCommand2.Parameters.Add("@StationId", SqlDbType.Int).Value = 0
                                vSqlCommand2.Parameters.Add("@ItemType", SqlDbType.Int).Value = vMediaItem.ItemType
                                vSqlCommand2.Parameters.Add("@CategoryIndex", SqlDbType.Int).Value = 0
                                vSqlCommand2.Parameters.Add("@CategoryNumber", SqlDbType.Int).Value = 0
                                vSqlCommand2.Parameters.Add("@Position", SqlDbType.Int).Value = 0

                                ' Exceptions in this loop are not caught here. They reach the
                                ' outer Catch, which reports, logs and returns False, and the
                                ' uncommitted transaction is discarded.
                                For Each _packet In itemAttributes


                                    'N.B. Tricky part, the m.station may have been derived from a packet not linked to the item
                                    Dim _stationId = _packet.StationId
                                    ' Child stations are checked against the parent's inhibit
                                    ' setting and default packets, the same as in the delete
                                    ' filter, while the row itself is written for the child
                                    ' station.
                                    If vRelatedPerStation.Contains(_stationId) = True Then
                                        _stationId = _MyriadDatabase.Stations.Values.Where(Function(s) s.StationId = _stationId AndAlso s.ParentStationId.HasValue).Select(Function(s) s.ParentStationId).FirstOrDefault().Value
                                    End If

                                    ' An attribute gets a deck row when it is TitularGenre with a
                                    ' positive number, scheduling is not inhibited, no default
                                    ' packet applies, and no surviving deck row already matches
                                    ' its station, index and number. That last test stops an
                                    ' unchanged item from getting a second copy of its rows.
                                    If _packet.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TitularGenre AndAlso _packet.AttributeNumber > 0 AndAlso mediaItem.IsItemSchedulingInhibited(_stationId) = False AndAlso vDefaultSchedulesPackets.Any(Function(p) p.StationId = _stationId AndAlso p.MediaId = mediaItem.MediaId) = False AndAlso vMeOnDeck.Any(Function(m) m.StationId = _packet.StationId AndAlso m.CategoryIndex = _packet.AttributeIndex AndAlso m.CategoryNumber = _packet.AttributeNumber) = False Then
                                        vSqlCommand2.Parameters("@StationId").Value = _packet.StationId
                                        vSqlCommand2.Parameters("@CategoryIndex").Value = _packet.AttributeIndex
                                        vSqlCommand2.Parameters("@CategoryNumber").Value = _packet.AttributeNumber
                                        ' The new row is placed 30 past the last position
                                        ' ReadLastDeckPosition reports for that station, item type
                                        ' and category; for example, a last position of 270 gives
                                        ' 300.
                                        vSqlCommand2.Parameters("@Position").Value = _MyriadDatabase.ScheduleStorage.ReadLastDeckPosition(_packet.StationId, vMediaItem.ItemType, CType(_packet, SimpleItemAttribute).AttributeNumber, SilentMode) + 30
                                        DatabaseMethods.ExecuteNonQueryRetry(vSqlCommand2, 5, 250)
                                    End If
                                Next

                            End Using

                        End Using

                    End If

                    'Lets write our Notes

                    If (additionalInfo And MediaItemAdditionalInfoEnum.Notes) <> 0 Then

                        ' Notes are replaced as a whole when the Notes bit is set: old rows are
                        ' deleted unless NoItemsMode is on, then every note in the list is
                        ' inserted. A note removed from the list therefore disappears from the
                        ' table.
                        If Not NoItemsMode Then

                            Dim vSqlString2 As String = "DELETE FROM [MediaNotes] WHERE MediaId=@MediaId" 'template to delete

                            Using vSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString2, SqlConnection, vSqlTransaction)
                                vSqlCommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId

                                Try
                                    DatabaseMethods.ExecuteScalarRetry(vSqlCommand, 5, 10)
                                Catch ex As Exception
                                    vSqlTransaction.Rollback()
                                    ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyOldNotesForMediaItem0Text, mediaItem.MediaId), ex, SilentMode, False)
                                    ExitMethod("failed to delete from MediaNotes")
                                    Return False
                                End Try


                            End Using

                        End If

                        ' With an empty Notes list nothing is inserted, so after the delete the
                        ' item has no notes.
                        If mediaItem.Notes.Count > 0 Then

                            Dim _sqlString4 = New XElement(XName.Get("sql", ""),
                                                           "
                                                           INSERT INTO MediaNotes (MediaId,NoteType,StartDateTimeUtc,EndDateTimeUtc,StartTime,EndTime,Notes)
                                                           VALUES(@MediaId,@NoteType,@StartDateTimeUtc,@EndDateTimeUtc,@StartTime,@EndTime,@Notes)
                                                       ")
                            Dim vSqlString4 = _sqlString4.Value

                            Using vSqlCommand4 As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString4.Trim, SqlConnection, vSqlTransaction)
                                vSqlCommand4.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                                vSqlCommand4.Parameters.Add("@NoteType", SqlDbType.Int).Value = 0
                                vSqlCommand4.Parameters.Add("@StartDateTimeUtc", SqlDbType.DateTime).Value = DBNull.Value
                                vSqlCommand4.Parameters.Add("@EndDateTimeUtc", SqlDbType.DateTime).Value = DBNull.Value
                                vSqlCommand4.Parameters.Add("@StartTime", SqlDbType.Float).Value = DBNull.Value
                                vSqlCommand4.Parameters.Add("@EndTime", SqlDbType.Float).Value = DBNull.Value
                                vSqlCommand4.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = ""

                                For Each vMediaNote In mediaItem.Notes

                                    With vMediaNote

                                        vSqlCommand4.Parameters("@NoteType").Value = .NoteType
                                        ' Date ranges are stored in UTC via ToUniversalTime, and
                                        ' only when HasDateRange is set; otherwise both columns
                                        ' are NULL.
                                        vSqlCommand4.Parameters("@StartDateTimeUtc").Value = If(.HasDateRange = False, DBNull.Value, .StartDateTime.ToUniversalTime)
                                        vSqlCommand4.Parameters("@EndDateTimeUtc").Value = If(.HasDateRange = False, DBNull.Value, .EndDateTime.ToUniversalTime)
                                        ' Time-of-day ranges are stored as total seconds in Float
                                        ' columns; for example, 06:30 stores 23400. Without
                                        ' HasTimeRange both columns are NULL.
                                        vSqlCommand4.Parameters("@StartTime").Value = If(.HasTimeRange = False, DBNull.Value, .StartTime.TotalSeconds)
                                        vSqlCommand4.Parameters("@EndTime").Value = If(.HasTimeRange = False, DBNull.Value, .EndTime.TotalSeconds)
                                        ' Nothing note text is stored as an empty string rather
                                        ' than NULL.
                                        vSqlCommand4.Parameters("@Notes").Value = If(.Notes, "")

                                        Try
                                            DatabaseMethods.ExecuteNonQueryRetry(vSqlCommand4, 5, 250)
                                        Catch ex As Exception
                                            vSqlTransaction.Rollback()
                                            ReportError(String.Format(My.Resources.DatabaseResources.AddingNote0ToMediaItem1Text, vMediaNote.ToString, mediaItem.MediaId), ex, SilentMode, False)
                                            ExitMethod("failed to insert into MediaNotes")
                                            Return False
                                        End Try
                                    End With
                                Next

                            End Using

                        End If
                    End If

                    'lets write our CustomFields

                    If (additionalInfo And MediaItemAdditionalInfoEnum.CustomFields) <> 0 Then

                        ' Custom fields are replaced as a whole when the CustomFields bit is set;
                        ' the delete is skipped in NoItemsMode.
                        If Not NoItemsMode Then

                            Dim vSqlString2 As String = "DELETE FROM [MediaCustomFields] WHERE MediaId=@MediaId" 'template to delete

                            Using vSqlCommand = New SqlClient.SqlCommand(vSqlString2, SqlConnection, vSqlTransaction)
                                vSqlCommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                                Try
                                    DatabaseMethods.ExecuteScalarRetry(vSqlCommand, 5, 10)
                                Catch ex As Exception
                                    vSqlTransaction.Rollback()
                                    ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyOldCustomFieldValuesForMediaItem0Text, mediaItem.MediaId), ex, SilentMode, False)
                                    ExitMethod("failed to delete from MediaCustomFields")
                                    Return False
                                End Try

                            End Using

                        End If

                        If mediaItem.CustomFields.Count > 0 Then

                            Dim _sqlString3 = New XElement(XName.Get("sql", ""),
                                  "
                                   INSERT INTO MediaCustomFields (MediaId,FieldType,FieldValue)
                                   VALUES(@MediaId,@FieldType,@FieldValue)
                               ")
                            Dim vSqlString3 As String = _sqlString3.Value

                            Using vSqlCommand4 As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString3.Trim, SqlConnection, vSqlTransaction)
                                vSqlCommand4.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                                vSqlCommand4.Parameters.Add("@FieldType", SqlDbType.Int).Value = 0
                                vSqlCommand4.Parameters.Add("@FieldValue", SqlDbType.NVarChar).Value = ""

                                For Each vField In mediaItem.CustomFields

                                    ' Empty or Nothing values are not inserted, so clearing a
                                    ' field's value removes its row once the delete above has run.
                                    ' Whitespace-only values are still stored.
                                    If Not String.IsNullOrEmpty(vField.Value) Then

                                        vSqlCommand4.Parameters("@FieldType").Value = vField.Key
                                        ' The key is stored as FieldType, and the value is cut to
                                        ' its first 250 characters with VB Left.
                                        vSqlCommand4.Parameters("@FieldValue").Value = Left(vField.Value, 250)

                                        Try
                                            ' A failed insert rolls back the whole write, the same
                                            ' as the other child tables.
                                            vSqlCommand4.ExecuteNonQuery()
                                        Catch ex As Exception
                                            vSqlTransaction.Rollback()
                                            ReportError(String.Format(My.Resources.DatabaseResources.AddingCustomField0ToMediaItem1Text, vField.Key.ToString, mediaItem.MediaId), ex, SilentMode, False)
                                            ExitMethod("failed to insert into MediaCustomFields")
                                            Return False
                                        End Try
                                    End If
                                Next

                            End Using

                        End If

                    End If

                    'lets write our Copyright
                    If (additionalInfo And MediaItemAdditionalInfoEnum.MediaCopyright) And (vMediaItem.Copyright IsNot Nothing) Then

                        If (Not vMediaItem.Copyright.HasContent) AndAlso (Not NoItemsMode) Then

                            'Delete pre-existing copyright for this target MediaItem if existing
                            Dim vSqlString2 As String = "DELETE FROM [MediaCopyright] WHERE MediaId=@MediaId" 'template to delete
                            Using vSqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(vSqlString2, SqlConnection, vSqlTransaction)
                                vSqlCommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                                Try
                                    DatabaseMethods.ExecuteScalarRetry(vSqlCommand, 5, 10)
                                Catch ex As Exception
                                    vSqlTransaction.Rollback()
                                    ReportError(String.Format(My.Resources.DatabaseResources.RemovingOldCopyrightInformationForMediaItem0Text, mediaItem.MediaId), ex, SilentMode, False)
                                    ExitMethod("failed to delete from MediaCopyright")
                                    Return False
                                End Try
                            End Using
                        ElseIf vMediaItem.Copyright.HasContent Then

                            ' now update or insert copyright for this item
                            Dim _sqlString2 = New XElement(XName.Get("sql", ""),
                                                           "
                                                                UPDATE [MediaCopyright]
                                                                    SET [MediaId] = @MediaId,[StartOffset]=@StartOffset
                                                                        ,[CopyrightTitle] = @CopyrightTitle,[Performer] = @Performer
                                                                        ,[RecordingNumber] = @RecordingNumber,[RecordLabel] = @RecordLabel
                                                                        ,[ISRC] = @ISRC,[License] = @License
                                                                        ,[Composer] = @Composer,[Lyricist] = @Lyricist,[Publisher] = @Publisher,[Promoter] = @Promoter
                                                                        ,[Address] = @Address,[PRS] = @PRS
                                                                        ,[TotalDuration] = @TotalDuration,[MusicDuration] = @MusicDuration
                                                                        ,[Custom1] = @Custom1, [Custom2] = @Custom2, [Custom3] = @Custom3, [Custom4] = @Custom4
                                                                    WHERE [MediaId]=@MediaId
                                                             ")

                            Dim vSqlString = _sqlString2.Value

                            ' The UPDATE and INSERT get their values from
                            ' AddCopyrightCommandParameters, with @MediaId added separately. Its
                            ' last argument is False for the UPDATE and True for the INSERT.
                            Using vSqlCommand1 As SqlCommand = New SqlClient.SqlCommand(vSqlString, SqlConnection, vSqlTransaction)
                                vSqlCommand1.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                                AddCopyrightCommandParameters(mediaItem.Copyright, vSqlCommand1, False)

                                Try

                                    If vSqlCommand1.ExecuteNonQuery() = 0 Then

                                        Append("No UPDATE, so INSERTing", DebugMode.Info, DebugIndent.None)

                                        Dim _sqlString3 = New XElement(XName.Get("sql", ""),
                                                                       " INSERT INTO [MediaCopyright]
                                                               ([MediaId],[StartOffset]
                                                               ,[CopyrightTitle],[Performer]
                                                               ,[RecordingNumber],[RecordLabel]
                                                               ,[ISRC],[License]
                                                               ,[Composer],[Lyricist],[Publisher],[Promoter]
                                                               ,[Address],[PRS]
                                                               ,[TotalDuration],[MusicDuration]
                                                               ,[Custom1],[Custom2],[Custom3],[Custom4])
                                                         VALUES
                                                               (@MediaId,@StartOffset
                                                               ,@CopyrightTitle,@Performer
                                                               ,@RecordingNumber,@RecordLabel
                                                               ,@ISRC,@License
                                                               ,@Composer,@Lyricist,@Publisher,@Promoter
                                                               ,@Address,@PRS
                                                               ,@TotalDuration,@MusicDuration
                                                               ,@Custom1,@Custom2,@Custom3,@Custom4)
                                                       ")

                                        Dim vSqlString1a = _sqlString3.Value

                                        Using vSqlCommand2 As SqlCommand = New SqlClient.SqlCommand(vSqlString1a.Trim, SqlConnection, vSqlTransaction)
                                            vSqlCommand2.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                                            AddCopyrightCommandParameters(mediaItem.Copyright, vSqlCommand2, True)

                                            Try
                                                Append($"{DatabaseMethods.ExecuteNonQueryRetry(vSqlCommand2, 5, 250)} INSERTed", DebugMode.Info, DebugIndent.None)
                                            Catch ex As Exception
                                                vSqlTransaction.Rollback()
                                                ReportError(String.Format(My.Resources.DatabaseResources.AddingCopyrightDetailsToMediaItem0Text, mediaItem.MediaId), ex, SilentMode, False)
                                                ExitMethod("failed to insert into MediaCopyright")
                                                Return False
                                            End Try

                                        End Using

                                    End If

                                Catch ex As Exception
                                    ' An UPDATE failure rolls back the whole write, including the
                                    ' Media row.
                                    vSqlTransaction.Rollback()
                                    ReportError(String.Format(My.Resources.DatabaseResources.UpdatingMediaItemsCopyrightDetailsInDatabase0Text, mediaItem.MediaId), ex, SilentMode, False)
                                    ExitMethod("failed to write copyright")
                                    Return False
                                End Try

                            End Using

                        End If

                    End If

                    If (additionalInfo And MediaItemAdditionalInfoEnum.ItemScheduling) <> 0 AndAlso vMediaItem.ItemScheduling IsNot Nothing Then

                        ' Scheduling is written by WriteItemSchedulingInternal on the same
                        ' connection and transaction, so it commits or rolls back with everything
                        ' else. It runs only when the ItemScheduling bit is set and ItemScheduling
                        ' is not Nothing.
                        If WriteItemSchedulingInternal(mediaItem, SqlConnection, vSqlTransaction, SilentMode) = False Then
                            vSqlTransaction.Rollback()
                            ExitMethod("failed to delete from MediaCopyright")
                            Return False
                        End If
                    End If
                    'N.B. DeletedMedia Record should be removed/updated at the end or whenever the MediaItem is updated or invalidated!
                    'Just in case this MediaId has a DeletedMedia record, as it may have reverted back to a valid state then remove it from the list of deleted media
                    Dim vSqlString6 As String = "DELETE FROM [dbo].[DeletedMedia] WHERE MediaId=@MediaId"
                    ' Any rows are removed without checking the count. A failure is reported, and
                    ' the write still goes on to commit.
                    Using vSqlCommand6 = New SqlClient.SqlCommand(vSqlString6, SqlConnection, vSqlTransaction)
                        vSqlCommand6.Parameters.AddWithValue("@MediaId", vMediaItem.MediaId)
                        Try
                            'Ignore any result just blitz all pre-existing records
                            vSqlCommand6.ExecuteNonQuery()

                        Catch ex As SqlClient.SqlException
                            ReportError(String.Format(My.Resources.DatabaseResources.RemovingMediaItem0FromDeletedMediaListText, vMediaItem.MediaId), ex, True, False)
                        Catch ex As Exception
                            ReportError(String.Format(My.Resources.DatabaseResources.RemovingMediaItem0FromDeletedMediaListText, vMediaItem.MediaId), ex, True, False)
                        End Try
                    End Using


                    If (flags And WriteMediaItemFlags.InhibitAutoUpdateLastModified) = 0 Then
                        ' WriteMediaItemChanged runs inside the transaction before Commit, so it
                        ' is committed together with the item. The InhibitAutoUpdateLastModified
                        ' flag that keeps the timestamp also skips this call.
                        WriteMediaItemChanged(vMediaItem.MediaId, SqlConnection, vSqlTransaction)
                    End If
                    'here, success so commit
                    vSqlTransaction.Commit()

                    ' everything was ok, so do post write metadata files
                    If (flags And WriteMediaItemFlags.WriteMetadataToFile) <> 0 Then
                        ' Metadata goes to the file only after Commit, and only for Production and
                        ' Music items, when Azure storage is not connected and the content is
                        ' known to exist. StationBreak and all other types write nothing here.
                        Select Case mediaItem.ContentType

                            Case MediaContentTypesEnum.Production,
                             MediaContentTypesEnum.Music

                                If AzureMethods.AzureStorage.IsConnected = False AndAlso mediaItem.ContentExists = ContentExistsEnum.ExistsTrue Then
                                    Append("writing metadata to file", DebugMode.Info, DebugIndent.None)
                                    mediaItem.WriteToFile(mediaItem.MediaLocation, SilentMode)
                                End If

                            Case MediaContentTypesEnum.StationBreak

                        End Select
                    End If


                    'Log this action
                    If (flags And WriteMediaItemFlags.InhibitWriteHistory) = 0 Then
                        ' The history entry records the item's SimpleTitle(True) with an OK
                        ' status; the cancel path earlier logs with status 0 instead.
                        LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.Written, vMediaItem.MediaId, "", mediaItem.SimpleTitle(True), DirectoryEventStatusEnum.OK)
                    End If

                    'Write of item done so lets raise the event
                    RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(newEventArgs))

                    ' SavedInDatabase and IsEdited change only after a committed write; on every
                    ' failure path they are left as they were.
                    vMediaItem.SavedInDatabase = True
                    vMediaItem.IsEdited = False

                    ExitMethod("Success")
                    Return True
                End Using
            End Using
        Catch ex As Exception

            ' The outer Catch handles exceptions that escape everything above, such as opening the
            ' connection, starting the transaction or the MediaDeck steps. It logs the exception
            ' message to history unless inhibited, and returns False. The transaction's Using has
            ' already disposed it uncommitted, so its work is discarded.
            If (flags And WriteMediaItemFlags.InhibitWriteHistory) = 0 Then
                LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.Written, vMediaItem.MediaId, "", ex.Message, 0)
            End If

            ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToWriteMediaItem0Text, mediaItem.MediaId), ex, SilentMode, False)

            ExitMethod("Failed")
            Return False
        End Try


    End Function


#End Region

End Class
