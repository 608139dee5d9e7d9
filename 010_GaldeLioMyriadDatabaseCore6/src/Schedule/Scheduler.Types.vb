Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule

Partial Public Class Scheduler

    ''' <summary>
    ''' The nearest known plays of an item, title, artist or album around the time being scheduled,
    ''' and where they were found. Date.MinValue means none; a HistoryLastCheckedDateUtc of
    ''' Date.MinValue means the history was never read.
    ''' </summary>
    Friend Structure ItemHistoryStruct
        Public HistoryLastCheckedDateUtc As Date
        Public HistorySource As HistorySourceEnum
        Public PreviousPlayUtc As Date
        Public NextPlayUtc As Date
        ''' <summary>
        ''' The smallest separation, in nearest-play seconds, of the plays before the time tested.
        ''' </summary>
        Public PreviousPlayRelativeSeparationSeconds As Integer?
        Public NextPlayRelativeSeparationSeconds As Integer?

        ''' <summary>
        ''' Seconds from the previous play to the given time.
        ''' </summary>
        Public Function PreviousSeparationSecondsFrom(dateUtc As Date) As Double
            Return (dateUtc - PreviousPlayUtc).TotalSeconds
        End Function

        ''' <summary>
        ''' Seconds from the given time to the next play.
        ''' </summary>
        Public Function NextSeparationSecondsFrom(dateUtc As Date) As Double
            Return (NextPlayUtc - dateUtc).TotalSeconds
        End Function
    End Structure

    ''' <summary>
    ''' The plays of one item, title, artist or album by hour (log sequence base), for the hour
    ''' protection rules. Each hour keeps its latest play.
    ''' </summary>
    Friend Class HourProtectionHistory
        Public ReadOnly Property Id As Integer
        Private ReadOnly _HourPlays As New Dictionary(Of Integer, Date)

        Public Sub New(id As Integer)
            Me.Id = id
        End Sub

        Public ReadOnly Property KnownHourSequences As IEnumerable(Of Integer)
            Get
                Return _HourPlays.Keys
            End Get
        End Property

        Public Sub AddOrUpdateHourPlay(playUtc As Date)
            Dim hourSequence = LogItemSequence.GetSequenceBaseFromUtcDateTime(playUtc)
            Dim known As Date
            If Not _HourPlays.TryGetValue(hourSequence, known) OrElse playUtc > known Then _HourPlays(hourSequence) = playUtc
        End Sub

        ''' <summary>
        ''' The play recorded in that hour, or Date.MinValue.
        ''' </summary>
        Public Function GetHourPlay(hourSequence As Integer) As Date
            Dim known As Date
            If _HourPlays.TryGetValue(hourSequence, known) Then Return known
            Return Date.MinValue
        End Function
    End Class

    ''' <summary>
    ''' A candidate of a category: its media (or a packet when MediaInfo.MediaId is negative), its
    ''' deck entry and separation, and whether an unbreakable rule already refused it.
    ''' </summary>
    Friend Class CategoryItem
        Public MediaInfo As MediaItemInfo
        Public MediaDeckItem As Media.MediaDeckItem
        Public MediaPacket As SchedulableMediaPacket
        Public Separation As TimeSpan
        Public AlreadyHardRejected As Boolean

        Public Sub New()
        End Sub

        Public Sub New(mediaItem As MediaItem, attributesStationId As Integer)
            Me.MediaInfo = New MediaItemInfo(mediaItem, attributesStationId)
        End Sub

        Public Overrides Function ToString() As String
            Return $"MediaId {MediaInfo?.MediaId}"
        End Function
    End Class

    ''' <summary>
    ''' A packet item with the scheduling information of its media.
    ''' </summary>
    Friend Class SchedulingMediaPacketItemInfo
        Inherits MediaItemInfo

        Public MediaPacketItem As MediaPacketItem
    End Class

    ''' <summary>
    ''' A media packet being scheduled: its items play in turn from NextItemToScheduleIndex.
    ''' </summary>
    Friend Class SchedulableMediaPacket
        Inherits MediaPacketInfo

        Public Items As List(Of SchedulingMediaPacketItemInfo)
        Public NextItemToScheduleIndexChanged As Boolean

        Public Function GetNextPacketItemIndex() As Integer
            If Items Is Nothing OrElse Items.Count = 0 Then Return 0
            Dim index = If(NextItemToScheduleIndex, 0)
            Return If(index >= 0 AndAlso index < Items.Count, index, 0)
        End Function

        ''' <summary>
        ''' Counts a play of the item and moves the packet on to the item after it.
        ''' </summary>
        Public Sub MarkPacketItemPlayed(index As Integer)
            If Items Is Nothing OrElse index < 0 OrElse index >= Items.Count Then Return
            Dim packetItem = Items(index).MediaPacketItem
            If packetItem IsNot Nothing Then
                packetItem.CurTimesPlayed += 1
                packetItem.CurTimesPlayedChanged = True
            End If
            NextItemToScheduleIndex = (index + 1) Mod Items.Count
            NextItemToScheduleIndexChanged = True
        End Sub
    End Class

