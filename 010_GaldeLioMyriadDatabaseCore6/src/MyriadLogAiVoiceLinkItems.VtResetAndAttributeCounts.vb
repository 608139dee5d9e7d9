Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6


Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

#Region "AI Voicelink Items"



    Public Async Function ResetSplitStationVtPlaceholderAsync(vtMediaId As Integer, removeMedia As ResetSplitStationVtMediaOptionsEnum) As Task(Of Common6.BooleanResult)
        '-------------------------------------------------------------------------------------
        'Remove the supplied VT Media item, based on the specified options. We do not need to
        'remove the item from any Log, because we will be replacing the VT media ID with a 
        'List created from the extracted items.
        '-------------------------------------------------------------------------------------

        If vtMediaId <= 0 Then
            ' Zero or negative ids are rejected before any database read.
            BrErrorDebug("No VT Media Id supplied")
            Return New BooleanResult(False, "No VT Media Id supplied")
        End If

        'Read the VT media item
        Dim vtItem As MediaItem = Me._MyriadDatabase.Media.ReadEntireItem(vtMediaId, True)
        If vtItem Is Nothing Then
            BrErrorDebug("VT Media item could not be read")
            Return New BooleanResult(False, "VT Media item could not be read")
        End If

        'Make sure that it really is a playlist that contains several station-specific weathers:
        If vtItem.TotalLength < TimeSpan.Zero OrElse vtItem.ContentType <> MediaContentTypesEnum.MediaListPerStation Then
            BrErrorDebug("VT Item media is not a per-station media list")
            ' A non per-station item has nothing to reset, so this counts as success.
            Return New BooleanResult(True) 'Return success because we have nothing to do anyway.
        End If


        Dim contentMediaList As List(Of Integer)
        Select Case removeMedia
            Case ResetSplitStationVtMediaOptionsEnum.LeaveMediaIntact
                ' Nothing is read or written for this option beyond the checks above.
                Return New BooleanResult(True)
            Case ResetSplitStationVtMediaOptionsEnum.DeleteContentFromMedia
                'First clear the content from the list of items:
                contentMediaList = New List(Of Integer)
                ' Ids of zero or less are not stored media and are skipped.
                contentMediaList.AddRange(vtItem.RelatedMediaItems.Where(Function(m) m.MediaId > 0).Select(Function(c) c.MediaId))
                For Each mediaId As Integer In contentMediaList
                    ' Stops at the first failure; items already cleared stay cleared.
                    Dim contentRemoveResult As Common6.BooleanResult = Await Me._MyriadDatabase.Media.RemoveItemContentAsync(mediaId)
                    If IsSuccess(contentRemoveResult) = False Then
                        BrErrorDebug(contentRemoveResult?.FailOrExceptionMessage)
                        Return contentRemoveResult
                    End If
                Next
                Return New BooleanResult(True)
            Case ResetSplitStationVtMediaOptionsEnum.DeleteMediaAndRemoveFromList
                'Content doesn't get deleted, it gets ingested to other items.
                'BUT the media DOES get deleted
                If vtItem.ContentType = MediaContentTypesEnum.MediaListPerStation Then
                    contentMediaList = New List(Of Integer)
                    contentMediaList.AddRange(vtItem.RelatedMediaItems.Where(Function(m) m.MediaId > 0).Select(Function(c) c.MediaId))
                    For Each mediaId As Integer In contentMediaList
                        Dim contentItem As MediaItem = Me._MyriadDatabase.Media.ReadEntireItem(mediaId, True)
                        ' Content with no length, or that cannot be read, is not deleted, but it
                        ' is still unlinked when the related list is cleared below.
                        If contentItem Is Nothing = False AndAlso contentItem.TotalLength > TimeSpan.Zero Then
                            'We're only "contentItems" that have any content. Others will just be
                            '     left to die
                            'If FinalDelete is set to TRUE, the media will be completely removed, EVEN if it
                            '     is currently connected to a list
                            Dim success As Boolean = Await Me._MyriadDatabase.Media.DeleteItemAsync(mediaId, Nothing, True)

                            If success = False Then
                                BrErrorDebug("Failed to delete VT media content:")
                                Return New BooleanResult(False, "Failed to delete VT media content")
                            End If
                        End If
                    Next
                End If

                'Now write the updated vtItem (which contains no related Items)
                vtItem.RelatedMediaItems.Clear()
                If Me._MyriadDatabase.Media.WriteItem(vtItem, MediaItemAdditionalInfoEnum.AllInfo, MyriadMedia.WriteMediaItemFlags.BypassSecurity) = False Then
                    BrErrorDebug("Failed to write VT media item after deleting related items:")
                    Return New BooleanResult(False, "Failed to write VT media item after deleting related items")
                End If

                Return New BooleanResult(True)
            Case ResetSplitStationVtMediaOptionsEnum.DeleteListAndAllMedia
                'In this situation, we don't care whether the media item is a list or not
                Dim mediaList As New List(Of Integer)
                ' The parent goes first, so a failed parent delete stops before any content is
                ' touched. The length check below also applies to the parent, so a parent with no
                ' length is not deleted.
                mediaList.Add(vtMediaId)
                'Only if the VT parent is a list, we will also add all the stage weather content media
                If vtItem.ContentType = MediaContentTypesEnum.MediaListPerStation Then
                    mediaList.AddRange(vtItem.RelatedMediaItems.Where(Function(m) m.MediaId > 0).Select(Function(c) c.MediaId))
                End If

                'Now delete all the items in the media list
                For Each mediaId As Integer In mediaList
                    Dim item As MediaItem = Me._MyriadDatabase.Media.ReadEntireItem(mediaId, True)
                    ' Unreadable or zero-length items are skipped rather than treated as failures.
                    If item Is Nothing = False AndAlso item.TotalLength > TimeSpan.Zero Then
                        'If FinalDelete is set to TRUE, the media will be completely removed, EVEN if it
                        '     is currently connected to a list
                        Dim success As Boolean = Await Me._MyriadDatabase.Media.DeleteItemAsync(mediaId, Nothing, True)

                        If success = False Then
                            BrErrorDebug("Failed to delete VT media content:")
                            Return New BooleanResult(False, "Failed to delete VT media content")
                        End If

                    End If
                Next
                Return New BooleanResult(True)
            Case Else
                BrErrorDebug("Unsupported media removal option")
                Return New BooleanResult(False, "Unsupported media removal option")
        End Select

    End Function

