' Holds the working data for advert scheduling: breaks with their adverts and limits, per-advert
' state kept by hour index 0 to 23, and the parameters that turn requested start and end times
' into whole-day scheduling bounds. AdvertSchedulerBreak works out its length from the advert and
' tail durations of each AdvertInfo it holds. AdvertInfo fills its hour-keyed dictionaries for all
' 24 hours in its constructor, and ClearPlayCounts resets only some of them. AdvertScheduleParams
' recalculates its first and last hour bounds whenever the requested times change, and raises
' change notifications for both the UTC and local forms.
Imports Newtonsoft.Json
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Adverts
<DebuggerDisplay("{BreakTime} Break, {AdvertInfos.Count} adverts, duration {BreakLength}")>
Friend Class AdvertSchedulerBreak

    Public Property AdvertInfos As New List(Of AdvertInfo)

    Public Property BreakCategory As Integer

    Public Property LogHour As Integer

    Public Property BreakReferenceDateUtc As Date

    Public Property BreakTime As TimeSpan
    Public Property IsLocked As Boolean

    Public Property MaxBreakDuration As TimeSpan?
    Public Property MaxAdvertsInBreak As Integer?

    Public Property RejectedItems As List(Of Schedule.RejectedItem)
    Public ReadOnly Property BreakLength As TimeSpan
        Get
            ' Adds each slot's advert length and tail length in seconds, so a 30s advert with a 5s
            ' tail plus a 20s advert with no tail gives 55s; an empty break gives zero.
            Return TimeSpan.FromSeconds(AdvertInfos.Select(Function(slot) slot.Duration.TotalSeconds + slot.TailDuration.TotalSeconds).Sum)
        End Get
    End Property
End Class

