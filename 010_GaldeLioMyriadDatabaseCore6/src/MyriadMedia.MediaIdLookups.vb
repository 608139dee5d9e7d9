' Looks up media-item ids in the Media table. One method finds the id for a guid, one counts items
' by status, and one gathers up to a requested number of available ids across the id ranges for an
' item type. Each database query runs on its own connection from _MyriadDatabase, which is
' disposed before returning. Failures are not thrown. They come back as result objects carrying a
' message reported through ___BRDebug, worded differently for connection failures and query
' failures.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports HtmlAgilityPack
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Results
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Audio
Imports GaldeLio.MyriadDatabaseCore6.Media

Partial Public Class MyriadMedia
    Implements Media.IMedia
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' A fail message means the lookup could not run; a result with no message and no id set means
    ''' no row matched.
    ''' </summary>
    Public Async Function FindMediaIdByGuidAsync(
        ByVal mediaGuid As Guid) _
        As Task(Of IntegerResult)
        Const DebugThis As DebugMode = DebugMode.Verbose
        ___BRDebug.EnterMethod2(DebugThis, $"mediaGuid '{mediaGuid}'")
        ' Guid.Empty is rejected before any connection is opened.
        If mediaGuid.Equals(Guid.Empty) Then
            ___BRDebug.ExitMethod2(DebugThis, "No guid supplied")
            Return New IntegerResult With {
                .FailMessage = My.Resources.DatabaseResources.NoGuidSuppliedText}
        End If
        Try
            Using Connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                ' If several rows share the guid, TOP 1 with ORDER BY MediaId picks the lowest id,
                ' e.g. ids 40 and 12 give 12.
                Using DatabaseCommand =
                    New SqlCommand(
                        cmdText:="SELECT TOP 1 MediaID FROM Media WHERE Media.Guid=@Guid ORDER BY MediaId",
                        connection:=Connection)
                    Try
                        DatabaseCommand.Parameters.AddWithValue(
                            parameterName:="@Guid",
                            value:=mediaGuid)
                        Dim Result As Object = Await DatabaseCommand.ExecuteScalarAsync
                        ' ExecuteScalarAsync gives Nothing when no row matches and DBNull when the
                        ' column is null; both count as not found, not as errors.
                        If Result Is Nothing OrElse IsDBNull(Result) Then
                            ___BRDebug.ExitMethod2(DebugThis, "not found")
                            Return New IntegerResult
                        End If
                        ___BRDebug.ExitMethod2(DebugThis, CStr(Result & ""))
                        Return New IntegerResult() With {.Result = CType(Result, Integer)}
                    Catch ex As Exception
                        Dim Message As String =
                            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingMediaIdForMediaItemWithGuid0Text,
                                mediaGuid),
                                ex, True, False)
                        ___BRDebug.ExitMethod2(DebugThis, "Failed")
                        Return New IntegerResult(
                            Message,
                            ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ' Reached only when opening the connection fails; query errors are handled by the
            ' inner Catch.
            Dim Message As String = ___BRDebug.ReportError(
                String.Format("opening a connection to the database to read the  media id for Media item with Guid '{0}'",
                    mediaGuid),
                ex, True, False)
            ___BRDebug.ExitMethod2(DebugThis, "failed")
            Return New IntegerResult(
                Message,
                ex)
        End Try
    End Function

    ''' <summary>
    ''' Counts Media rows whose ItemStatus is not 32768, returning -1 with a fail message if the
    ''' connection or query fails.
    ''' </summary>
    Public Async Function ReadNumberOfMediaItemsAsync() As Task(Of IntegerResult)
        Const DebugThis As Boolean = False
        Try
            Using Connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using DatabaseCommand =
                    New SqlCommand(
                        cmdText:="SELECT COUNT(*) FROM Media WHERE ItemStatus<>@NotItemStatus",
                        connection:=Connection)
                    Try
                        With DatabaseCommand.Parameters.Add(
                                parameterName:="@NotItemStatus",
                                sqlDbType:=SqlDbType.Int)
                            .Value = 32768
                        End With
                        Dim ReadItem As Object = Await DatabaseCommand.ExecuteScalarAsync
                        ' COUNT(*) returns one row even on an empty table, so the scalar is
                        ' converted without a null check.
                        Dim ItemCount As Integer = Convert.ToInt32(ReadItem)
                        Return New IntegerResult(ItemCount)
                    Catch ex As Exception
                        Dim Message As String =
                            ___BRDebug.ReportError("reading the number of media items from the database",
                                ex, True, False)
                        Return New IntegerResult(-1, False) With {
                            .FailMessage = Message}
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Dim Message As String =
                ___BRDebug.ReportError("opening a connection to the database to read the number of media items from the database",
                    ex, True, False)
            Return New IntegerResult(-1, False) With {
                .FailMessage = Message}
        End Try
    End Function

    ''' <summary>
    ''' Visits ranges in the order ReadMediaRanges returns them. The returned list may be shorter
    ''' than numberOfIds if the ranges run out of available ids.
    ''' </summary>
    Public Async Function ReadAvailableMediaIdsByItemTypeAsync(
        ByVal itemType As MediaItemTypes,
        ByVal isSweeper As Boolean?,
        ByVal numberOfIds As Integer) _
        As Task(Of ObjectResult(Of List(Of Integer)))
        Dim MediaRanges As List(Of MediaRange) =
            ReadMediaRanges(CType(itemType, MyriadItemTypes))
        If MediaRanges Is Nothing OrElse MediaRanges.Count = 0 Then
            Return New ObjectResult(Of List(Of Integer)) With {
                .FailMessage = String.Format(My.Resources.DatabaseResources.NoMediaRangesFoundFor0Text,
                    itemType.EnumName)}
        End If
        ' With isSweeper Nothing, ranges of both kinds are used; otherwise only ranges with a
        ' matching IsSweeper remain.
        If isSweeper.HasValue Then
            MediaRanges.RemoveAll(Function(R) R.IsSweeper <> isSweeper)
        End If
        Dim SelectedIds As New List(Of Integer)
        For Each MediaRange As MediaRange In MediaRanges
            ' Each range is asked only for the remainder, e.g. numberOfIds 10 and 6 ids from the
            ' first range leave 4 to request next.
            Dim NumberOfIdsNeeded As Integer =
                numberOfIds - SelectedIds.Count
            If NumberOfIdsNeeded <= 0 Then
                Exit For
            End If
            Dim IdsReadResult As ObjectResult(Of List(Of Integer)) =
                Await ReadAvailableMediaIdsAsync(
                    MediaRange.StartId,
                    MediaRange.EndId,
                    NumberOfIdsNeeded)
            ' A failure in any range returns that range's result at once, dropping ids already
            ' gathered.
            If IdsReadResult.FailOrExceptionMessage > "" Then
                Return IdsReadResult
            End If
            If IdsReadResult.Result IsNot Nothing AndAlso
                IdsReadResult.Result.Count > Nothing Then
                SelectedIds.AddRange(IdsReadResult.Result)
            End If
            If SelectedIds.Count >= numberOfIds Then
                Exit For
            End If
        Next
        Return New ObjectResult(Of List(Of Integer))(SelectedIds)
    End Function
End Class
