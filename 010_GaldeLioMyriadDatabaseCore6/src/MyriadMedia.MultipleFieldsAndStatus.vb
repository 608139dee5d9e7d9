' Writes selected fields of one media item and reads an item's status, each method opening its own
' database connection from _MyriadDatabase and disposing it before returning. The write updates
' the Media table and then the MediaCopyright table, each only when the change flags on
' WriteMultipleFieldsClass ask for it. Both status reads hand a prepared command to
' ReadItemStatusInternalAsync and differ only in the key used and in what they return. Every
' method logs entry and exit through ___BRDebug and reports errors through ReportError instead of
' letting them escape, returning False, Nothing or a failed result.
Imports Azure.Identity
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Common
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports Newtonsoft.Json

Partial Public Class MyriadMedia
    Implements Media.IMedia, ComponentModel.INotifyPropertyChanged

#Region "Table Writes"


    ''' <summary>
    ''' Write an Item to the database. Field are specified / returned byref
    ''' </summary>
    ''' <param name="mediaId"></param>
    ''' <param name="params"></param>
    ''' <param name="silentMode">if true won;t throw exception if issue</param>
    ''' <returns>true if worked</returns>
    Public Async Function WriteItemMultipleFieldsAsync(mediaId As Integer, params As WriteMultipleFieldsClass, silentMode As Boolean) As Task(Of Boolean)

        ' With no params there is nothing to write, so it returns before EnterMethod2 and logs one
        ' line instead of an enter/exit pair.
        If params Is Nothing Then
            ___BRDebug.Append("Enter:Exit WriteItemMultipleFieldsAsync as no Params", DebugMode.Function, DebugIndent.None)
            Return False
        End If

        ___BRDebug.EnterMethod2(DebugMode.Function, String.Format("mediaId {0}, {1}, silentMode:{2}", mediaId, params.ToString(), silentMode))

        Try
            Using dbConn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                'This part is for the Media table
                If params.HasItemChanges Then
                    ' LastModifiedDateUtc is always refreshed, and the optional columns are
                    ' appended behind it. For example, with only HasFirstReleaseYear set the text
                    ' becomes "UPDATE Media SET LastModifiedDateUtc=GETUTCDATE() ,
                    ' FirstReleaseYear=@firstReleaseYear WHERE ((MediaId=@mediaId))".
                    Dim updateSQL = "UPDATE Media SET LastModifiedDateUtc=GETUTCDATE() "
                    If params.HasFirstReleaseYear Then updateSQL &= ", FirstReleaseYear=@firstReleaseYear"
                    If params.HasMusicBrainzId Then updateSQL &= ", MusicBrainzId=@MusicBrainzId"
                    updateSQL &= " WHERE ((MediaId=@mediaId))"

                    Using command As New SqlClient.SqlCommand(updateSQL, dbConn)
                        command.Parameters.AddWithValue("@mediaId", mediaId)

                        ' Parameters are added under the same flags that put their placeholders
                        ' into the SQL, so the command never carries a placeholder without a
                        ' value.
                        If params.HasFirstReleaseYear Then
                            command.Parameters.AddWithValue("@firstReleaseYear", params.FirstReleaseYear)
                        End If

                        If params.HasMusicBrainzId Then
                            ' A blank or whitespace-only MusicBrainzId is written as DBNull, which
                            ' clears the column instead of storing an empty string.
                            command.Parameters.AddWithValue("@MusicBrainzId", If(Not String.IsNullOrWhiteSpace(params.MusicBrainzId), params.MusicBrainzId, DBNull.Value))
                        End If

                        Try
                            ___BRDebug.Append($"updated {Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)} rows", DebugMode.Function, DebugIndent.None)
                        Catch ex As Exception
                            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.UpdatingMultipleDataFields0ForMediaItem1Text, params.ToString(), mediaId), ex, silentMode, False)
                            ___BRDebug.ExitMethod2(DebugMode.Function, "failed")
                            Return False
                        End Try

                    End Using

                End If

                'This part is for the MediaCopyright table
                If params.HasCopyrightChanges Then
                    ' The parameter set is shared by the UPDATE and the fallback INSERT. @ISRC is
                    ' always added, with Nothing sent as "", even when the UPDATE text does not
                    ' reference it.
                    Dim addParams = Sub(cmd As SqlClient.SqlCommand, isInsert As Boolean)
                                        cmd.Parameters.AddWithValue("@MediaId", mediaId)
                                        cmd.Parameters.AddWithValue("@StartOffset", params.StartOffset)
                                        cmd.Parameters.AddWithValue("@ISRC", If(params.ISRC, ""))
                                    End Sub

                    ' ISRC is only overwritten when HasISRC is set, so a StartOffset-only change
                    ' keeps the stored ISRC.
                    Dim sql = "UPDATE [MediaCopyright] SET [MediaId] = @MediaId,[StartOffset]=@StartOffset"

                    If params.HasISRC Then sql &= ",[ISRC] = @ISRC"

                    sql &= " WHERE [MediaId]=@MediaId"

                    Using command As New SqlClient.SqlCommand(sql, dbConn)
                        addParams(command, False)
                        Try
                            ' Zero affected rows means no MediaCopyright row exists yet for this
                            ' item, so the row is created instead. This makes the pair an
                            ' update-or-insert.
                            If command.ExecuteNonQuery() = 0 Then 'if no rows affected, insert instead
                                ___BRDebug.Append("No UPDATE, so INSERTing", DebugMode.Function, DebugIndent.None)

                                ' Unlike the UPDATE, the INSERT always includes ISRC. A new row
                                ' gets params.ISRC or "" whether or not HasISRC is set.
                                Dim sqlInsert = "INSERT INTO [MediaCopyright] ([MediaId],[StartOffset]"
                                'fields to insert
                                sqlInsert &= ",[ISRC]"
                                sqlInsert &= ")"
                                'values
                                sqlInsert &= " VALUES (@MediaId,@StartOffset"
                                sqlInsert &= ",@ISRC"

                                sqlInsert &= ")"

                                Using commandInsert As New SqlClient.SqlCommand(sqlInsert, dbConn)
                                    addParams(commandInsert, True)
                                    Try
                                        ___BRDebug.Append(DatabaseMethods.ExecuteNonQueryRetry(commandInsert, 5, 250) & " INSERTed", DebugMode.Function, DebugIndent.None)
                                    Catch ex As Exception
                                        ' If the insert fails, the Media table update above has
                                        ' already been applied and stays in place.
                                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.AddingCopyrightDetailsToMediaItem0Text, mediaId), ex, silentMode, False)
                                        ___BRDebug.ExitMethod("failed to insert into MediaCopyright")
                                        Return False
                                    End Try
                                End Using
                            End If
                        Catch ex As Exception
                            ' This catches failures of the UPDATE itself. Insert failures are
                            ' handled and returned from the inner catch, so they never reach this
                            ' block.
                            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.UpdatingMediaItemsCopyrightDetailsInDatabase0Text, mediaId), ex, silentMode, False)
                            ___BRDebug.ExitMethod("failed to write copyright")
                            Return False
                        End Try

                    End Using
                End If

            End Using
            ' True is returned only after both optional sections succeeded or were skipped. A
            ' params object with no change flags still opens a connection and returns True.
            ___BRDebug.ExitMethod2(DebugMode.Function, "Success")
            Return True
        Catch ex As Exception
            ' This catches a failed connection open and any exception thrown outside the inner try
            ' blocks, such as while building parameters.
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToUpdateMultipleDataFields0ForMediaItem1Text, params.ToString(), mediaId), ex, silentMode, False)
            ___BRDebug.ExitMethod2(DebugMode.Function, "failed")
            Return False
        End Try

    End Function

#End Region

#Region "Media Status"
    ''' <summary>
    ''' Part of PH10 7549. So you can edit songs from the database more easily
    ''' </summary>
    ''' <param name="mediaId"></param>
    ''' <param name="silentMode"></param>
    ''' <returns></returns>
    Public Async Function ReadItemStatusAsync(mediaId As Integer, silentMode As Boolean) As Task(Of ReadItemStatusResult)
        ' Unlike the Guid overload, this one takes a silentMode argument and unwraps the result,
        ' so callers cannot tell "not found" from "failed" by anything other than Nothing.
        ___BRDebug.EnterMethod2(DebugMode.Function, $"mediaId {mediaId}, silentMode {silentMode}")
        Try
            Using dbConn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                Using command As New SqlClient.SqlCommand(READ_ITEM_STATUS_SQL, dbConn)
                    command.Parameters.AddWithValue("@mediaId", mediaId)
                    Dim objRes = Await ReadItemStatusInternalAsync(command)

                    ___BRDebug.ExitMethod2(DebugMode.Function, If(objRes?.ToString(), ""))
                    ' If the internal read returns Nothing, the null-conditional yields Nothing
                    ' instead of throwing.
                    Return objRes?.Result

                End Using

            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadStatusForMediaItem0Text, mediaId), ex, silentMode, False)
            ___BRDebug.ExitMethod2(DebugMode.Function, "failed")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns a Status for this Item Guid. Going to use this for the PH10 project, so that if 2 people are editing the same 
    ''' Item at once the other user gets warned the file will be overwritten when they save
    ''' </summary>
    ''' <param name="itemGuid"></param>
    ''' <returns></returns>
    Public Async Function ReadItemStatusAsync(itemGuid As Guid, includeDeleted As Boolean) As Task(Of ObjectResult(Of ReadItemStatusResult))
        ___BRDebug.EnterMethod2(DebugMode.Function, $"itemGuid {itemGuid}")
        ' An empty Guid is rejected without touching the database, returning a result that carries
        ' only a FailMessage.
        If itemGuid = Guid.Empty Then
            ___BRDebug.ExitMethod2(DebugMode.Function, "no itemGuid provided, returning nothing")
            Return New ObjectResult(Of ReadItemStatusResult) With {.FailMessage = My.Resources.DatabaseResources.NoItemGuidProvidedText}
        End If

        Try
            Using dbConn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                ' LEFT OUTER JOIN keeps items that have no ItemTitles row, returning a null
                ' ItemTitle instead of dropping the item.
                Dim sql As String = "Select TOP 1 ItemTitles.ItemTitle, Media.ItemStatus,Media.ItemStatusReference,Media.MediaId,Media.[Length], Media.LastModifiedDateUtc 
FROM [Media] LEFT OUTER JOIN ItemTitles ON Media.ItemTitleId=ItemTitles.ItemTitleId
WHERE Media.Guid=@Guid"

                ' The IS NULL branch is needed because a comparison with <> is unknown for NULL in
                ' SQL. Without it, items with no status would be excluded along with the filtered
                ' status.
                If Not includeDeleted Then sql &= " AND (ItemStatus is NULL or ItemStatus<>@NotItemStatus)"

                Using command As New SqlClient.SqlCommand(sql, dbConn)
                    command.Parameters.AddWithValue("@Guid", itemGuid)

                    'PH10 7124 Ignore Deleted Items if we are not looking at them here for some reason
                    If Not includeDeleted Then command.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768

                    ' Unlike the mediaId overload, the whole result object is returned, so its
                    ' failure details reach the caller.
                    Dim objRes = Await ReadItemStatusInternalAsync(command)

                    ___BRDebug.ExitMethod2(DebugMode.Function, If(objRes?.ToString(), ""))
                    Return objRes

                End Using

            End Using
        Catch ex As Exception
            ' ReportError is always called with True for its silentMode argument here, and its
            ' returned message is packed into the failed result together with the exception.
            Dim msg = ___BRDebug.ReportError($"opening a connection to the database to read the status for Media item {itemGuid}", ex, True, False)
            ___BRDebug.ExitMethod2(DebugMode.Function, "failed")
            Return New ObjectResult(Of ReadItemStatusResult)(msg, ex)
        End Try
    End Function
#End Region

End Class