End Class

End Namespace

Namespace Schedule
Partial Public Class Scheduler

    ''' <summary>
    ''' What choosing the items of one clock works with: the choose parameters, the clock's items,
    ''' the log they go into, and per category the candidates and the weighted category slots.
    ''' </summary>
    Friend Class ChooseClockItemsParams
        Public ReadOnly ChooseItemParams As ChooseItemsParams
        Public ReadOnly LogItems As LogItemsList
        Public ReadOnly PlayoutLog As MyriadLog
        Public ReadOnly SchedulePlusMode As Boolean
        ''' <summary>
        ''' Set when the hour is a copy of another: categories are then chosen only from those
        ''' with candidates.
        ''' </summary>
        Public ScheduleCopyOnly As Boolean
        Public ReadOnly AllSongItemsPerCategory As New Dictionary(Of Integer, List(Of CategoryItem))
        Public ReadOnly AllLinkItemsPerCategory As New Dictionary(Of Integer, List(Of CategoryItem))
        Public ReadOnly SongSlots As New List(Of Short)
        Public ReadOnly LinkSlots As New List(Of Short)

        Public Sub New(chooseItemParams As ChooseItemsParams, logItems As LogItemsList, playoutLog As MyriadLog, schedulePlusMode As Boolean)
            Me.ChooseItemParams = chooseItemParams
            Me.LogItems = logItems
            Me.PlayoutLog = playoutLog
            Me.SchedulePlusMode = schedulePlusMode
        End Sub
    End Class

    ''' <summary>
    ''' The log item scheduled (or the failed one, with a Bad status) and the items refused for it.
    ''' </summary>
    Friend Class ScheduleLogItemResult
        Public ReadOnly LogItem As LogItem
        Public ReadOnly RejectedItems As List(Of RejectedItem)

        Public Sub New(logItem As LogItem, rejectedItems As List(Of RejectedItem))
            Me.LogItem = logItem
            Me.RejectedItems = rejectedItems
        End Sub
    End Class

    ''' <summary>
    ''' The columns of the Log, MediaList and ArtistHistory rows that the history queries name
    ''' (NameOf gives the column name).
    ''' </summary>
    Friend Class LogRecord
        Public MediaId As Integer
        Public ItemTitleId As Integer
        Public AlbumId As Integer
    End Class

    Friend Class MediaListRecord
        Public ItemTitleId As Integer
    End Class

    Friend Class ArtistHistoryRecord
        Public ArtistId As Integer
    End Class

    ''' <summary>
    ''' A clock line that carries the clock it came from: an announcer line switches the rules to
    ''' those of that clock.
    ''' </summary>
    ''' <summary>
    ''' The StartYear of a clock line that takes the release year from the item's attributes.
    ''' </summary>
    Friend Enum ClockReleaseYearType
        UseItemAttribute = 0
    End Enum

    Friend Class LogItemWithClockInfo
        Inherits LogItem
        Public OriginalClock As Clock
    End Class

End Class
End Namespace
