' Reads data linked to one artist from the SQL database and wraps each outcome in an ObjectResult.
' Each method opens its own connection, runs a query with the artist id as a parameter, and
' reports any exception through ReportError as a failed result rather than throwing.
' ReadItemsByArtistAsync gathers media ids from MediaArtists and passes them to ReadItemsAsync.
' ReadArtistExternalInfoAsync builds ArtistExternalInfo objects from ArtistsExternalInfo rows,
' using a retrying reader and a cancellation token.
Imports System.Data.SqlClient

Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Threading
Imports System.Text
Imports System.Data

Partial Public Class MyriadMedia
    Implements IMedia, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Create a list of ID of Media items using a specific Artist
    ''' </summary>
    Public Async Function ReadItemsByArtistAsync(artistId As Integer) As Task(Of ObjectResult(Of MediaItems))
        Const DebugThis = True
        ' The entry trace here pairs with the exit trace in Finally, so the exit is logged on
        ' every return path, including returns from inside the Using blocks.
        DbCoreDebug.Debug(DebugThis, True, "ReadItemsByArtistAsync")
        Try
            ' The ReadItemsAsync call is awaited inside this Using, so the connection stays open
            ' until that call has finished.
            Using conn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim sqlString As String = "SELECT MediaArtists.MediaId FROM [MediaArtists]  Where ArtistId=@ArtistId"
                Using sqlCommand As New SqlCommand(sqlString, conn)
                    sqlCommand.Parameters.AddWithValue("@ArtistId", artistId)
                    Dim mediaList As New List(Of Integer)
                    Using myReader = Await sqlCommand.ExecuteReaderAsync
                        Dim mediaId As Integer
                        While Await myReader.ReadAsync()
                            ' Ids of 0 or below are skipped, so the fallback value of 0 never
                            ' reaches the list.
                            mediaId = DatabaseMethods.SafeItem(myReader, "MediaId", 0)
                            If mediaId > 0 Then
                                mediaList.Add(mediaId)
                            End If
                        End While
                    End Using
                    ' do we have any media?
                    If mediaList.Count = 0 Then
                        ' With no matching rows this returns a successful, empty MediaItems
                        ' instead of calling ReadItemsAsync with an empty list.
                        Return New ObjectResult(Of MediaItems)(New MediaItems)
                    Else
                        ' The media details themselves come from ReadItemsAsync; this method only
                        ' finds which ids belong to the artist.
                        Return Await ReadItemsAsync(mediaList, 0, False, MediaItemAdditionalInfoEnum.None)
                    End If
                End Using
            End Using
        Catch ex As Exception
            ' This also catches failures raised by the query or by ReadItemsAsync, although the
            ' message speaks of getting a connection.
            Dim errMessage = ReportError("getting a connection to the database to read Artist information", ex)
            Return New ObjectResult(Of MediaItems)(ex) With {.FailMessage = errMessage}
        Finally
            DbCoreDebug.Debug(DebugThis, False, "ReadItemsByArtistAsync")
        End Try
    End Function

    ''' <summary>
    ''' Read in External Discoverable Information associated with an Artist
    ''' </summary>
    ''' <param name="artistId">Artist Group to Read</param>
    ''' <returns>List of External Discoverable Information</returns>
    Public Async Function ReadArtistExternalInfoAsync(artistId As Integer, ct As System.Threading.CancellationToken) As Task(Of ObjectResult(Of List(Of ArtistExternalInfo)))
        Const DebugThis = True
        DbCoreDebug.Debug(DebugThis, True, "ReadArtistExternalInfoAsync")
        ' This check comes before the Try, so Finally does not run and the exit trace is written
        ' here instead. Only 0 is rejected; negative ids still reach the query.
        If artistId = 0 Then
            DbCoreDebug.Debug(DebugThis, False, "ReadArtistExternalInfoAsync", "No Artist Group ID")
            Return New ObjectResult(Of List(Of ArtistExternalInfo)) With {.FailMessage = My.Resources.DatabaseResources.NoArtistGroupIdText}
        End If
        Try
            Using conn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim sqlString As New StringBuilder("SELECT Reference,ExternalInfoType,Information FROM ArtistsExternalInfo")
                Dim results As New List(Of ArtistExternalInfo)
                sqlString.Append(" WHERE ArtistId=@ArtistId")
                Using sqlCommand As New SqlCommand(sqlString.ToString, conn)
                    sqlCommand.Parameters.Add("@ArtistId", SqlDbType.Int).Value = artistId
                    Try
                        ' The token goes to the retry helper and to each ReadAsync, so a
                        ' cancellation raises an exception that the inner Catch turns into a
                        ' failed result.
                        Using myReader = Await DatabaseMethods.ExecuteReaderRetryAsync(sqlCommand, ct, 5, 250)
                            Do While Await myReader.ReadAsync(ct)
                                Dim exInfo As New ArtistExternalInfo With {
                                    .Reference = DatabaseMethods.SafeItem(Of Integer)(myReader, "Reference", 0),
                                                                            .ArtistId = artistId,
                                                                            .ExternalInfoType = DatabaseMethods.SafeItem(Of ArtistExternalInfo.ExternalInfoTypesEnum)(myReader, "ExternalInfoType", Nothing),
                                    .Information = DatabaseMethods.SafeItem(myReader, "information", "")
                                    }
                                results.Add(exInfo)
                            Loop
                        End Using
                        ' An artist with no external info rows still gets a successful result
                        ' holding an empty list.
                        Return New ObjectResult(Of List(Of ArtistExternalInfo))(results)
                    Catch ex As Exception
                        ' Failures while running the query or reading rows are reported here, with
                        ' a different message from connection failures, which go to the outer
                        ' Catch.
                        Dim errMessage = ReportError("reading Artist external information from the database", ex)
                        Return New ObjectResult(Of List(Of ArtistExternalInfo))(ex) With {.FailMessage = errMessage}
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Dim errMessage = ReportError("getting a connection to the database to read Artist external information", ex)
            Return New ObjectResult(Of List(Of ArtistExternalInfo))(ex) With {.FailMessage = errMessage}
        Finally
            DbCoreDebug.Debug(DebugThis, False, "ReadArtistExternalInfoAsync")
        End Try
    End Function

End Class
