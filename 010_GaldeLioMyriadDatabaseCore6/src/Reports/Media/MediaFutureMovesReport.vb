' Builds a report of media future moves from one SQL query, producing one report item per returned
' row. DoCreateReportWorkAsync opens a connection and builds the SELECT with optional station and
' status filters. It binds the matching parameters, then reads each row through the shared media
' helper and copies the fields into a report item. When a move has settings, they are summarised
' by building a view model and resolving station attributes on it. MyriadDatabase and Params must
' be assigned before the report runs, or it returns False without querying.
Imports System.Threading
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadCore6
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Namespace Reports.Media
    Public Class MediaFutureMovesReport
        Inherits ReportBase

        ''' <summary>
        ''' Both public fields are set by the caller and checked for Nothing before any database
        ''' work.
        ''' </summary>
        Public MyriadDatabase As MyriadDatabase
        Public Params As MediaFutureMovesReportParams

        Public Overrides ReadOnly Property UsesRunDates As Boolean = False

        ''' <summary>
        ''' Fixed at -1 whatever Params.AttributesStationId holds; that value only filters the
        ''' query.
        ''' </summary>
        Public Overrides ReadOnly Property StationId As Integer = -1

        Public Overrides ReadOnly Property ReferenceType As ReferenceTypeEnum = ReferenceTypeEnum.MediaId

        ''' <summary>
        ''' Each filter is optional, and a null value leaves its condition out of the SQL entirely.
        ''' </summary>
        Public Class MediaFutureMovesReportParams
            Public Property AttributesStationId As Integer?
            Public Property Status As FutureMoveStatusEnum?
        End Class

        Public Class MediaFutureMovesReportItem
            Inherits ReportItem
            Public Property MediaId As Integer
            Public Property StationId As Integer
            Public Property StationName As String
            Public Property ItemType As MediaItemTypes
            Public Property ItemTitle As String
            Public Property ArtistName As String
            Public Property FutureMoveDescription As String
            Public Property FutureMoveSettingsSummary As String
            Public Property MoveDateTimeLocal As Date?

            Public ReadOnly Property MoveDateTimeLocalString As String
                Get
                    ' Date-free moves give Nothing; otherwise the value goes through the converter
                    ' with the "Long" format parameter.
                    If MoveDateTimeLocal Is Nothing Then Return Nothing
                    Return CType(New Common6.UI.Converters.UtcToNiceLocalDateConverter().Convert(MoveDateTimeLocal, GetType(String), "Long", Nothing), String)
                End Get
            End Property
            Public Property MovePlays As Integer?
            Public Property Status As FutureMoveStatusEnum
        End Class

        ''' <summary>
        ''' Returns True once every row has been read, and False on missing inputs, cancellation or
        ''' an error.
        ''' </summary>
        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As CancellationToken) As Task(Of Boolean)
            Try

                If Me.MyriadDatabase Is Nothing Then Return False
                If Params Is Nothing Then Return False

                Using sqlConnection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(ct)

                    ' Checked after the awaited connection opens, so a cancel during opening stops
                    ' the work before any query runs.
                    If ct.IsCancellationRequested Then Return False

                    Dim sql As New Text.StringBuilder

                    ' Stations is right-outer-joined, so a move whose StationId has no station row
                    ' still appears, with StationName null, which SafeItem turns into "".
                    ' ItemTitles is left-joined the same way. The artist subquery takes the
                    ' alphabetically first artist, so media with several artists show one name,
                    ' and media with none show the default.
                    sql.AppendLine("SELECT " & vbCrLf &
                    "    MediaFutureMoves.MediaId, " & vbCrLf &
                    "    Media.ItemType," & vbCrLf &
                    "    MediaFutureMoves.StationId, " & vbCrLf &
                    "    Stations.StationName, " & vbCrLf &
                    "    MediaFutureMoves.Description, " & vbCrLf &
                    "    MediaFutureMoves.Settings, " & vbCrLf &
                    "    MediaFutureMoves.MoveDateTimeUtc, " & vbCrLf &
                    "    MediaFutureMoves.MovePlays, " & vbCrLf &
                    "    MediaFutureMoves.Status, " & vbCrLf &
                    "    ItemTitles.ItemTitle," & vbCrLf &
                    "    (" & vbCrLf &
                    "        SELECT TOP 1 Artists.ArtistName" & vbCrLf &
                    "        FROM MediaArtists" & vbCrLf &
                    "        INNER JOIN Artists ON MediaArtists.ArtistId = Artists.ArtistId" & vbCrLf &
                    "        WHERE MediaArtists.MediaId = MediaFutureMoves.MediaId" & vbCrLf &
                    "        ORDER BY Artists.ArtistName" & vbCrLf &
                    "    ) AS ArtistName" & vbCrLf &
                    "FROM Stations " & vbCrLf &
                    "RIGHT OUTER JOIN MediaFutureMoves " & vbCrLf &
                    "    INNER JOIN Media " & vbCrLf &
                    "        ON MediaFutureMoves.MediaId = Media.MediaId " & vbCrLf &
                    "    ON Stations.StationID = MediaFutureMoves.StationId " & vbCrLf &
                    "LEFT OUTER JOIN ItemTitles " & vbCrLf &
                    "    ON Media.ItemTitleId = ItemTitles.ItemTitleId" & vbCrLf &
                    vbCrLf &
                    "WHERE MediaFutureMoves.Reference>0 ")
                    ' Each filter clause follows the base WHERE and so starts with AND; the
                    ' parameter bindings below test the same conditions and must stay in step.
                    If Params.AttributesStationId.HasValue Then
                        sql.AppendLine("AND MediaFutureMoves.StationId=@AttributesStationId")
                    End If
                    If Params.Status.HasValue Then
                        sql.AppendLine("AND MediaFutureMoves.[Status]=@FutureMoveStatus")
                    End If
                    ' Within each media and station, play-count moves come first in ascending
                    ' plays, then date moves by ascending date, then moves with neither, with
                    ' Reference breaking ties. Example: moves with plays 5, a date, plays 2 and
                    ' neither sort as 2, 5, date, neither.
                    sql.AppendLine("ORDER BY MediaId,StationId," & vbCrLf &
                    "  CASE WHEN MediaFutureMoves.MovePlays IS NOT NULL THEN 0 ELSE 1 END," & vbCrLf &
                    "  CASE WHEN MediaFutureMoves.MovePlays IS NOT NULL THEN MediaFutureMoves.MovePlays END," & vbCrLf &
                    "  CASE WHEN MediaFutureMoves.MovePlays IS NULL AND MediaFutureMoves.MoveDateTimeUtc IS NULL THEN 1 ELSE 0 END," & vbCrLf &
                    "  CASE WHEN MediaFutureMoves.MovePlays IS NULL THEN MediaFutureMoves.MoveDateTimeUtc END," & vbCrLf &
                    "  MediaFutureMoves.Reference;")

                    Using sqlCommand As New SqlCommand(sql.ToString(), sqlConnection)

                        If Params.AttributesStationId.HasValue Then
                            sqlCommand.Parameters.AddWithValue("@AttributesStationId", Params.AttributesStationId.Value)
                        End If

                        If Params.Status.HasValue Then
                            ' The enum is bound as its integer value to match the Status column.
                            sqlCommand.Parameters.AddWithValue("@FutureMoveStatus", CInt(Params.Status.Value))
                        End If

                        Using sqlDataReader As SqlDataReader = Await sqlCommand.ExecuteReaderAsync(ct)

                            While Await sqlDataReader.ReadAsync(ct)

                                'Now, the main object
                                Dim item As MediaItemFutureMove = MyriadDatabase.Media.FillMediaItemFutureMoveFromReader(sqlDataReader)

                                Dim newItem As New MediaFutureMovesReportItem With {
                                    .Reference = item.Reference,
                                    .MediaId = item.MediaId,
                                    .ItemType = SafeItem(sqlDataReader, "ItemType", MediaItemTypes.Media),
                                    .StationId = item.StationId,
                                    .StationName = SafeItem(sqlDataReader, "StationName", ""),
                                    .ItemTitle = SafeItem(sqlDataReader, "ItemTitle", ""),
                                    .ArtistName = SafeItem(sqlDataReader, "ArtistName", ""),
                                    .FutureMoveDescription = item.Description,
                                    .MovePlays = item.MovePlays,
                                    .Status = item.Status
                                }

                                ' The stored UTC time is converted to the local time of the
                                ' machine running the report.
                                If item.MoveDateTimeUtc IsNot Nothing Then
                                    newItem.MoveDateTimeLocal = CType(item.MoveDateTimeUtc, Date).ToLocalTime
                                End If

                                ' A summary is built only when settings exist, so
                                ' FutureMoveSettingsSummary otherwise stays Nothing. The
                                ' attributes are resolved with this row's item type before
                                ' SettingsSummary is read.
                                If item.Settings IsNot Nothing Then
                                    'fool with some viewmodel stuff
                                    Dim futureMoveSettingsVm As New MediaItemFutureMoveViewModel(item, False)
                                    MyriadDatabase.Media.ResolveFutureMovesViewModelStationAttributes(futureMoveSettingsVm, newItem.ItemType)
                                    newItem.FutureMoveSettingsSummary = futureMoveSettingsVm.SettingsSummary
                                End If

                                ' Items are appended in query order, so the ORDER BY above decides
                                ' the report's order.
                                results.Add(newItem)

                            End While

                        End Using

                    End Using

                End Using

                Return True

            Catch ex As TaskCanceledException

                ' Cancellation ends the report quietly and sends no error report.
                Return False

            Catch ex As Exception

                ' Other failures are reported, with SilentMode passed through; items added before
                ' the failure stay in results.
                ReportError("reading the media future moves", ex, SilentMode)
                Return False

            End Try

        End Function


    End Class
End Namespace
