''' <summary>
''' Filter entries that wrap a media id, clock, station-rules record or split group. Each passes a
''' display caption to FilterItemBase and keeps the wrapped object read-only.
''' </summary>
Public Class FilterMediaItem
    Inherits GaldeLio.MyriadDatabaseCore6.FilterItemBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The caption goes to the base. The parameterless constructor leaves MediaId at 0.
    ''' </summary>
    Public Sub New(mediaId As Integer, caption As String, itemType As MyriadCore6.MediaItemTypes)
        MyBase.New(caption)
        Me.MediaId = mediaId
        Me.ItemType = itemType
    End Sub

    Public Property MediaId As Integer = 0

    Public Property ItemType As MyriadCore6.MediaItemTypes

End Class

Public Class FilterClockInfo
    Inherits FilterItemBase

    Public Sub New(info As Schedule.ClockInfo)
        ' With a Nothing info, the caption becomes Nothing instead of throwing.
        MyBase.New(info?.ClockName)
        _ClockInfo = info
    End Sub

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Set only through its backing field in the constructor; Nothing after the parameterless one.
    ''' </summary>
    Public ReadOnly Property ClockInfo As Schedule.ClockInfo

    Public Overrides Property Caption As String
        Get
            Return MyBase.Caption
        End Get
        Set
            MyBase.Caption = Value
        End Set
    End Property


End Class

Public Class FilterStationRulesInfo
    Inherits FilterItemBase

    Public Sub New(info As Schedule.Rules.StationRulesInformation)
        ' A Nothing info gives a Nothing caption.
        MyBase.New(info?.ElementName)
        _StationRulesInfo = info
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property StationRulesInfo As Schedule.Rules.StationRulesInformation

End Class
Public Class FilterSplitGroup
    Inherits FilterItemBase


    Public Sub New(info As MyriadCore6.Splits.SplitGroup)
        ' The caption is built as "GroupId: GroupTitle", for example group 3 titled News gives "3:
        ' News". A Nothing info gives ": ".
        MyBase.New(String.Format("{0}: {1}", info?.GroupId, info?.GroupTitle))
        _SplitGroup = info
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property SplitGroup As MyriadCore6.Splits.SplitGroup

    Public Overrides Property Caption As String
        Get
            Return MyBase.Caption
        End Get
        Set
            MyBase.Caption = Value
        End Set
    End Property

End Class
