' Gathers library statistics from the Media table, counting only active items (ItemStatus NULL or
' 0), and can add a stored recycled-media duration. ReadMediaStatisticsAsync opens its own
' connection and runs its queries one after another on it. It returns totals only, or goes on to
' merge per-type counts and durations into one dictionary keyed by item type.
' ReadTotalMediaDurationAsync gives just the summed length, optionally starting from the recycled
' duration. Both catch exceptions, report them through ReportError and return a failed result
' object instead of throwing.
#Region "Imports"
Imports System.Net.Http
Imports System.Text.Encodings.Web
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ElevenLabs
Imports GaldeLio.Common6.ElevenLabs.Responses
Imports GaldeLio.Common6.GoogleCloud
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.BackgroundServices
Imports GaldeLio.MyriadCore6.MediaEngine
Imports GaldeLio.MyriadCore6.MediaEngine.ProgramsDirectory
Imports GaldeLio.MyriadCore6.MediaFiles
Imports GaldeLio.MyriadCore6.Playing
Imports GaldeLio.MyriadCore6.Simulcast
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.MediaEncoding
Imports GaldeLio.MyriadMediaEngineCore6
Imports Dropbox.Api
Imports Dropbox.Api.Files
Imports FluentFTP
Imports HtmlAgilityPack
Imports OpenAI.Audio
Imports OpenAI.Images
#End Region

