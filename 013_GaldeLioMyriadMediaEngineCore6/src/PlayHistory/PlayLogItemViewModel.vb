' Wraps one PlayLogItem for display, adding names that are set from outside (title, first artist,
' location, network, station) and read-only text derived from the wrapped entry, all serialised
' under short JSON keys. The derived properties are recomputed on every read from PlayLog and the
' clock and raise no change events of their own; only PlayLog and the name properties announce
' changes. ToAdvertLogItem combines the wrapped entry with the display title and artist to build
' an advert log record.
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6.Media
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json
Imports NodaTime
Imports GaldeLio.MyriadMediaEngineCore6.Adverts

Namespace PlayHistory
Public Class PlayLogItemViewModel
    Implements INotifyPropertyChanged
#Region "Constructors"
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Assigns through the setter, so PropertyChanged fires for PlayLog, though no handler can be
    ''' attached yet during construction.
    ''' </summary>
    Public Sub New(playLog As PlayLogItem)
        Me.New
        Me.PlayLog = playLog
    End Sub

#End Region

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private Const prp_PlayLog As String = "PlayLog"
    <JsonProperty(PropertyName:="plg", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property PlayLog As PlayLogItem
        Get
            Return Me._PlayLog
        End Get
        Set(value As PlayLogItem)
            ' With no entry held, any assignment, Nothing included, goes through and notifies.
            ' Otherwise Equals decides, and since PlayLogItem does not override it, this compares
            ' references.
            If Me._PlayLog Is Nothing OrElse Not Me._PlayLog.Equals(value) Then
                Me._PlayLog = value
                Me.NotifyPropertyChanged(PlayLogItemViewModel.prp_PlayLog)
            End If
        End Set
    End Property
    Private _PlayLog As PlayLogItem

    Public Overrides Function ToString() As String
        If Me._PlayLog IsNot Nothing Then
            Return Me._PlayLog.ToString
        Else
            Return MyBase.ToString
        End If
    End Function

    <JsonProperty(PropertyName:="stdl", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public ReadOnly Property StartDateLocal As DateTime
        Get
            ' Nothing for a DateTime is its default value, so with no entry the result is
            ' DateTime.MinValue, which the Ignore setting leaves out of the JSON.
            If Me._PlayLog Is Nothing Then
                Return Nothing
            Else
                Return Me._PlayLog.StartDateTimeUtc.ToLocalTime
            End If
        End Get
    End Property

    <JsonProperty(PropertyName:="fslt", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public ReadOnly Property FriendlyStartLocalTimeText As String
        Get
            ' Nothing when no entry is held, so JSON omits it.
            If Me._PlayLog Is Nothing Then Return Nothing
            Return GetFriendlyLocalTimeText(Me._PlayLog.StartDateTimeUtc, False)
        End Get
    End Property

    <DefaultValue("")>
    <JsonProperty(PropertyName:="stds", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public ReadOnly Property StartDateShortString As String
        Get
            If Me._PlayLog Is Nothing Then
                Return ""
            Else
                ' Elapsed time runs from the UTC start to the current UTC clock, so the text is
                ' only current as of the moment it is read. A start in the future gives a negative
                ' minute count.
                Dim dif As TimeSpan = Date.UtcNow.Subtract(Me._PlayLog.StartDateTimeUtc)
                Dim elapsed As NodaTime.Period
                Dim totalMinutes As Double = dif.TotalMinutes
                If totalMinutes < 60 Then 'Show minutes
                    ' Minutes are rounded to the nearest whole number: 42.6 minutes gives "43m",
                    ' and 59.6 minutes still falls in this branch and shows "60m".
                    Return Math.Round(dif.TotalMinutes).ToString & "m"
                ElseIf totalMinutes < 60 * 24 Then 'Show Hours and Minutes
                    ' Both instants are UTC clock readings turned into NodaTime local date-times,
                    ' so the period is computed on one clock without zone shifts. PeriodUnits are
                    ' flags, so + combines them; for example, 3 h 25 m elapsed gives "3h 25m".
                    elapsed = Period.Between(LocalDateTime.FromDateTime(Me._PlayLog.StartDateTimeUtc), LocalDateTime.FromDateTime(Date.UtcNow), NodaTime.PeriodUnits.Hours + NodaTime.PeriodUnits.Minutes)
                    Return String.Format("{0}h {1}m", elapsed.Hours, elapsed.Minutes)
                Else
                    ' From one day onward, weeks, days and hours are shown and minutes are
                    ' dropped: 10 days 5 hours gives "1w 3d 5h", and 3 days 2 hours gives "3d 2h".
                    elapsed = Period.Between(LocalDateTime.FromDateTime(Me._PlayLog.StartDateTimeUtc), LocalDateTime.FromDateTime(Date.UtcNow), NodaTime.PeriodUnits.Weeks + NodaTime.PeriodUnits.Days + NodaTime.PeriodUnits.Hours)
                    If elapsed.Weeks > 0 Then
                        Return String.Format("{0}w {1}d {2}h", elapsed.Weeks, elapsed.Days, elapsed.Hours)
                    Else
                        Return String.Format("{0}d {1}h", elapsed.Days, elapsed.Hours)
                    End If
                End If
            End If
        End Get
    End Property

    <JsonProperty(PropertyName:="endl", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public ReadOnly Property EndDateLocal As DateTime
        Get
            If Me._PlayLog Is Nothing Then
                Return Nothing
            Else
                Return Me._PlayLog.EndDateTimeUtc.ToLocalTime
            End If
        End Get
    End Property

    <JsonProperty(PropertyName:="felt", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public ReadOnly Property FriendlyEndLocalTimeText As String
        Get
            ' Like the start text, this is Nothing when no entry is held.
            If Me._PlayLog Is Nothing Then Return Nothing
            Return GetFriendlyLocalTimeText(Me._PlayLog.EndDateTimeUtc, False)
        End Get
    End Property

    Private Const prp_ItemTitle As String = "ItemTitle"
    ''' <summary>
    ''' An empty title is left out of the JSON because of the DefaultValue attribute combined with
    ''' Ignore.
    ''' </summary>
    <DefaultValue("")>
    <JsonProperty(PropertyName:="tit", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property ItemTitle As String
        Get
            Return Me._ItemTitle
        End Get
        Set(value As String)
            ' As with the other name setters, a stored Nothing lets any assignment through with an
            ' event.
            If Me._ItemTitle Is Nothing OrElse Not Me._ItemTitle.Equals(value) Then
                Me._ItemTitle = value
                Me.NotifyPropertyChanged(PlayLogItemViewModel.prp_ItemTitle)
            End If
        End Set
    End Property
    Private _ItemTitle As String

    Private Const prp_FirstArtistName As String = "FirstArtistName"
    <JsonProperty(PropertyName:="art", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property FirstArtistName As String
        Get
            Return _FirstArtistName
        End Get
        Set(value As String)
            If Me._FirstArtistName Is Nothing OrElse Not Me._FirstArtistName.Equals(value) Then
                Me._FirstArtistName = value
                Me.NotifyPropertyChanged(PlayLogItemViewModel.prp_FirstArtistName)
            End If
        End Set
    End Property
    Private _FirstArtistName As String

    Private Const prp_LocationName As String = "LocationName"
    <JsonProperty(PropertyName:="loc", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property LocationName As String
        Get
            Return _LocationName
        End Get
        Set(value As String)
            If Me._LocationName Is Nothing OrElse Not Me._LocationName.Equals(value) Then
                Me._LocationName = value
                Me.NotifyPropertyChanged(PlayLogItemViewModel.prp_LocationName)
            End If
        End Set
    End Property
    Private _LocationName As String

    Private Const prp_LocationNetworkName As String = "LocationNetworkName"
    <JsonProperty(PropertyName:="lnn", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property LocationNetworkName As String
        Get
            Return Me._LocationNetworkName
        End Get
        Set(value As String)
            If Me._LocationNetworkName Is Nothing OrElse Not Me._LocationNetworkName.Equals(value) Then
                Me._LocationNetworkName = value
                Me.NotifyPropertyChanged(PlayLogItemViewModel.prp_LocationNetworkName)
            End If
        End Set
    End Property
    Private _LocationNetworkName As String

    Private Const prp_StationName As String = "StationName"
    <JsonProperty(PropertyName:="stn", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property StationName As String
        Get
            Return Me._StationName
        End Get
        Set(value As String)
            If Me._StationName Is Nothing OrElse Not Me._StationName.Equals(value) Then
                Me._StationName = value
                Me.NotifyPropertyChanged(PlayLogItemViewModel.prp_StationName)
            End If
        End Set
    End Property
    Private _StationName As String

    <DefaultValue("")>
    <JsonProperty(PropertyName:="oac", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public ReadOnly Property OnAirCaption As String
        Get
            ' Empty when no entry is held or the mode is None; otherwise the text comes from
            ' EnumFunctions.EnumDescription for the flag value.
            If Me._PlayLog Is Nothing Then Return ""
            If Me._PlayLog.OnAirMode = PlayLogItem.OnAirModeFlags.None Then Return ""
            Return EnumFunctions.EnumDescription(Me._PlayLog.OnAirMode)
        End Get
    End Property
    <DefaultValue("")>
    <JsonProperty(PropertyName:="seg", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public ReadOnly Property SegmentCaption As String
        Get
            If Me._PlayLog Is Nothing Then Return ""
            ' No caption when the play mode is Null or the segment type is Other; any other
            ' segment type is described through EnumFunctions.EnumDescription.
            If Me._PlayLog.PlayMode = MediaPlayerState.PlayModeEnum.Null Then Return ""
            Select Case Me._PlayLog.SegmentType
                Case MediaPlayerState.SegmentTypeEnum.Other
                    Return ""
                Case Else
                    Return EnumFunctions.EnumDescription(Me._PlayLog.SegmentType)
            End Select
        End Get
    End Property
    <DefaultValue("")>
    <JsonProperty(PropertyName:="str", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public ReadOnly Property StretchCaption As String
        Get
            If Me._PlayLog Is Nothing Then Return ""
            ' Rates of 0.0 and 1.0 show nothing. Above 1.0 the excess appears with a minus sign,
            ' and below 1.0 the shortfall with a plus sign, formatted as whole percentages by P0:
            ' 1.1 gives a minus and 10 percent, and 0.95 gives a plus and 5 percent.
            Select Case Me._PlayLog.PlayRate
                Case 0.0, 1.0
                    Return ""
                Case Is > 1.0
                    Return "-" & (Me._PlayLog.PlayRate - 1).ToString("P0")
                Case Else
                    Return "+" & (1 - Me._PlayLog.PlayRate).ToString("P0")
            End Select
        End Get
    End Property



    Public Function ToAdvertLogItem() As AdvertLogItem
        ' Returns Nothing rather than an empty record when no entry is held.
        If Me.PlayLog Is Nothing Then
            Return Nothing
        Else
            Dim ali As New AdvertLogItem
            ' Start time and played duration both go through ModGeneral.RoundUpToSecond before
            ' being stored on the advert record.
            ali.DateTimeUtc = ModGeneral.RoundUpToSecond(Me.PlayLog.StartDateTimeUtc)
            ' Uses the MediaId getter, which falls back to the attached item's id when the entry's
            ' own id is zero.
            ali.MediaId = Me.PlayLog.MediaId
            ' Nothing when the entry has no media item attached.
            ali.MediaExternalReference = Me.PlayLog.MediaItem?.ExternalReference
            ' Title and subtitle come from this view model's display fields rather than from the
            ' wrapped entry, so they are Nothing unless ItemTitle and FirstArtistName were set
            ' beforehand.
            ali.AdvertTitle = Me.ItemTitle
            ali.AdvertSubTitle = Me.FirstArtistName
            ali.Duration = ModGeneral.RoundUpToSecond(Me.PlayLog.PlayedDuration)
            ali.SchedulerReference = Me.PlayLog.ExtSchedulerReference
            Return ali
        End If
    End Function
End Class
End Namespace
