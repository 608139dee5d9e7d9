' Manages scheduled future moves for media items and makes sure the shared jump set file exists.
' The delete and read methods each open a fresh database connection for the call. They record
' progress in __DebugText, turn exceptions into failed results with ReportError feedback, and call
' ExitMethod in their Finally blocks. CheckCreateDefaultsAsync works only with the file under the
' media location and returns exceptions without reporting them. Every method returns a
' BooleanResult or ObjectResult, so callers check success rather than catch exceptions.
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.Common6.SharedMethods
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Media

Partial Public Class MyriadMedia

#Region "Future Moves"


    ''' <summary>
    ''' deletes the future move for the media item
    ''' </summary>
    Public Async Function DeleteMediaItemFutureMoveAsync(reference As Integer, mediaId As Integer, updateLastModifiedDate As Boolean) As Task(Of BooleanResult)
        Try
            __DebugText = String.Format("Reference={0}", reference)
            ' A zero or negative reference fails before any connection is opened, but the return
            ' still passes through Finally, so ExitMethod runs.
            If reference <= 0 Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.InvalidMediaItemFutureMoveReferenceText}
            Using _Connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using _Command As New SqlCommand("DELETE FROM [MediaFutureMoves] WHERE [Reference]=@Reference", _Connection)
                    _Command.Parameters.Add("@Reference", Data.SqlDbType.Int).Value = reference
                    Dim RowsUpdated As Integer = Await _Command.ExecuteNonQueryAsync
                    ' A reference that matches no row, such as one already deleted, counts as a
                    ' failure, and the last-updated date is not written.
                    Dim OK As Boolean = RowsUpdated > 0
                    If OK = False Then
                        __DebugText = String.Format("No rows deleted for Reference {0}", reference)
                    ElseIf updateLastModifiedDate Then
                        ' The last-updated write happens only after a row was really deleted and
                        ' only when the caller asks for it, so mediaId is used only in that case.
                        Await WriteItemLastUpdatedAsync(mediaId, Date.UtcNow, True)
                    End If
                    ' The event is tracked whether or not a row was deleted.
                    _MyriadDatabase.MetricsWatcher.TrackEvent("DeleteMediaItemFutureMoveAsync")
                    __DebugText = If(OK, "OK", "Failed")
                    Return New BooleanResult(OK) With {.FailMessage = If(OK, Nothing, My.Resources.DatabaseResources.NoRowsWereDeletedText)}
                End Using
            End Using
        Catch ex As Exception
            ' The text from ReportError becomes the FailMessage, and the exception itself also
            ' travels in the result.
            Dim Feedback As String = ReportError("deleting a media item future move from the Database", ex, True, False)
            Return New BooleanResult(ex) With {.FailMessage = Feedback}
        Finally
            ExitMethod()
        End Try
    End Function

    ''' <summary>
    ''' checks that the default sets are created
    ''' </summary>
    Public Async Function CheckCreateDefaultsAsync(newDatabase As Boolean) As Task(Of BooleanResult)
        Try
            ' Without a database object, no file location is available, so the method fails before
            ' touching the disk.
            If _MyriadDatabase Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}

            'the shared jump locations (common to all stations)

            Await Task.CompletedTask
            Dim CreateJump As New Jump.MediaItemJumpSet(DbCoreShared.MediaItemJumpSetTypeEnum.Shared)

            Dim JumpSet As String = IO.Path.Combine(_MyriadDatabase.FileLocations.Media, "JumpSets.xml")
            ' The folder is created first so that a later save of the defaults has somewhere to
            ' write.
            If Not Global.GaldeLio.SharedMethods.CreateDirectory(IO.Path.GetDirectoryName(JumpSet), True) Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.FailedToCheckCreateSharedJumpLocationText}

            ' An existing jump set that loads is kept unchanged, and the seven default entries are
            ' written only when loading fails.
            If Not CreateJump.LoadFromFile(JumpSet) Then
                CreateJump.Items.Add(New Jump.MediaJumpItemViewModel(1, "Links", "Link32Image"))
                CreateJump.Items.Add(New Jump.MediaJumpItemViewModel(1500, "Sweepers", "PlusOrange32Image"))
                CreateJump.Items.Add(New Jump.MediaJumpItemViewModel(2000, "Adverts", "Advert32Image"))
                CreateJump.Items.Add(New Jump.MediaJumpItemViewModel(4000, "Personal", "Person32Image"))
                CreateJump.Items.Add(New Jump.MediaJumpItemViewModel(6000, "VoiceLinks", "VoiceLink32Image"))
                CreateJump.Items.Add(New Jump.MediaJumpItemViewModel(8000, "News", "News32Image"))
                CreateJump.Items.Add(New Jump.MediaJumpItemViewModel(10000, "Songs", "Song32Image"))
                Dim FeedbackResult As BooleanResult = CreateJump.SaveToFile(CreateJump.Filename)
                ' A save that reports any failure or exception text is passed straight back, and a
                ' Nothing result compares as empty and counts as success.
                If FeedbackResult?.FailOrExceptionMessage > "" Then Return FeedbackResult
            End If

            CreateJump = Nothing
            Return New BooleanResult(True)
        Catch ex As Exception
            ' Exceptions here are returned as they are, without ReportError or ExitMethod.
            Return New BooleanResult(ex)
        End Try
    End Function


    ''' <summary>
    ''' gets the pending media item future moves that need processed
    ''' </summary>
    ''' <param name="attributeStationId">optionally filter by station</param>
    Public Async Function ReadPendingStationMediaItemFutureMovesAsync(attributeStationId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove)))
        Dim ItemsList As New List(Of MediaItemFutureMove)
        Try
            __DebugText = String.Format("AttributesStationId={0}", attributeStationId)
            Using _Connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                Dim Select1 As New StringBuilder
                Select1.Append("SELECT [Reference],[MediaId],[StationId],[Description],[Settings],[MoveDateTimeUtc],[MovePlays],[Status] ")
                Select1.Append("FROM [MediaFutureMoves] WHERE ")
                ' Only moves triggered by a date or a play count are pending, so rows with neither
                ' trigger are never returned.
                Select1.Append("([MoveDateTimeUtc] IS NOT NULL OR [MovePlays] IS NOT NULL) ")

                Select1.Append("AND [Status]=@Status ")
                If attributeStationId.HasValue Then Select1.Append("AND [StationId]=@StationId ")

                'to help process play out moves, place the play out moves at the top and order by plays
                Select1.Append("ORDER BY CASE WHEN MovePlays IS NOT NULL THEN 0 ELSE 1 END, CASE WHEN MovePlays IS NOT NULL THEN MovePlays END, CASE WHEN MovePlays IS NULL AND MoveDateTimeUtc IS NULL THEN 1 ELSE 0 END, CASE WHEN MovePlays IS NULL THEN MoveDateTimeUtc END, Reference;")

                Using _Command As New SqlCommand(Select1.ToString, _Connection)
                    ' The StationId parameter is added only when the matching filter was added to
                    ' the SQL, so the text and parameters stay in step.
                    If attributeStationId.HasValue Then _Command.Parameters.Add("@StationId", Data.SqlDbType.Int).Value = attributeStationId.Value
                    ' Status 0 is the only status read as pending.
                    _Command.Parameters.Add("@Status", Data.SqlDbType.Int).Value = 0
                    Dim myReader As SqlDataReader = Await _Command.ExecuteReaderAsync()
                    Using myReader
                        Do While Await myReader.ReadAsync
                            Dim Item As MediaItemFutureMove = FillMediaItemFutureMoveFromReader(myReader)
                            ' Rows that fill to Nothing are skipped, so the count can be lower
                            ' than the number of rows read.
                            If Item IsNot Nothing Then ItemsList.Add(Item)
                        Loop
                    End Using
                End Using
            End Using
            __DebugText = String.Format("Found {0} future moves", ItemsList.Count)
            Return New ObjectResult(Of List(Of MediaItemFutureMove))(ItemsList)
        Catch ex As Exception
            Dim Feedback As String = ReportError("reading media item future moves from the Database", ex, True)
            ' Any items read before the exception are dropped, and only the failure is returned.
            Return New ObjectResult(Of List(Of MediaItemFutureMove))(ex) With {.FailMessage = Feedback}
        Finally
            ExitMethod()
        End Try

    End Function


#End Region


End Class
