' Scans a station's scheduled log one hour at a time from StartDateUtc to EndDateUtc and turns
' problems into StationReportItem warnings. For each hour it reads that hour's items and flags a
' missing hour, media items that are unlinked, missing, zero-length or without content, and Bad
' links or songs. It then sums the lengths of Good items and warns when the hour falls below the
' station's underrun threshold. Log must be set before the report runs; without it StationId is -1
' and the work returns False.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Reports.ScheduledLog

    Public Class ScheduleWarningsReport
        Inherits ReportBase

        ''' <summary>
        ''' Supplies both the items that are read and the station settings that hold the underrun
        ''' threshold.
        ''' </summary>
        Public Log As ILog
        Public Overrides ReadOnly Property StationId As Integer
            Get
                If Log Is Nothing Then Return -1
                Return Log.StationId
            End Get
        End Property
        Public Overrides ReadOnly Property UsesRunDates As Boolean = True
        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As CancellationToken) As Task(Of Boolean)
            If Log Is Nothing Then
                Return False
            End If

            Dim stationLog = Me.Log
            Dim HourStart = StartDateUtc

            ' The hour starting exactly at EndDateUtc is still checked. Cancellation seen here
            ' ends the loop and still returns True; only cancellation noticed after a read returns
            ' False.
            Do Until HourStart > EndDateUtc Or ct.IsCancellationRequested

                If progress IsNot Nothing Then
                    progress.CurrentActionCaption = String.Format(GeneralResources.ReadingValueText, HourStart.ToLocalTime.ToString("f"))
                    ' Percentage of the run span already covered: with a start of 00:00, an end of
                    ' 10:00 and the hour at 05:00, this gives 50.
                    progress.CurrentActionProgress = 100 * ((HourStart.Ticks - StartDateUtc.Ticks) / (EndDateUtc.Ticks - StartDateUtc.Ticks))
                End If

                ' The range runs from the hour's start index to its last index, so one call
                ' returns every item in that hour.
                Dim rd = Await stationLog.ReadItemsAsync(MyriadLog.GetSequenceWithHourStartIndex(HourStart), MyriadLog.GetSequenceWithLastIndex(HourStart), LogItemAdditionalInfoEnum.AdditionalInfoEnumFix, "")

                If ct.IsCancellationRequested Then
                    Return False
                End If

                ' A null result or an empty item list is reported once as a missing hour, keyed by
                ' the hour's start sequence, and no underrun check is made for that hour.
                If rd?.Result.LogItems Is Nothing OrElse rd.Result.LogItems.Count = 0 Then
                    results.Add(New StationReportItem(stationLog.StationId, MyriadLog.GetSequenceWithHourStartIndex(HourStart), HourStart.ToLocalTime.ToString("f"), DatabaseResources.HourMissingFromScheduledLogText))
                Else

                    ' Running length of the items that count toward the hour; only Good items
                    ' reach it.
                    Dim tot As TimeSpan = TimeSpan.Zero
                    For Each li In rd.Result.LogItems

                        ' Only the first matching case runs. The first case tests ItemType, while
                        ' the second tests EffectiveItemType.
                        Select Case True
                            ' A media-type item with no MediaId but a non-empty external reference
                            ' is warned about and not counted toward the total.
                            Case MediaEngCoreShared.IsMyriadTypeMediaItem(li.ItemType, False) AndAlso li.MediaId = 0 AndAlso li.MediaExternalReference > ""
                                Dim message As String = String.Format(DatabaseResources.MediaItemWithExternalRef01ScheduledToPlayNotYetLinkedToMediaItemText, li.MediaExternalReference.Trim, If(li.ItemTitle, "").Trim)
                                results.Add(New StationReportItem(Log.StationId, li.ItemSequence, HourStart.ToLocalTime.ToString("f"), message))
                            Case MediaEngCoreShared.IsMyriadTypeMediaItem(li.EffectiveItemType, False)
                                ' Items whose MediaId is zero or less get neither a warning nor a
                                ' length here.
                                If li.MediaId > 0 Then
                                    If li.MediaItem Is Nothing OrElse li.MediaItem.TotalLength <= TimeSpan.Zero Then
                                        Dim message As String = String.Format(DatabaseResources.MediaItem01IsScheduledToPlayMissingOrHasNoLengthText, li.MediaId, If(li.ItemTitle, ""))
                                        results.Add(New StationReportItem(Log.StationId, li.ItemSequence, HourStart.ToLocalTime.ToString("f"), message))
                                    ElseIf li.MediaItem.ContentExists = ContentExistsEnum.No Then
                                        ' An item whose content type is the enum's zero value and
                                        ' whose MediaLocation is blank gets no warning, but it
                                        ' still adds nothing to the total.
                                        If Not (li.MediaItem.ContentType = CType(0, MediaContentTypesEnum) AndAlso String.IsNullOrWhiteSpace(li.MediaItem.MediaLocation)) Then
                                            Dim message As String = String.Format(DatabaseResources.MediaItem01IsScheduledToPlayHasNoContentText, li.MediaId, If(li.ItemTitle, ""))
                                            results.Add(New StationReportItem(Log.StationId, li.ItemSequence, HourStart.ToLocalTime.ToString("f"), message))
                                        End If

                                    Else
                                        ' Only Good items that passed the checks above count
                                        ' toward the hour.
                                        Select Case li.ItemStatus

                                            Case LogItemStatusEnum.Good
                                                tot += li.EffectiveMainLength
                                        End Select
                                    End If
                                End If

                            Case Else
                                Select Case li.ItemType

                                    ' Every non-media item except the Null type counts toward the
                                    ' hour when it is Good.
                                    Case Is <> MyriadItemTypes.Null
                                        If li.ItemStatus = LogItemStatusEnum.Good Then
                                            tot += li.EffectiveMainLength
                                        End If
                                End Select
                        End Select

                        ' Runs separately from the Select above, so a Bad link or song is flagged
                        ' whichever branch handled it.
                        Select Case li.ItemType

                            Case MyriadItemTypes.Link
                                If li.ItemStatus = LogItemStatusEnum.Bad Then
                                    Dim message = DatabaseResources.UnscheduledLinkText
                                    results.Add(New StationReportItem(Log.StationId, li.ItemSequence, HourStart.ToLocalTime.ToString("f"), message))
                                End If

                            Case MyriadItemTypes.Song
                                If li.ItemStatus = LogItemStatusEnum.Bad Then
                                    Dim message = DatabaseResources.UnscheduledSongText
                                    results.Add(New StationReportItem(Log.StationId, li.ItemSequence, HourStart.ToLocalTime.ToString("f"), message))
                                End If

                        End Select

                    Next

                    ' Example: with a threshold of 55 minutes and Good items totalling 52:30.4,
                    ' the warning reports the total rounded up to 52 minutes 31 seconds.
                    If tot < stationLog.StationSettings.Scheduling.ReportLogUnderrunningThreshold Then
                        results.Add(New StationReportItem(Log.StationId, MyriadLog.GetSequenceWithHourStartIndex(HourStart), HourStart.ToLocalTime.ToString("f"), String.Format(DateTimeResources.HourOnlyHas0HhMmSsText, TrimmedTime(RoundUpToSecond(tot), TrimTimeParts.LHoursMinsSecs))))
                    End If

                End If

                ' Steps by whole hours from StartDateUtc, so each hour is aligned to the start
                ' time as given.
                HourStart += TimeSpan.FromHours(1)

            Loop
            Return True

        End Function

    End Class

End Namespace
