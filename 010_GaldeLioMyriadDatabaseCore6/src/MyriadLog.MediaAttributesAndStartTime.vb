' Reads log rows for a time range together with each item's media attributes, and writes one
' item's estimated start time back to the log table. The read method turns the requested UTC dates
' into sequence bases and runs one query whose correlated subquery returns each row's attributes
' for AttributesStationId as JSON. Each row then becomes a LogItemsMediaAttributes, with optional
' fields copied only when the params ask for them. The write method updates one row by its
' Reference, stamps the edit location and server UTC time, and raises ItemChangedEvent when a row
' changed. Both methods report failures through ReportError instead of letting exceptions escape
' to the caller.
#Region "Option Statements"

Option Explicit On
Option Infer On
Option Strict On

#End Region

#Region "Imports"

Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ClassUtils
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.LanguageUtils
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.DateAndTimeUtils
Imports GaldeLio.Common6.FileUtils

#End Region

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

#Region "Log - Data Analysis and Reporting Methods"

    ''' <summary>
    ''' Reads the <see cref="Log"/> table EstimatedStartDateUtc and ActualLength values for the requested Log Item, along with related titling and attributes
    ''' </summary>
    ''' <param name="params">The <see cref="ReadLogItemsMediaAttributesParams"/> object containing the details of the <see cref="Range"/> of hours to be examined</param>
    ''' <param name="ct">A <see cref="CancellationToken"/> which can be used to cancel this function.</param>
    ''' <returns>An <see cref="ObjectResult"/> containing a <see cref="List"/> of <see cref="LogItemsMediaAttributes"/> objects, or the error message</returns>
    Public Async Function ReadLogItemsMediaAttributesForHoursAsync(params As ReadLogItemsMediaAttributesParams, ct As CancellationToken) As Task(Of ObjectResult(Of List(Of LogItemsMediaAttributes)))
        Call EnterMethod(NameOf(ReadLogItemsMediaAttributesForHoursAsync))
        If params Is Nothing Then Return New ObjectResult(Of List(Of LogItemsMediaAttributes))() With {.FailMessage = My.Resources.DatabaseResources.NoParamsSuppliedText}
        Try
            Using myConnection As SqlConnection = Await Me.MyriadDatabase.GetNewDbConnectionAsync(ct)
                Dim cmd As SqlCommand = myConnection.CreateCommand()
                ' The subquery builds one JSON array per log row and aliases its columns to one
                ' letter so the keys match the s, t, i, n and l members of ItemAttributesDto.
                ' Ordering by type and then index fixes the order of the resulting attribute list.
                ' A row is kept when its SequenceBase lies between the two bounds, both ends
                ' included, and it is either an HourStart marker or carries a MediaId above zero.
                Dim sql As String = "SELECT [Reference],[SequenceBase],[SequenceIndex],[ItemType],[ItemStatus],[EstimatedStartDateUtc],[PlayedLength],[PlayedDateUtc],[ActualLength],[MediaId],[ItemTitle],[ArtistName1]" & vbCrLf &
                "  ,(SELECT MediaAttributes.StationId AS s, MediaAttributes.AttributeType AS t, MediaAttributes.AttributeIndex AS i," & vbCrLf &
                vbTab & vbTab & "  MediaAttributes.AttributeNumber AS n, MediaAttributes.AttributeLevel AS l" & vbCrLf &
                vbTab & vbTab & "  FROM MediaAttributes " & vbCrLf &
                vbTab & vbTab & "  WHERE MediaAttributes.MediaId=[Log].MediaId AND MediaAttributes.StationId=@AttributesStationID" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "ORDER BY MediaAttributes.AttributeType,MediaAttributes.AttributeIndex" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & vbTab & "FOR JSON AUTO" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & vbTab & ") as MediaAttributes" & vbCrLf &
                "  FROM [Log]" & vbCrLf &
                "  WHERE [Log].SequenceBase>=@SequenceStart AND [Log].SequenceBase<=@SequenceEnd" & vbCrLf &
                "  AND ([Log].ItemType=@HourStart OR [Log].MediaId>0)" & vbCrLf &
                vbTab & "ORDER BY SequenceBase,SequenceIndex" & vbCrLf
                sql = ProcessSqlString(sql)
                cmd.CommandText = sql
                cmd.Parameters.AddWithValue("@AttributesStationID", AttributesStationId)
                ' Both dates go through the same conversion, and the end bound is compared with
                ' <=, so rows whose SequenceBase equals the end date's sequence base are returned
                ' as well.
                cmd.Parameters.AddWithValue("@SequenceStart", LogItemSequence.GetSequenceBaseFromUtcDateTime(params.StartDateUtc))
                cmd.Parameters.AddWithValue("@SequenceEnd", LogItemSequence.GetSequenceBaseFromUtcDateTime(params.EndDateTimeUtc))
                ' The enum is passed as its integer value because the query compares it directly
                ' with the ItemType column.
                cmd.Parameters.AddWithValue("@HourStart", Convert.ToInt32(MyriadItemTypes.HourStart))
                Dim logItemsMediaAttributesList As New List(Of LogItemsMediaAttributes)
                Using rdr As SqlDataReader = Await cmd.ExecuteReaderAsync(ct)
                    While Await rdr.ReadAsync(ct)
                        Dim lia As New LogItemsMediaAttributes()
                        ' When IncludeSequences is false, ItemSequence stays at its default, and
                        ' callers cannot identify the row from the result.
                        If params.IncludeSequences Then
                            lia.ItemSequence = New LogItemSequence(SafeItem(Of Integer)(rdr, "SequenceBase"),
                                                                   SafeItem(Of Integer)(rdr, "SequenceIndex"),
                                                                   SafeItem(Of Integer)(rdr, "Reference"))
                        End If
                        lia.ItemType = SafeItem(Of MyriadItemTypes)(rdr, "ItemType")
                        lia.ItemStatus = SafeItem(Of LogItemStatusEnum)(rdr, "ItemStatus")
                        Dim dtmp = SafeItem(Of DateTime)(rdr, "EstimatedStartDateUtc")
                        ' Values not above Date.MinValue leave EstimatedStartDateUtc unset. Other
                        ' values are marked as UTC without any shift, because the column already
                        ' holds UTC but is read back with an unspecified Kind.
                        If dtmp > Date.MinValue Then lia.EstimatedStartDateUtc = DateTime.SpecifyKind(dtmp, DateTimeKind.Utc)
                        ' A played item is measured by how long it actually played. For example,
                        ' with PlayedDateUtc set and PlayedLength 185.5, ImpactLength becomes 3
                        ' minutes 5.5 seconds, whatever ActualLength holds.
                        If SafeItem(Of DateTime)(rdr, "PlayedDateUtc") > Date.MinValue Then
                            'if the item has been played, we can use the PlayedLength value
                            lia.ImpactLength = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "PlayedLength"))
                        Else
                            'if not, we can use the ActualLength value
                            lia.ImpactLength = TimeSpan.FromSeconds(SafeItem(Of Double)(rdr, "ActualLength"))
                        End If
                        If params.IncludeMediaId Then lia.MediaId = SafeItem(Of Integer)(rdr, "MediaId")
                        If params.IncludeTitling Then
                            lia.ItemTitle = SafeItem(Of String)(rdr, "ItemTitle")
                            lia.ArtistName1 = SafeItem(Of String)(rdr, "ArtistName1")
                        End If
                        ' FOR JSON yields NULL when no attribute rows match, so items without
                        ' attributes for this station keep MediaAttributes at its default instead
                        ' of receiving an empty list.
                        Dim jsonMediaAttributes = SafeItem(Of String)(rdr, "MediaAttributes")
                        If Not String.IsNullOrEmpty(jsonMediaAttributes) Then
                            Dim dtos = JsonConvert.DeserializeObject(Of List(Of ItemAttributesDto))(jsonMediaAttributes)
                            ' A null result from deserialization is replaced with an empty list,
                            ' so the Select below always has a source.
                            If dtos Is Nothing Then dtos = New List(Of ItemAttributesDto)
                            ' The numeric type t is cast straight to AttributesTypeEnum with no
                            ' range check. The other fields are copied unchanged.
                            lia.MediaAttributes = dtos.Select(Function(dto) New ItemAttribute With {.StationId = dto.s, .AttributeType = CType(dto.t, AttributeTypeInfo.AttributesTypeEnum), .AttributeIndex = dto.i, .AttributeNumber = dto.n, .AttributeLevel = dto.l}).ToList()
                        End If
                        logItemsMediaAttributesList.Add(lia)
                    End While
                End Using
                If HasItems(logItemsMediaAttributesList) Then
                    ' The status filter runs in memory after every row has been read, so the query
                    ' itself returns items of all statuses and this step only narrows the list.
                    If params.RequiredItemStatus.HasValue Then logItemsMediaAttributesList = logItemsMediaAttributesList.Where(Function(lm) lm.ItemStatus = params.RequiredItemStatus.Value).ToList()
                End If
                Return New ObjectResult(Of List(Of LogItemsMediaAttributes))(logItemsMediaAttributesList)
            End Using
        Catch ex As OperationCanceledException
            ' Cancellation is turned into a failed ObjectResult rather than being rethrown, so
            ' callers must check the result to tell cancellation apart from success.
            Dim msg = ReportError("Operation was cancelled while reading the Log Items' Media Attributes", ex)
            Return New ObjectResult(Of List(Of LogItemsMediaAttributes))(msg, ex)
        Catch ex As Exception
            Dim msg = ReportError("reading the Log Items' Media Attributes", ex)
            Return New ObjectResult(Of List(Of LogItemsMediaAttributes))(msg, ex)
        Finally
            Call ExitMethod(NameOf(ReadLogItemsMediaAttributesForHoursAsync))
        End Try
    End Function

