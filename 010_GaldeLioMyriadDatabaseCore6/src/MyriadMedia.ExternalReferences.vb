' Reads, writes and proposes the external reference stored on media rows. Each database method
' opens its own connection and builds a parameterised command. Failures are reported through the
' debug reporter, with silentMode passed on, instead of being thrown. The read returns Nothing on
' error and a list otherwise. The write returns a success flag. The suggestion method asks the
' media layer's lookup by reference about one candidate string at a time until it finds one that
' is free or already belongs to the item.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia
    Implements IMedia, System.ComponentModel.INotifyPropertyChanged

#Region "SetItemExternalReference"

    ''' <summary>
    '''     Read a list of mediaIds associated with a given ExternalReference
    ''' </summary>
    ''' <param name="externalReference"></param>
    ''' <returns>Nothing for error, an empty list for not found</returns>
    Public Async Function ReadMediaIdsByExternalReferenceAsync(externalReference As String, ignoreMediaId As Integer?, silentMode As Boolean) As Task(Of List(Of Integer))
        ___BRDebug.EnterMethod2(DebugMode.Media, $"externalReference '{externalReference}', silentMode {silentMode}")
        ' A blank or whitespace reference returns an empty list without a database call, so
        ' callers get the same result as "not found" rather than the Nothing that signals an
        ' error.
        If String.IsNullOrWhiteSpace(externalReference) Then
            ___BRDebug.ExitMethod2(DebugMode.Media, "No externalReference supplied")
            Return New List(Of Integer)
        End If

        'Read the values from the db
        Try
            Using objSQLConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim strCommand As String = "SELECT MediaID FROM Media WHERE Media.ExternalReference=@ExternalReference "
                ' The exclusion clause and its parameter are both added only when ignoreMediaId
                ' has a value, which lets a caller ask whether any other item shares the
                ' reference.
                If ignoreMediaId IsNot Nothing Then
                    strCommand &= " AND Media.MediaId<>@ignoreMediaId"
                End If
                strCommand &= " ORDER BY MediaId"
                Using objSQLCommand As New SqlCommand(strCommand, objSQLConnection)
                    objSQLCommand.Parameters.AddWithValue("@externalReference", externalReference)
                    If ignoreMediaId IsNot Nothing Then
                        objSQLCommand.Parameters.AddWithValue("@ignoreMediaId", ignoreMediaId.Value)
                    End If
                    ' This inner Try is separate from the connection Try, so query failures and
                    ' connection failures each report their own message; both return Nothing.
                    Try
                        Dim result As New List(Of Integer)
                        Using objSQLDataReader As SqlDataReader = Await objSQLCommand.ExecuteReaderAsync()
                            Do While Await objSQLDataReader.ReadAsync
                                ' A missing or null MediaId comes back as 0 and is skipped by the
                                ' check below, so only positive ids are added to the result.
                                Dim intRes As Integer = SafeItem(Of Integer)(objSQLDataReader, "MediaId", 0)
                                If intRes > 0 Then
                                    result.Add(intRes)
                                End If
                            Loop
                        End Using
                        ___BRDebug.ExitMethod2(DebugMode.Media, $"found {result.Count} items")
                        Return result
                    Catch ex As Exception
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingMediaIdsForMediaItemWithExternalReference0Text, externalReference), ex, silentMode, False)
                        ___BRDebug.ExitMethod2(DebugMode.Media, "Failed")
                        Return Nothing
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadMediaIdsForMediaItemsWithExternalReference0Text, externalReference), ex, silentMode, False)
            ___BRDebug.ExitMethod2(DebugMode.Media, "failed")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    '''     Set a given ExternalReference for a given mediaId
    ''' </summary>
    ''' <param name="mediaId"></param>
    ''' <param name="externalReference"></param>
    ''' <returns>TRUE for success</returns>
    Public Async Function SetItemExternalReferenceAsync(mediaId As Integer, externalReference As String, silentMode As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Media, $"mediaId {mediaId}, externalReference {externalReference}, silentMode {silentMode}")

        Try
            Using objSQLConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim strCommand As String = "UPDATE Media " & vbCrLf &
                        "SET ExternalReference=@ExternalReference, LastModifiedDateUtc=GETUTCDATE() " & vbCrLf &
                        "WHERE ((MediaId=@mediaId) " & vbCrLf &
                        ")"
                Using objSQLCommand As New SqlCommand(strCommand, objSQLConnection)
                    objSQLCommand.Parameters.AddWithValue("@mediaId", mediaId)
                    ' A blank or whitespace reference is written as database NULL, which clears
                    ' the reference instead of storing an empty string.
                    objSQLCommand.Parameters.AddWithValue("@ExternalReference", If(String.IsNullOrWhiteSpace(externalReference), CType(DBNull.Value, Object), externalReference))
                    Try
                        ' The update goes through the retrying executor with arguments 5 and 250.
                        ' The returned row count is only logged, so the method returns True even
                        ' when no row matched mediaId.
                        Dim intCt As Integer = Await ExecuteNonQueryRetryAsync(objSQLCommand, 5, 250)
                        ___BRDebug.ExitMethod2(DebugMode.Media, $"updated {intCt} rows")
                        Return True
                    Catch ex As Exception
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SettingExternalReferenceForMediaItem0To1Text, mediaId, externalReference), ex, silentMode, False)
                        ___BRDebug.ExitMethod2(DebugMode.Media, "Failed")
                        Return False
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSetExternalReferenceForMediaItem0To1Text, mediaId, externalReference), ex, silentMode, False)
            ___BRDebug.ExitMethod2(DebugMode.Media, "failed")
            Return False
        End Try
    End Function

#End Region

#Region "GetSuggestedUniqueExternalReference"

    ''' <summary>
    '''     Suggest an ExternalReference for a given MediaItem that is unique
    ''' </summary>
    ''' <param name="item"></param>
    Public Async Function GetSuggestedUniqueExternalReferenceAsync(item As MediaItem) As Task(Of String)
        ' A null item gives no suggestion at all.
        If item Is Nothing Then Return Nothing
        Dim strSuggestedRef As String = item.GetSuggestedExternalReference()
        Dim intCt As Integer = 0
        Dim strTestExtRef As String = strSuggestedRef
        ' The candidates are the base suggestion, then the base with "-1", "-2" and so on up to
        ' "-10000". For example, if "ABC" belongs to another item and "ABC-1" is unused, "ABC-1"
        ' is returned. If all 10001 candidates are taken, the loop ends and Nothing is returned.
        While intCt <= 10000
            Dim intMediaId As Integer = Await _MyriadDatabase.Media.FindMediaIdByExternalReferenceAsync(strTestExtRef, True)
            ' A result of 0 is treated as no item holding the candidate, so the candidate is free.
            If intMediaId = 0 Then Return strTestExtRef
            ' A candidate already held by this same item is also accepted, so re-suggesting for an
            ' item keeps its current reference instead of adding a suffix.
            If intMediaId = item.MediaId Then Return strTestExtRef
            intCt += 1
            ' ToInvariantString keeps the numeric suffix free of culture-specific formatting.
            strTestExtRef = strSuggestedRef & "-" & ToInvariantString(intCt)
        End While
        Return Nothing
    End Function

#End Region

End Class
