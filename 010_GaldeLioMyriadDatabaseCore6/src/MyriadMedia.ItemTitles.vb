' Maintains item titles in the Media database by removing titles that no Media row points to,
' reading the items filed under a title, and merging several titles into one. Merging drives the
' other two steps: for each source title it reads that title's items, moves each item onto the
' destination title, then deletes the emptied source title. Each database call opens its own
' connection through _MyriadDatabase and reports failures through ReportError. Failures come back
' inside the returned result objects rather than being thrown.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia
    Implements IMedia, INotifyPropertyChanged



#Region "ItemTitle Functions"


    ''' <summary>
    ''' Returns the number of ItemTitles rows removed, as counted by ExecuteNonQueryAsync; on
    ''' failure it returns 0 with the exception and a reported message attached.
    ''' </summary>
    Public Async Function DeleteAllUnusedItemTitlesAsync() As Task(Of IntegerResult)
        Try
            Using ConnectionMedia = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using deleteUnusedItems As New SqlCommand("DELETE FROM ItemTitles WHERE (ItemTitleId NOT IN (SELECT ItemTitleId FROM Media))", ConnectionMedia)
                    Try
                        Dim cnt = Await deleteUnusedItems.ExecuteNonQueryAsync
                        Return New IntegerResult(cnt)
                    Catch ex As Exception
                        Dim FailMessage = ReportError("deleting the unused Item Titles", ex, True)
                        Return New IntegerResult(0, ex) With {.FailMessage = FailMessage}
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ' This outer catch covers failures while opening the connection, kept apart from query
            ' failures so the reported message names the step that failed.
            Dim FailMessage = ReportError("getting a connection to the database to delete unused Item Titles", ex, True, False)
            Return New IntegerResult(0, ex) With {.FailMessage = FailMessage}
        End Try

    End Function


    ''' <summary>
    ''' Merge all items from all item Titles into a single item title
    ''' </summary>
    ''' <returns>number of titles changed</returns>
    Public Async Function MergeItemTitlesAsync(itemTitleIds As List(Of ItemTitleInfo), destinationItemTitleInfo As ItemTitleInfo) As Task(Of IntegerResult)

        ' Counts items moved across all source titles, and every early return passes it back
        ' because work already written is not undone. Example: source A has 3 items and source B
        ' has 2, and the second write in B fails; the result is 4, and A is already deleted.
        Dim TotalChanged As Integer = 0
        For Each itemTitleInfo In itemTitleIds

            If itemTitleInfo.ItemTitleId = destinationItemTitleInfo.ItemTitleId Then
                ' don't move it to its own sibling
                Continue For
            End If
            Dim itemsResult = Await ReadItemsByItemTitleAsync(itemTitleInfo.ItemTitleId)
            ' A failed read leaves Result empty, so the merge stops before changing anything under
            ' this title.
            If itemsResult?.Result Is Nothing Then
                ' DATABASE ERROR
                Return New IntegerResult(TotalChanged) With {.FailMessage = itemsResult?.FailMessage}
            End If

            For Each item In itemsResult.Result
                ' Name and id are both switched so the item matches the destination title; a False
                ' from WriteItem ends the merge at this item.
                item.ItemTitle = destinationItemTitleInfo.ItemTitle
                item.ItemTitleId = destinationItemTitleInfo.ItemTitleId
                If Not WriteItem(item, MediaItemAdditionalInfoEnum.None, WriteMediaItemFlags.WriteMetadataToFile) Then
                    Return New IntegerResult(TotalChanged) With {.FailMessage = String.Format(My.Resources.DatabaseResources.ChangeItemtitleCouldNotBeWrittenTo0Text, item.ToString())}

                    ' DATABASE ERROR
                Else
                    TotalChanged += 1
                End If
            Next
            ' The source title is deleted only after all its items were moved; any non-empty
            ' failure text stops the merge, returning the delete's failure with the running count.
            Dim deleteResult = Await DeleteItemTitleAsync(itemTitleInfo.ItemTitleId)
            If deleteResult?.FailOrExceptionMessage > "" Then
                ' DATABASE ERROR
                Return New IntegerResult(deleteResult) With {.Result = TotalChanged}
            End If
        Next
        Return New IntegerResult(TotalChanged)

    End Function


    Public Async Function ReadItemsByItemTitleAsync(itemTitleId As Integer) As Task(Of ObjectResult(Of MediaItems))
        Try
            Using ConnectionMedia = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim readMediaIds = "SELECT Media.MediaId FROM [Media]  Where ItemTitleId=@ItemTitleId"
                Using command As New SqlCommand(readMediaIds, ConnectionMedia)
                    command.Parameters.AddWithValue("@ItemTitleId", itemTitleId)
                    Dim mediaIds As New List(Of Integer)
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync
                        Dim id As Integer
                        Do While Await reader.ReadAsync
                            id = SafeItem(Of Integer)(reader, "MediaId", 0)
                            ' Rows whose MediaId reads as 0 or less are left out.
                            If id > 0 Then
                                ' Add the ID to the list if it is greater than 0
                                mediaIds.Add(id)
                            End If

                        Loop
                    End Using

                    ' Check if mediaIds is empty, if so, early exit and return an empty ObjectResult
                    If mediaIds.Count = 0 Then
                        Return New ObjectResult(Of MediaItems)(New MediaItems())
                    End If
                    ' The connection stays open until ReadItemsAsync completes, because the
                    ' awaited return happens inside the Using blocks.
                    Return Await ReadItemsAsync(mediaIds, 0, False, MediaItemAdditionalInfoEnum.None)

                End Using
            End Using
        Catch ex As Exception
            ' Any exception in this method, whether from the connection, the id query or
            ' ReadItemsAsync, is reported here and returned with the exception attached.
            Dim FailMessage = ReportError("getting a connection to the database to read ItemTitle information", ex, True, False)
            Return New ObjectResult(Of MediaItems)(ex) With {.FailMessage = FailMessage}
        End Try
    End Function


#End Region
End Class
