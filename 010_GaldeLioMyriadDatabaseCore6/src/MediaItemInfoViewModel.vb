Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' The day and hour play history of one media item and its artists, read from the station's
''' scheduled log.
''' </summary>
Public Class MediaItemInfoViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property StartDateTime As DateTime
    Public Property EndDateTime As DateTime
    Public Property MediaItemViewModel As MediaItemViewModel
    ''' <summary>
    ''' The log entry whose own play the history leaves out.
    ''' </summary>
    Public Property IgnoreLogReference As Integer

    Private _IsReadingScheduleHistory As Boolean
    Public Property IsReadingScheduleHistory As Boolean
        Get
            Return _IsReadingScheduleHistory
        End Get
        Set(value As Boolean)
            If _IsReadingScheduleHistory <> value Then
                _IsReadingScheduleHistory = value
                NotifyPropertyChanged(NameOf(IsReadingScheduleHistory))
            End If
        End Set
    End Property

    Public Event ScheduledHistoryChanged As EventHandler(Of EventArgs)
    Private _ScheduledLogHistory As List(Of ItemDayHourCount)
    ''' <summary>
    ''' One entry a day from the start of the first week to the end of the last, a blank entry
    ''' between weeks, then any day outside them that had plays.
    ''' </summary>
    Public Property ScheduledLogHistory As List(Of ItemDayHourCount)
        Get
            Return _ScheduledLogHistory
        End Get
        Set(value As List(Of ItemDayHourCount))
            If _ScheduledLogHistory Is Nothing OrElse Not _ScheduledLogHistory.Equals(value) Then
                _ScheduledLogHistory = value
                NotifyPropertyChanged(NameOf(ScheduledLogHistory))
                RaiseEvent ScheduledHistoryChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(curMediaItemVm As MediaItemViewModel, ignoreLogReference As Integer)
        Me.MediaItemViewModel = curMediaItemVm
        Me.IgnoreLogReference = ignoreLogReference
    End Sub

    ''' <summary>
    ''' Counts the played log entries of the item (ItemPlayCount) and of other items by the given
    ''' artists (ArtistPlayCount) for each local day and hour of the whole weeks from startDate to
    ''' endDate (UTC when datesAreUtc, else local). False when there is nothing to read, no log, or
    ''' the read is cancelled.
    ''' </summary>
    Public Async Function ReadScheduledLogHistoryAsync(database As MyriadDatabase, stationId As Integer, startDate As DateTime, endDate As DateTime, mediaId As Integer, artists As List(Of Integer), datesAreUtc As Boolean, ct As Threading.CancellationToken, silentMode As Boolean) As Task(Of Boolean)
        If database Is Nothing OrElse stationId < 0 OrElse startDate = Nothing Then Return False
        If mediaId <= 0 AndAlso (artists Is Nothing OrElse artists.Count = 0) Then Return False
        Dim startDateLocal = If(datesAreUtc, DateTime.SpecifyKind(startDate, DateTimeKind.Utc).ToLocalTime, startDate)
        Dim endDateLocal = If(datesAreUtc, DateTime.SpecifyKind(endDate, DateTimeKind.Utc).ToLocalTime, endDate)
        Dim log = database.GetSharedPlayoutLog(stationId, silentMode)
        If log Is Nothing Then Return False

        IsReadingScheduleHistory = True
        ScheduledLogHistory = Nothing
        Try
            StartDateTime = DateTime.SpecifyKind(StartOfWeek(startDateLocal), DateTimeKind.Local)
            EndDateTime = DateTime.SpecifyKind(StartOfWeek(endDateLocal).AddDays(6), DateTimeKind.Local)
            Dim history As New List(Of ItemDayHourCount)
            Dim day = StartDateTime
            While day <= EndDateTime
                For i = 1 To 7
                    history.Add(New ItemDayHourCount() With {.ScheduledDate = day})
                    day = day.AddDays(1)
                Next
                If day < EndDateTime Then history.Add(New ItemDayHourCount())
            End While

            ' Adds one play at the entry's local day and hour, to the item or the artist count.
            Dim addPlay = Sub(sequenceBase As Integer, isArtistPlay As Boolean)
                              Dim playLocal = LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime
                              Dim dayCount = history.FirstOrDefault(Function(h) h.ScheduledDate = playLocal.Date)
                              If dayCount Is Nothing Then
                                  dayCount = New ItemDayHourCount() With {.ScheduledDate = playLocal.Date}
                                  history.Add(dayCount)
                              End If
                              If dayCount.HourCount(playLocal.Hour) Is Nothing Then dayCount.HourCount(playLocal.Hour) = New ItemDayHourCount.HourCountClass
                              With dayCount.HourCount(playLocal.Hour)
                                  If isArtistPlay Then .ArtistPlayCount += 1 Else .ItemPlayCount += 1
                                  ' Without an item, the hour's item count follows its artist count.
                                  If isArtistPlay AndAlso mediaId <= 0 Then .ItemPlayCount = .ArtistPlayCount
                              End With
                          End Sub

            Using db = Await database.GetNewDbConnectionAsync(False)
                If db Is Nothing Then Return False
                Dim queries As New List(Of Tuple(Of String, Integer, Boolean))
                If mediaId > 0 Then queries.Add(Tuple.Create("SELECT [Log].SequenceBase FROM [Log] WHERE [Log].MediaId=@Id AND [Log].Reference<>@IgnoreReference AND [Log].ItemStatus=@ItemStatus AND [Log].SequenceBase>=@StartSequence AND [Log].SequenceBase<@EndSequence", mediaId, False))
                If artists IsNot Nothing Then
                    For Each artistId In artists
                        queries.Add(Tuple.Create("SELECT [Log].SequenceBase FROM [Log] INNER JOIN MediaArtists ON [Log].MediaId=MediaArtists.MediaId WHERE MediaArtists.ArtistId=@Id AND [Log].MediaId<>@IgnoreMediaId AND [Log].Reference<>@IgnoreReference AND [Log].ItemStatus=@ItemStatus AND [Log].SequenceBase>=@StartSequence AND [Log].SequenceBase<@EndSequence", artistId, True))
                    Next
                End If
                For Each query In queries
                    If ct.IsCancellationRequested Then Return False
                    Using command As New SqlClient.SqlCommand(log.ProcessSqlString(query.Item1), db)
                        command.Parameters.Add("@Id", SqlDbType.Int).Value = query.Item2
                        command.Parameters.Add("@IgnoreMediaId", SqlDbType.Int).Value = mediaId
                        command.Parameters.Add("@IgnoreReference", SqlDbType.Int).Value = IgnoreLogReference
                        command.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = CInt(LogItemStatusEnum.Played)
                        command.Parameters.Add("@StartSequence", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(StartDateTime.ToUniversalTime)
                        command.Parameters.Add("@EndSequence", SqlDbType.Int).Value = LogItemSequence.GetSequenceBaseFromUtcDateTime(EndDateTime.AddDays(1).ToUniversalTime)
                        Using reader = Await command.ExecuteReaderAsync(ct)
                            While Await reader.ReadAsync(ct)
                                addPlay(DatabaseMethods.SafeItem(Of Integer)(reader, "SequenceBase", 0), query.Item3)
                            End While
                        End Using
                    End Using
                Next
            End Using
            ScheduledLogHistory = history
            Return True
        Catch ex As OperationCanceledException
            Return False
        Catch ex As Exception
            ___BRDebug.ReportError($"reading the Scheduled Log History for Media Item {mediaId}", ex, silentMode)
            Return False
        Finally
            IsReadingScheduleHistory = False
        End Try
    End Function

End Class