<DebuggerDisplay("{Advert.MediaId} {Advert.MediaItem.ItemTitle} {Advert.Advertiser.AdvertiserInfo?.ArtistName}")>
Friend Class AdvertInfo


    Public Advert As Advert
    Public AdvertLine As AdvertLine

    ''' <summary>
    ''' The three dictionaries here are keyed by hour 0 to 23 and filled by the constructor, so
    ''' reading any of those hours never hits a missing key.
    ''' </summary>
    Public AlreadyScheduledInfo As New Dictionary(Of Integer, Integer)
    Public RequiredPlayCountInfo As New Dictionary(Of Integer, PlayCountInfo)
    Public NumberPlaysScheduled As New Dictionary(Of Integer, Integer)

    Public TailMediaItem As MediaItem
    Public Collisions As New Dictionary(Of Integer, CollisionTypeEnum)

    ''' <summary>
    ''' Unlike the hour dictionaries above, this one starts empty, so indexing an hour that was
    ''' never added throws KeyNotFoundException.
    ''' </summary>
    Public RejectedForHour As New Dictionary(Of Integer, Boolean)

    Public IsTop As Boolean
    Public IsTail As Boolean
    Public Function HasTailItem() As Boolean
        Return TailMediaItem IsNot Nothing
    End Function
    ''' <summary>
    ''' Top is tested first, so an advert flagged both Top and Tail sorts as Top.
    ''' </summary>
    Public Function BreakSortOrdering() As AdvertLine.PositionInBreakEnum
        If IsTop Then
            Return AdvertLine.PositionInBreakEnum.Top
        ElseIf IsTail Then
            Return AdvertLine.PositionInBreakEnum.Tail
        Else
            Return AdvertLine.PositionInBreakEnum.Automatic
        End If
    End Function
    Public Sub New()
        For i = 0 To 23
            RequiredPlayCountInfo.Add(i, New PlayCountInfo)
            NumberPlaysScheduled.Add(i, 0)
            AlreadyScheduledInfo.Add(i, 0)
        Next
    End Sub

    Public Sub ClearPlayCounts()
        For i As Integer = 0 To 23
            ' PlayCountInfo is a Structure, so info is a copy; the write back on the next lines is
            ' what makes the reset stick in the dictionary.
            Dim info = RequiredPlayCountInfo(i)
            info.Count = 0
            info.Range = RangeEnum.None
            RequiredPlayCountInfo(i) = info
            ' AlreadyScheduledInfo is left as it is, so counts of plays already placed survive a
            ' reset of the required and scheduled counts.
            NumberPlaysScheduled(i) = 0

        Next
    End Sub

    Public Categories As New List(Of Integer)

    Public ReadOnly Property Duration As TimeSpan
        Get
            If Advert?.MediaItem IsNot Nothing Then
                ' Taking the Max against zero keeps a negative media length from shortening
                ' BreakLength.
                Return ModGeneral.Max(Advert.MediaItem.TotalLength, TimeSpan.Zero)
            Else
                Return TimeSpan.Zero
            End If
        End Get
    End Property

    Public ReadOnly Property TailDuration As TimeSpan
        Get
            If TailMediaItem IsNot Nothing Then
                Return ModGeneral.Max(TailMediaItem.MediaLength.Length, TimeSpan.Zero)
            Else
                Return TimeSpan.Zero
            End If
        End Get
    End Property
    Public ReadOnly Property FrictionWeighting As Integer
        Get
            ' Hard collisions count double, so two hard and one soft collision give a weighting of
            ' 5.
            Dim hard = Collisions.Where(Function(c) c.Value = CollisionTypeEnum.Hard).Count * 2
            Dim soft = Collisions.Where(Function(c) c.Value = CollisionTypeEnum.Soft).Count
            Return hard + soft
        End Get
    End Property
End Class
Public Class AdvertScheduleParams
    Inherits ScheduleLogsParamsBase

    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            ' Notifies only on an actual change, so assigning the same value raises no event.
            If Not _StationId.Equals(value) Then
                _StationId = value
                Me.NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property
    Private _StationId As Integer

    Public Property RequestedStartTimeUtc As Date
        Get
            Return _RequestedStartTimeUtc
        End Get
        Set(value As Date)
            If Not _RequestedStartTimeUtc.Equals(value) Then
                _RequestedStartTimeUtc = value
                ' Snaps to local midnight of the start date, then converts back to UTC; a request
                ' for 14:30 local gives 00:00 local that day. This goes through the private setter
                ' so its own notifications fire.
                FirstHourToScheduleUtc = value.ToLocalTime.Date.ToUniversalTime
                Me.NotifyPropertyChanged("RequestedStartTimeUtc")
            End If
        End Set
    End Property
    Private _RequestedStartTimeUtc As Date

    'Uses RequestedStartTimeUtc to calculate the first full hour to schedule adverts in
    Public Property FirstHourToScheduleUtc As Date
        Get
            Return _FirstHourToScheduleUtc
        End Get
        Private Set(value As Date)
            If Not _FirstHourToScheduleUtc.Equals(value) Then
                _FirstHourToScheduleUtc = value
                Me.NotifyPropertyChanged("FirstHourToScheduleUtc")
                Me.NotifyPropertyChanged("FirstHourToScheduleLocal")
            End If
        End Set
    End Property
    Private _FirstHourToScheduleUtc As Date

    ''' <summary>
    ''' Left out of JSON because it is always derived from the UTC value.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property FirstHourToScheduleLocal As Date
        Get
            Return FirstHourToScheduleUtc.ToLocalTime
        End Get
    End Property

    Public Property RequestedEndTimeUtc As Date
        Get
            Return _RequestedEndTimeUtc
        End Get
        Set(value As Date)
            If Not _RequestedEndTimeUtc.Equals(value) Then
                _RequestedEndTimeUtc = value
                ' Snaps to the last second of the local end date, 23:59:59 local, expressed in
                ' UTC.
                LastHourToScheduleUtc = value.ToLocalTime.Date.AddDays(1).AddSeconds(-1).ToUniversalTime
                Me.NotifyPropertyChanged("RequestedEndTimeUtc")
            End If
        End Set
    End Property
    Private _RequestedEndTimeUtc As Date


    'Uses RequestedEndTimeUtc to calculate the last full hour to schedule adverts in
    Public Property LastHourToScheduleUtc As Date
        Get
            Return _LastHourToScheduleUtc
        End Get
        Private Set(value As Date)
            If Not _LastHourToScheduleUtc.Equals(value) Then
                _LastHourToScheduleUtc = value
                Me.NotifyPropertyChanged("LastHourToScheduleUtc")
                Me.NotifyPropertyChanged("LastHourToScheduleLocal")
            End If
        End Set
    End Property
    Private _LastHourToScheduleUtc As Date

    <JsonIgnore>
    Public ReadOnly Property LastHourToScheduleLocal As Date
        Get
            Return LastHourToScheduleUtc.ToLocalTime
        End Get
    End Property

    Public Property AdvertsLockedBeforeDateTimeUtc As DateTime
        Get
            Return _AdvertsLockedBeforeDateTimeUtc
        End Get
        Set(value As DateTime)
            ' Unlike the other setters, this one raises no change notification.
            _AdvertsLockedBeforeDateTimeUtc = value
        End Set
    End Property
    Private _AdvertsLockedBeforeDateTimeUtc As DateTime

    Public Property CreateLogFiles As Boolean
        Get
            Return _CreateLogFiles
        End Get
        Set(value As Boolean)
            If Not _CreateLogFiles.Equals(value) Then
                _CreateLogFiles = value
                Me.NotifyPropertyChanged("CreateLogFiles")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to True, as does MergeIntoScheduleLog below.
    ''' </summary>
    Private _CreateLogFiles As Boolean = True

    Property MergeIntoScheduleLog As Boolean
        Get
            Return _MergeIntoScheduleLog
        End Get
        Set(value As Boolean)
            If Not _MergeIntoScheduleLog.Equals(value) Then
                _MergeIntoScheduleLog = value
                Me.NotifyPropertyChanged("MergeIntoScheduleLog")
            End If
        End Set
    End Property
    Private _MergeIntoScheduleLog As Boolean = True
    Public Sub New()
        MyBase.New(ScheduleReasonEnum.AdvertSchedule)
        ' Sets the lock point to the last second of the current UTC hour; at 10:20 UTC it becomes
        ' 10:59:59 UTC today.
        AdvertsLockedBeforeDateTimeUtc = Date.UtcNow.Date.AddHours(Date.UtcNow.Hour).AddSeconds(3599)
    End Sub
    Public Sub New(startDateUtc As Date, endDateUtc As Date, stationId As Integer, reason As ScheduleReasonEnum)
        MyBase.New(reason)

        AdvertsLockedBeforeDateTimeUtc = Date.UtcNow.Date.AddHours(Date.UtcNow.Hour).AddSeconds(3599)

        ' Assigning through the properties rather than the fields is what derives
        ' FirstHourToScheduleUtc and LastHourToScheduleUtc.
        Me.RequestedStartTimeUtc = startDateUtc
        Me.RequestedEndTimeUtc = endDateUtc
        Me.StationId = stationId

    End Sub


End Class

Friend Class AdvertFailInfo

    Public FailReason As Schedule.Rules.RuleBase.RuleNumberEnum?
    Public RelatedId1 As Integer?
    Public RelatedId2 As Integer?

End Class
''' <summary>
''' Being a Structure, a PlayCountInfo read from a dictionary or list is a copy; changes must be
''' assigned back.
''' </summary>
<DebuggerDisplay("Count: {Count}, Range: {Range}")>
Public Structure PlayCountInfo
    Public Property Count As Integer
    Public Property Range As RangeEnum
End Structure
End Namespace
