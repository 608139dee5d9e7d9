' Stores a media item's notes and per-station scheduling restrictions in SQL tables using a
' connection and transaction supplied by the caller. It also keeps a change timestamp per media
' item and lists recycled copies of a media item kept on disk. Both writers delete the item's
' existing rows first and then insert new ones. Each insert reuses one parameterised command,
' changing only the parameter values for each row. The scheduling writer rolls back the caller's
' transaction if its delete fails; the other failure paths only return False and leave commit or
' rollback to the caller.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ModGeneral
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.DataLocations
Imports GaldeLio.MyriadDatabaseCore6.AccessControl
Imports GaldeLio.MyriadDatabaseCore6.MyriadData
Imports GaldeLio.MyriadDatabaseCore6.MyriadDataContext
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.ChildPaths
Imports GaldeLio.MyriadPublicData.PublicData
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Quartz
Imports Path = System.IO.Path
Imports System.Data

Partial Public Class MyriadMedia
    Implements Media.IMedia
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Keeps one ChangedMedia row per MediaId that holds the time of the last change. Exceptions
    ''' never leave this method: each failure is reported silently and returned as a failed
    ''' BooleanResult that carries the reported message. The trace exit is in Finally, so it runs on
    ''' success and on failure.
    ''' </summary>
    Private Function WriteMediaItemChanged(mediaId As Integer, connection As SqlConnection, transaction As SqlTransaction) As BooleanResult
        Const methodName = "WriteMediaItemChanged"
        Const DebugIndent As Integer = 5

        Dim result As BooleanResult

        Tracing.EnterMethod(DebugIndent, , methodName)

        ' The first call for a MediaId inserts a row, and later calls only move its timestamp
        ' forward, so the table never holds two rows for the same MediaId.
        Dim sql As String =
        "IF NOT EXISTS(SELECT TOP 1 1 FROM [ChangedMedia] WHERE MediaId=@MediaId )
  BEGIN 
    INSERT INTO [dbo].[ChangedMedia]
           ([MediaId],[LastChangedDateUtc])
     VALUES
           (@MediaId ,@LastChangedDateUtc)
  END