#End Region

    ''' <summary>
    ''' As an Async Sub, this cannot be awaited, and callers learn nothing of completion or failure
    ''' except through ItemChangedEvent and ReportError.
    ''' </summary>
    Public Async Sub SetItemStartTimeAsync(itemSequence As LogItemSequence, startTime As Date)
        Tracing.EnterMethod(NameOf(SetItemStartTimeAsync), $"logReference: {itemSequence.ToString}, startTime: {startTime.ToString}", DebugModes.DataAccess)
        ' A Reference of 0 identifies no row, so the method returns without touching the database
        ' or raising the event.
        If itemSequence.Reference.Equals(0) Then
            Tracing.ExitMethod(NameOf(SetItemStartTimeAsync), "No logReference", DebugModes.DataAccess)
            Exit Sub
        End If
        Try
            Using myConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                ' LastModifiedDateUtc takes the server's UTC clock rather than a client value, and
                ' LastEditLocationId records which location made the change.
                Dim sql As String = $"UPDATE [{_TableName}]  Set EstimatedStartDateUtc=@startTime, LastModifiedDateUtc = GETUTCDATE(), LastEditLocationId=@LastEditLocationId WHERE [Reference]=@Reference"
                Using cmd As New SqlClient.SqlCommand(sql, myConnection)
                    With cmd.Parameters
                        ' ToUniversalTime treats a Local or Unspecified startTime as local time
                        ' and leaves a Utc value unchanged. The event below still carries the
                        ' startTime as it was passed in.
                        .Add("@startTime", SqlDbType.DateTime2).Value = startTime.ToUniversalTime
                        .Add("@Reference", SqlDbType.Int).Value = itemSequence.Reference
                        .Add("@LastEditLocationId", SqlDbType.Int).Value = _MyriadDatabase.LocationId
                    End With
                    Try
                        Dim recordsUpdated = Await ExecuteNonQueryRetryAsync(cmd)
                        ' The event fires only when at least one row matched the Reference, so an
                        ' update to a missing item is silent apart from the trace.
                        If recordsUpdated > 0 Then
                            RaiseEvent ItemChangedEvent(Me, New ILog.LogItemChangedEventArgs(itemSequence, ILog.ItemChangeTypeEnum.StartTimeUpdated, startTime))
                        End If
                        Tracing.ExitMethod(NameOf(SetItemStartTimeAsync), $"recordsUpdated: {recordsUpdated.ToString}", DebugModes.DataAccess)
                    Catch ex As SqlException
                        ' SQL errors and other errors are reported with different resource
                        ' messages, each formatted with the item sequence and the requested start
                        ' time.
                        ReportError(String.Format(My.Resources.DatabaseResources.SettingLogItem0StartTimeTo1InSqlDatabaseText, itemSequence, startTime), ex)
                        Tracing.ExitMethod(NameOf(SetItemStartTimeAsync), DebugModes.DataAccess)
                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.SettingLogItem0StartTimeTo1InDatabaseText, itemSequence, startTime), ex)
                        Tracing.ExitMethod(NameOf(SetItemStartTimeAsync), DebugModes.DataAccess)
                    Finally
                        myConnection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ' This outer handler catches failures that happen before the update runs, such as
            ' obtaining the connection or building the command.
            ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToSetLogItem0StartTimeTo1Text, itemSequence, startTime), ex)
            Tracing.ExitMethod(NameOf(SetItemStartTimeAsync), DebugModes.DataAccess)
        End Try
    End Sub

End Class