Partial Public Class MyriadMedia

    #Region "Public API - Statistics"

    ''' <summary>
    ''' Each query has its own Try, so the first query that fails ends the call with a failed result
    ''' and no partial statistics. With fullDetails False only TotalItemCount, TotalDuration and
    ''' TotalRecycledDuration are filled.
    ''' </summary>
    Public Async Function ReadMediaStatisticsAsync(fullDetails As Boolean) As Task(Of ObjectResult(Of MediaStatistics))
        Try
            Using mc = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim newStats As New MediaStatistics

                'TotalRecycledDuration - start this from background cleanup time
                Dim setting = _MyriadDatabase.DatabaseSettings("TotalRecycledMediaDuration", "") 'no default, so this ought to be zero
                ' The string comparison only checks that the setting is non-empty. An empty or
                ' unparseable value leaves TotalRecycledDuration at its default.
                If setting > "" Then
                    Dim ts As TimeSpan
                    If TimeSpan.TryParse(setting, ts) Then
                        newStats.TotalRecycledDuration = RoundDownToSecond(ts)
                    End If
                End If

                Try
                    ' Every query uses the same ItemStatus filter, so the counts and durations
                    ' describe the same set of items.
                    Using mCmd = New SqlClient.SqlCommand("SELECT count([MediaId]) FROM [Media] WHERE (ItemStatus is NULL or ItemStatus=0) ", mc)
                        Dim val = Await mCmd.ExecuteScalarAsync
                        ' COUNT always returns one row, so an empty table gives 0 rather than
                        ' DBNull.
                        newStats.TotalItemCount = CInt(If(Not IsDBNull(val), val, 0))
                    End Using
                Catch ex As Exception
                    Dim msg = ReportError("reading basic database media Item statistics", ex, True)
                    Return New ObjectResult(Of MediaStatistics)(msg, ex)
                End Try

                Try
                    ' SUM over no matching rows yields NULL, which becomes 0 seconds below. Rows
                    ' with Length 0 or less are excluded. Example: lengths 90.4 and 30.3 sum to
                    ' 120.7, round to 121 and become 00:02:01.
                    Using mCmd = New SqlClient.SqlCommand("SELECT round(sum([Media].[Length]),0) FROM [Media]  WHERE [Media].[Length]>0 AND (ItemStatus is NULL or ItemStatus=0) ", mc)
                        Dim val = Await mCmd.ExecuteScalarAsync
                        Dim secs = If(Not IsDBNull(val), val, 0)
                        newStats.TotalDuration = System.TimeSpan.FromSeconds(CDbl(If(IsDBNull(secs), 0, secs)))
                    End Using
                Catch ex As Exception
                    Dim msg = ReportError("reading basic database media Item statistics", ex, True)
                    Return New ObjectResult(Of MediaStatistics)(msg, ex)
                End Try

                If Not fullDetails Then
                    Return New ObjectResult(Of MediaStatistics)(newStats)
                End If

                ' The dictionary is only created on the full-details path.
                newStats.ItemTypes = New Dictionary(Of MediaItemTypes, MediaStatisticsItem)

                Try
                    Using mCmd = New SqlClient.SqlCommand("SELECT ItemType,count([MediaId]) as [Count]  FROM [Media] WHERE (ItemStatus is NULL or ItemStatus=0)  Group By ([ItemType])", mc)
                        Using rslt = Await mCmd.ExecuteReaderAsync
                            Do While Await rslt.ReadAsync
                                ' -1 is the fallback when ItemType cannot be read, and the >= 0
                                ' test then drops that row.
                                Dim ItemType = SafeItem(Of MediaItemTypes)(rslt, "ItemType", CType(-1, MediaItemTypes))
                                If ItemType >= 0 Then
                                    Dim itemRec As MediaStatisticsItem = Nothing
                                    ' Get-or-add lets this pass and the duration pass below fill
                                    ' the same record per type. A type whose items all have zero
                                    ' length gets a Count but keeps a default TotalDuration.
                                    If Not newStats.ItemTypes.TryGetValue(ItemType, itemRec) Then
                                        itemRec = New MediaStatisticsItem With {.ItemType = ItemType}
                                        newStats.ItemTypes.Add(ItemType, itemRec)
                                    End If
                                    itemRec.Count = SafeItem(Of Integer)(rslt, "Count", 0)
                                End If
                            Loop
                        End Using
                    End Using
                Catch ex As Exception
                    Dim msg = ReportError("reading basic database mediaItem ItemType statistics", ex, True)
                    Return New ObjectResult(Of MediaStatistics)(msg, ex)
                End Try

                Try
                    ' Only types that have at least one item with positive length appear in this
                    ' result.
                    Using mCmd = New SqlClient.SqlCommand("SELECT ItemType,round(sum([Media].[Length]),0) as [TotalDuration] FROM [Media] WHERE [Media].[Length]>0  AND (ItemStatus is NULL or ItemStatus=0)  Group By ([ItemType])", mc)
                        Using rslt = Await mCmd.ExecuteReaderAsync
                            Do While Await rslt.ReadAsync
                                Dim ItemType = SafeItem(Of MediaItemTypes)(rslt, "ItemType", CType(-1, MediaItemTypes))
                                If ItemType >= 0 Then
                                    Dim itemRec As MediaStatisticsItem = Nothing
                                    If Not newStats.ItemTypes.TryGetValue(ItemType, itemRec) Then
                                        itemRec = New MediaStatisticsItem With {.ItemType = ItemType}
                                        newStats.ItemTypes.Add(ItemType, itemRec)
                                    End If
                                    ' The rounded seconds are read as an Integer. For example, a
                                    ' type summing to 3600 seconds gets a TotalDuration of
                                    ' 01:00:00.
                                    itemRec.TotalDuration = System.TimeSpan.FromSeconds(SafeItem(Of Integer)(rslt, "TotalDuration", 0))
                                End If
                            Loop
                        End Using
                    End Using
                Catch ex As Exception
                    Dim msg = ReportError("reading basic database mediaItem ItemType statistics", ex, True)
                    Return New ObjectResult(Of MediaStatistics)(msg, ex)
                End Try

                Return New ObjectResult(Of MediaStatistics)(newStats)
            End Using
        Catch ex As Exception
            ' This outer handler covers failures to open the connection and anything not caught by
            ' the inner blocks.
            Dim msg = ReportError("opening the database to gather database statistics", ex, True, False)
            Return New ObjectResult(Of MediaStatistics)(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' The result starts at zero, or at the stored recycled duration when includeRecycledMedia is
    ''' True, and the live media sum is then added to it.
    ''' </summary>
    Public Async Function ReadTotalMediaDurationAsync(includeRecycledMedia As Boolean) As Task(Of TimeSpanResult)
        Dim total As TimeSpan = TimeSpan.Zero
        Try
            If includeRecycledMedia Then
                'TotalRecycledDuration - start this from background cleanup time
                Dim setting = _MyriadDatabase.DatabaseSettings("TotalRecycledMediaDuration", "") 'no default, so this ought to be zero
                If setting > "" Then
                    ' On failure TryParse sets total to TimeSpan.Zero, so a bad setting silently
                    ' contributes nothing.
                    TimeSpan.TryParse(setting, total)
                End If
            End If

            Using mc = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Try
                    Using mCmd = New SqlClient.SqlCommand("SELECT round(sum([Media].[Length]),0) FROM [Media]  WHERE [Media].[Length]>0  AND (ItemStatus is NULL or ItemStatus=0) ", mc)
                        Dim val = Await mCmd.ExecuteScalarAsync
                        ' ExecuteScalarAsync returns Nothing only when there is no row, and this
                        ' SUM always returns one. A NULL sum arrives as DBNull and is mapped to 0.
                        If val IsNot Nothing Then
                            Dim secs = CDbl(If(Not IsDBNull(val), val, 0))
                            total = total.Add(System.TimeSpan.FromSeconds(secs))
                        End If
                        ' Returning inside the Using blocks still disposes the command and the
                        ' connection.
                        Return New TimeSpanResult(total)
                    End Using
                Catch ex As Exception
                    Dim msg = ReportError("reading the total duration of all media items", ex, True)
                    Return New TimeSpanResult(ex) With {.FailMessage = msg}
                End Try
            End Using
        Catch ex As Exception
            Dim msg = ReportError("opening the database to read the total duration of all media items", ex, True, False)
            Return New TimeSpanResult(ex) With {.FailMessage = msg}
        End Try
    End Function

    #End Region

End Class