ELSE
  BEGIN
    UPDATE [dbo].[ChangedMedia]
      SET [LastChangedDateUtc] = @LastChangedDateUtc  WHERE MediaId=@MediaId
  END"

        Using cmd = New SqlCommand(sql, connection, transaction)
            cmd.Parameters.AddWithValue("@MediaId", mediaId)
            cmd.Parameters.AddWithValue("@LastChangedDateUtc", Date.UtcNow)

            Try
                Call cmd.ExecuteNonQuery()
                result = Common6.BooleanResult.TrueResult
            Catch ex As SqlException
                Dim msg = ReportError(String.Format(My.Resources.DatabaseResources.UpdatingMediaItem0InChangedmediaListText, mediaId), ex, True)
                result = New BooleanResult(False, ex) With {.FailMessage = msg}
            Catch ex As Exception
                Dim msg = ReportError(String.Format(My.Resources.DatabaseResources.UpdatingMediaItem0InChangedmediaListText, mediaId), ex, True)
                result = New BooleanResult(False, ex) With {.FailMessage = msg}
            Finally
                Tracing.ExitMethod(DebugIndent)
            End Try
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Replaces all notes of mediaItem by deleting its rows and then inserting one row per note.
    ''' mediaItem must not be Nothing, because its MediaId and Notes are read directly inside the
    ''' With block. If an insert fails it returns False at once, and rows inserted before the
    ''' failure remain in the caller's transaction.
    ''' </summary>
    Public Function WriteItemNotes(mediaItem As MediaItem,
                                 ByVal connection As SqlClient.SqlConnection,
                                 ByVal transaction As SqlClient.SqlTransaction, silentmode As Boolean) As Boolean

        Const MethodName As String = "WriteItemNotes"
        Const DebugIndent As Integer = 10

        Tracing.EnterMethod(DebugIndent, "Item:" & If(mediaItem Is Nothing, "Nothing", mediaItem.MediaId), MethodName)

        With mediaItem

            Dim strSQLString = "DELETE FROM [MediaNotes] WHERE MediaId=@MediaId"
            Using cmd As New SqlCommand(strSQLString, connection, transaction)
                cmd.Parameters.Add("@MediaId", SqlDbType.Int).Value = .MediaId

                Try
                    ' Only an exception counts as failure here; the value returned by the retry
                    ' helper is ignored.
                    DatabaseMethods.ExecuteScalarRetry(cmd, 5, 10)
                Catch ex As Exception
                    ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyOldNotesForMediaItem0Text, .MediaId),
                                ex, silentmode, False)
                    Tracing.ExitMethod(DebugIndent, "failed to delete from MediaNotes")
                    Return False
                End Try

            End Using

            ' With no notes, the delete alone runs, so the item ends with no notes and the method
            ' returns True.
            If .Notes.Count > 0 Then
                ' The SQL is stored as the text of an XElement and read back through Value.Trim,
                ' which gives the INSERT statement without its surrounding whitespace.
                Dim sqlxmle = New XElement(XName.Get("sql", ""))
                sqlxmle.Add(
                    "
                                           INSERT INTO MediaNotes (MediaId,NoteType,StartDateTimeUtc,EndDateTimeUtc,StartTime,EndTime,Notes)
                                           VALUES(@MediaId,@NoteType,@StartDateTimeUtc,@EndDateTimeUtc,@StartTime,@EndTime,@Notes)
                                       ")

                Using cmd As New SqlCommand(sqlxmle.Value.Trim, connection, transaction)

                    ' Each parameter is created once with a fixed SQL type and a placeholder
                    ' value; the loop below only overwrites the values.
                    cmd.Parameters.Add("@MediaId", SqlDbType.Int).Value = .MediaId
                    cmd.Parameters.Add("@NoteType", SqlDbType.Int).Value = 0
                    cmd.Parameters.Add("@StartDateTimeUtc", SqlDbType.DateTime).Value = DBNull.Value
                    cmd.Parameters.Add("@EndDateTimeUtc", SqlDbType.DateTime).Value = DBNull.Value
                    cmd.Parameters.Add("@StartTime", SqlDbType.Float).Value = DBNull.Value
                    cmd.Parameters.Add("@EndTime", SqlDbType.Float).Value = DBNull.Value
                    cmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = ""


                    For Each Note In .Notes
                        With Note
                            cmd.Parameters("@NoteType").Value = Note.NoteType
                            ' The date columns get UTC values only when HasDateRange is set,
                            ' otherwise NULL. CObj gives both branches of If the common type
                            ' Object, so either a Date or DBNull can be assigned.
                            cmd.Parameters("@StartDateTimeUtc").Value = If(Note.HasDateRange, Note.StartDateTime.ToUniversalTime(), CObj(DBNull.Value))
                            cmd.Parameters("@EndDateTimeUtc").Value = If(Note.HasDateRange, Note.EndDateTime.ToUniversalTime(), CObj(DBNull.Value))
                            ' The time-of-day columns are Float and are filled only when
                            ' HasTimeRange is set, independently of the date range.
                            cmd.Parameters("@StartTime").Value = If(Note.HasTimeRange, Note.StartTime, CObj(DBNull.Value))
                            cmd.Parameters("@EndTime").Value = If(Note.HasTimeRange, Note.EndTime, CObj(DBNull.Value))
                            ' Note text that is Nothing is stored as an empty string, not as NULL.
                            cmd.Parameters("@Notes").Value = If(Note.Notes, "")
                        End With

                        Try
                            ' The first failed insert stops the loop, so later notes are not
                            ' attempted.
                            DatabaseMethods.ExecuteNonQueryRetry(cmd, 5, 250)
                        Catch ex As Exception
                            ReportError(String.Format(My.Resources.DatabaseResources.AddingNote0ToMediaItem1Text, Note.ToString, .MediaId),
                                        ex, silentmode, False)
                            Tracing.ExitMethod(DebugIndent, "failed to insert into MediaNotes")
                            Return False
                        End Try
                    Next

                End Using

            End If

        End With

        Tracing.ExitMethod(DebugIndent)
        Return True

    End Function

    ''' <summary>
    ''' Rewrites the MediaScheduling rows for one item inside the caller's transaction. It returns
    ''' False without touching the database when the item, its ItemScheduling, cn or tn is missing.
    ''' </summary>
    Friend Function WriteItemSchedulingInternal(mediaItem As MediaItem,
                                                cn As SqlClient.SqlConnection,
                                                tn As SqlClient.SqlTransaction,
                                                silentmode As Boolean) As Boolean
        Const MethodName As String = "WriteItemSchedulingInternal"
        Const DebugIndent As Integer = 5

        Tracing.EnterMethod(DebugIndent, , MethodName)

        If mediaItem?.ItemScheduling Is Nothing Then
            Tracing.ExitMethod(DebugIndent, "No Media Item/Scheduling object")
            Return False
        End If
        If cn Is Nothing OrElse tn Is Nothing Then
            Tracing.ExitMethod(DebugIndent, "missing cn/tn")
            Return False
        End If

        'delete any prior scheduling info for this item
        Using cmd As New SqlCommand("DELETE FROM MediaScheduling WHERE MediaId=@MediaId", cn, tn)
            cmd.Parameters.AddWithValue("@MediaId", mediaItem.MediaId)

            Try
                ' If the delete throws, the caller's transaction is rolled back here before False
                ' is returned, so the caller must not commit or reuse tn afterwards.
                Dim result = (DatabaseMethods.ExecuteNonQueryRetry(cmd, retryCount:=10) <> 0) '0 = fail
            Catch ex As Exception
                ReportError($"removing existing scheduling information for {mediaItem.Summary}", ex, silentmode)
                tn.Rollback()
                Tracing.ExitMethod(DebugIndent, "Failed")
                Return False
            End Try
        End Using


        ' The delete above has already run, so an item whose type cannot be scheduled loses any
        ' old scheduling rows, and the method still reports True.
        If Not mediaItem.IsItemTypeSchedulable Then
            Tracing.ExitMethod(DebugIndent, "Item Type does not have MediaScheduling")
            Return True
        End If

        AppendDebugLine($"Trying to update Media Item Scheduling for '{mediaItem.MediaId}'", DebugIndent)

        Dim sql As String =
        "INSERT INTO [MediaScheduling]
            ([MediaId],[StationId],[SchedulingItemType],[NumericValue],[NumericIntValue1],[NumericIntValue2],[NumericIntValue3],[NumericIntValue4],[NumericIntValue5],[NumericIntValue6],[NumericIntValue7],[StringValue])
     VALUES
            (@MediaId, @StationId, @SchedulingItemType, @NumericValue, @NumericIntValue1, @NumericIntValue2, @NumericIntValue3, @NumericIntValue4, @NumericIntValue5, @NumericIntValue6, @NumericIntValue7, @StringValue)
"

        Using cmd As New SqlCommand(sql, cn, tn)
            'prepare the command
            With cmd.Parameters
                ' Parameters are declared once with neutral defaults (station 0, numeric values 0,
                ' empty string) and are overwritten for each entry written below.
                .Add("@MediaId", SqlDbType.Int).Value = mediaItem.MediaId
                .Add("@StationId", SqlDbType.Int).Value = 0
                .Add("@SchedulingItemType", SqlDbType.Int).Value = CInt(MediaItemScheduling.SchedulingItemTypeEnum.DayHourSchedulingRestrictions)
                .Add("@NumericValue", SqlDbType.Float).Value = 0
                For i = 1 To 7
                    .Add("@NumericIntValue" & ToInvariantString(i), SqlDbType.Int).Value = 0
                Next
                .Add("@StringValue", SqlDbType.NVarChar).Value = ""
            End With

            Try
                ' Only entries that are inhibited or differ from their defaults get a row. An
                ' entry left at its defaults therefore has no row once the method finishes.
                For Each item In mediaItem.ItemScheduling.Values
                    With cmd.Parameters
                        .Item("@StationId").Value = item.StationId

                        ' only save the custom scheduling if the inhibit scheduling flag is checked
                        ' background and enable rotation, required duration, must play before/after have all been moved to ItemRotations.rotationQualifier
                        If item.SchedulingInhibited OrElse Not item.CheckIsSetToDefaults() Then
                            .Item("@SchedulingItemType").Value = MediaItemScheduling.SchedulingItemTypeEnum.DayHourSchedulingRestrictions

                            If item.Restrictions IsNot Nothing AndAlso item.Restrictions.HasSettings() Then
                                ' Restrictions are saved as JSON only when they have settings;
                                ' otherwise the column gets an empty string.
                                .Item("@StringValue").Value = JsonConvert.SerializeObject(item.Restrictions)
                            Else
                                .Item("@StringValue").Value = ""
                            End If

                            ' The inhibit flag is stored as 1 or 0 in NumericValue.
                            .Item("@NumericValue").Value = If(item.SchedulingInhibited, 1, 0)

                            ' DayHourRestrictions entries 1 to 7 map one to one onto
                            ' NumericIntValue1 to NumericIntValue7.
                            For i = 1 To 7
                                .Item("@NumericIntValue" & ToInvariantString(i)).Value = item.DayHourRestrictions.Item(i).GetDayHourRestrictionValue
                            Next

                            ' Every row written here has SchedulingItemType set to
                            ' DayHourSchedulingRestrictions.
                            DatabaseMethods.ExecuteNonQueryRetry(cmd, retryCount:=10)
                        End If
                    End With
                Next

                Tracing.ExitMethod(DebugIndent, "Success")
                Return True

            Catch ex As Exception
                ReportError($"adding new MediaItemScheduling {mediaItem.Summary} to database", ex, silentmode)
                Tracing.ExitMethod(DebugIndent, "Failed to write (with exception)")
                Return False

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists the recycled copies of a media item, one for each subfolder of its recycle folder
    ''' whose name parses as a date. A missing recycle path or folder gives an empty result, and so
    ''' does cancellation, which discards entries already collected. Entries are returned in
    ''' directory enumeration order, without sorting.
    ''' </summary>
    Public Function ReadMediaItemPreviousVersions(mediaId As Integer,
                                                  maxResultsCount As Integer?,
                                                  token As Threading.CancellationToken) As ObjectResult(Of List(Of DeletedItemInfo))

        ' No date is passed, so this is the item's recycle root. createPath is False, so nothing
        ' is created on disk.
        Dim mediaItemDeleteRootPath = GetMediaItemRecyclePath(mediaId, Nothing, False, True)
        If String.IsNullOrWhiteSpace(mediaItemDeleteRootPath) Then
            Return New ObjectResult(Of List(Of DeletedItemInfo))
        End If

        Dim cdr = CheckDirectoryIsValid(mediaItemDeleteRootPath, True)
        If cdr <> CheckDirectoryResultsEnum.DirectoryExists Then
            Return New ObjectResult(Of List(Of DeletedItemInfo))
        End If

        Dim nextItem As New List(Of DeletedItemInfo)

        Try
            For Each deleteRootFolder In Directory.EnumerateDirectories(mediaItemDeleteRootPath)
                If token.IsCancellationRequested Then Return New ObjectResult(Of List(Of DeletedItemInfo))

                Dim dateDeleted = ParseDate(Path.GetFileName(deleteRootFolder))
                ' Folder names that parse without a time zone are taken to be UTC already; Local
                ' and Utc values are converted to UTC.
                If dateDeleted > Date.MinValue Then 'if the path is not in a date format will return nothing
                    If dateDeleted.Kind = DateTimeKind.Unspecified Then
                        dateDeleted = DateTime.SpecifyKind(dateDeleted, DateTimeKind.Utc)
                    Else
                        dateDeleted = dateDeleted.ToUniversalTime
                    End If

                    Dim di As New DeletedItemInfo With {.DeletionDateUtc = dateDeleted, .Path = deleteRootFolder}

                    Try
                        ' Only the first top-level XML file is read. If it is missing, invalid or
                        ' throws, SimpleTitle stays unset, but the entry is still added below.
                        Dim f = Directory.GetFiles(deleteRootFolder, "*.xml", SearchOption.TopDirectoryOnly).FirstOrDefault
                        ' FirstOrDefault returns Nothing when there is no file, and in VB string
                        ' comparison Nothing equals "", so this test fails for both.
                        If f > "" Then
                            Dim newItem As New MediaItem(mediaId)
                            If newItem.SetXml(XDocument.Load(f)?.FirstNode, True) Then
                                di.SimpleTitle = newItem.SimpleTitle(True)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    nextItem.Add(di)
                    ' The limit is checked after each add. For example, a limit of 3 stops after
                    ' the third entry, while a limit of 0 or less still returns one entry because
                    ' 1 >= 0 ends the loop.
                    If maxResultsCount.HasValue AndAlso nextItem.Count >= maxResultsCount.Value Then
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ' An enumeration error is reported silently, and the entries collected before it are
            ' still returned.
            ReportError($"checking the folder '{mediaItemDeleteRootPath}' for recycled media items", ex, True)
        End Try

        Return New ObjectResult(Of List(Of DeletedItemInfo))(nextItem)
    End Function


    Private Function GetMediaItemRecyclePath(mediaId As Integer,
                                             recycleDateUtc As Date?,
                                             createPath As Boolean,
                                             silentMode As Boolean) As String
        Dim strPath As New Text.StringBuilder(GetMediaItemBasePath(mediaId, LocationTypeEnum.LocalPrimary))
        If strPath.Length = 0 Then
            Return ""
        End If

        strPath.Append("\Recycle")
        strPath.Append("\" & GetMediaItemFileTitle(mediaId))

        If recycleDateUtc.HasValue Then
            ' The time uses hyphens instead of colons so that it is valid as a folder name.
            ' Because the value is converted to UTC first, the K specifier writes "Z".
            strPath.Append("\" & recycleDateUtc.Value.ToUniversalTime.ToString("yyyy-MM-ddTHH-mm-ssK"))
        End If

        If strPath.ToString = "" Then
            Return ""
        End If

        If createPath Then
            Try
                ' CreateDirectory also creates any missing parent folders and succeeds when the
                ' folder already exists.
                Call Directory.CreateDirectory(strPath.ToString)
                Return strPath.ToString
            Catch ex As Exception
                ReportError(
                    String.Format(My.Resources.DatabaseResources.CreatingFolderToRecycleMediaId0IntoText, mediaId),
                    ex, silentMode, False)
                Return ""
            End Try
        Else
            Return strPath.ToString
        End If

    End Function

End Class