#End Region

#Region "Log Item Analysis"

    Public Async Function ReadAttributeCountsForHoursAsync(startDateUtc As Date, endDateTimeUtc As Date, itemType As MyriadItemTypes, attribute As ReadAttributeCountsEnum, ct As Threading.CancellationToken) As Task(Of ObjectResult(Of List(Of ReadAttributesCountResult)))
        '--------------------------------------------------------------------------
        'Read all the log entries within the specified time range, that have
        '   the specified Attribute with a value different from 0.
        'The attribute name will be appended to the Log Information value, which
        '   differentiates the Log Values by attribute number
        '--------------------------------------------------------------------------
        Try
            ' Both ends are turned into sequence bases, so the range is matched by sequence base
            ' rather than by exact time.
            Dim minSequence As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(startDateUtc.ToUniversalTime())
            Dim maxSequence As Integer = LogItemSequence.GetSequenceBaseFromUtcDateTime(endDateTimeUtc.ToUniversalTime())

            Dim infoValue As String = "Information"
            Select Case attribute
                Case ReadAttributeCountsEnum.Category
                    infoValue &= "2"
                    Exit Select
                Case ReadAttributeCountsEnum.Type
                    infoValue &= "3"
                    Exit Select
                Case ReadAttributeCountsEnum.Gender
                    infoValue &= "4"
                    Exit Select
                Case ReadAttributeCountsEnum.Era
                    infoValue &= "5"
                    Exit Select
                Case Else
                    ' An unknown attribute fails here, before a connection is opened.
                    Return New ObjectResult(Of List(Of ReadAttributesCountResult))(My.Resources.GeneralResources.InvalidAttributeTypeSpecifiedText, Nothing)
            End Select


            Using connection As SqlClient.SqlConnection = Await Me.MyriadDatabase.GetNewDbConnectionAsync(ct)
                ' Column names cannot be SQL parameters, so the column is formatted into the text;
                ' infoValue can only be one of the four fixed names built above.
                Dim sql As String = String.Format("SELECT
    LogEntries.{0}          AS AttributeNumber,
    COUNT(*)                                   AS PlayCount,
    COUNT(DISTINCT LogEntries.SequenceBase)    AS HourCount
FROM dbo.[Log] AS LogEntries
WHERE
    LogEntries.ItemType = @ItemType
    AND LogEntries.SequenceBase BETWEEN @StartSequence AND @EndSequence
    AND LogEntries.{1} > 0
GROUP BY
    LogEntries.{2}
ORDER BY
    LogEntries.{3}", infoValue, infoValue, infoValue, infoValue)
                sql = Me.ProcessSqlString(sql)
                Using command As New SqlClient.SqlCommand(sql, connection)

                    command.Parameters.AddWithValue("@ItemType", CInt(itemType))
                    command.Parameters.AddWithValue("@startSequence", minSequence)
                    command.Parameters.AddWithValue("@endSequence", maxSequence)

                    Using reader As SqlClient.SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, ct, 5, 250)
                        Dim returnList As New List(Of ReadAttributesCountResult)
                        Do While Await reader.ReadAsync()
                            ' Null or missing columns read as 0 rather than failing the row.
                            Dim result As New ReadAttributesCountResult With {.AttributeNumber = DatabaseMethods.SafeItem(Of Integer)(reader, "AttributeNumber", 0),
                                                               .PlayCount = DatabaseMethods.SafeItem(Of Integer)(reader, "PlayCount", 0),
                                                               .HourCount = DatabaseMethods.SafeItem(Of Integer)(reader, "HourCount", 0)}

                            returnList.Add(result)
                        Loop
                        Return New ObjectResult(Of List(Of ReadAttributesCountResult))(returnList)
                    End Using
                End Using
            End Using

        Catch exCancel As OperationCanceledException
            Dim errorText As String = ReportError("Operation was cancelled while reading the Log Items' Media Attributes", exCancel, True, False)
            Return New ObjectResult(Of List(Of ReadAttributesCountResult))(errorText, exCancel)

        Catch ex As Exception
            Dim errorText As String = ReportError("reading the Log Items' Media Attributes", ex, True, False)
            Return New ObjectResult(Of List(Of ReadAttributesCountResult))(errorText, ex)
        Finally
            ' Runs on every exit path, including the early return for an unknown attribute.
            EndMethod()
        End Try

    End Function




#End Region

End Class
