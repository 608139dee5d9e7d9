' Declares the play-log contract, which adds an entry and reads entries for display. The nested
' ReadDisplayItemsParams class holds the filter for those reads and raises PropertyChanged
' whenever a value really changes, so a bound view can edit it directly. Its start and end times
' keep start no later than end. When a setter breaks that order, it moves the other bound by one
' hour through the other property, so both changes raise events.
Imports System.Threading
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory
Imports GaldeLio.MyriadCore6

Public Interface IPlayLog
    '*****************************************************************************************************************
    'PlayLog Functions
    '*****************************************************************************************************************

    Function AddPlayLogAsync(playLogItem As PlayLogItem, silentMode As Boolean) As Task(Of Boolean)

    ''' <summary>
    ''' Returns view models built from the filter in params; the CancellationToken lets a long read
    ''' be abandoned.
    ''' </summary>
    Function ReadDisplayItemsAsync(params As ReadDisplayItemsParams, ct As CancellationToken, silentMode As Boolean) As Task(Of List(Of PlayLogItemViewModel))

    Class ReadDisplayItemsParams
        Implements System.ComponentModel.INotifyPropertyChanged

        Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises the event only after the backing field holds the new value, so a handler that
        ''' reads the property sees the update.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Defaults to local midnight today, converted to UTC. For example, at UTC+2 this becomes
        ''' 22:00 UTC on the previous day.
        ''' </summary>
        Private _StartDateTimeUtc As Date = Date.Today.ToUniversalTime
        Public Property StartDateTimeUtc As Date
            Get
                Return _StartDateTimeUtc
            End Get
            Set(value As Date)
                ' The equality guard skips redundant events. It also stops the start and end
                ' setters from calling each other endlessly.
                If Not _StartDateTimeUtc.Equals(value) Then
                    _StartDateTimeUtc = value
                    NotifyPropertyChanged("StartDateTimeUtc")
                    ' If start passes end, end becomes start plus one hour. For example, start
                    ' 15:00 with end 14:00 gives end 16:00; the end setter then finds 16:00 is not
                    ' before 15:00 and stops.
                    If _StartDateTimeUtc > _EndDateTimeUtc Then
                        EndDateTimeUtc = _StartDateTimeUtc.AddHours(1)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to one second before tomorrow's local midnight (23:59:59 today), converted to
        ''' UTC. Together with the start default, this covers the whole local day.
        ''' </summary>
        Private _EndDateTimeUtc As Date = (Date.Today.AddDays(1).AddSeconds(-1)).ToUniversalTime
        Public Property EndDateTimeUtc As Date
            Get
                Return _EndDateTimeUtc
            End Get
            Set(value As Date)
                If Not _EndDateTimeUtc.Equals(value) Then
                    _EndDateTimeUtc = value
                    NotifyPropertyChanged("EndDateTimeUtc")
                    ' This mirrors the start setter: end 09:00 with start 10:00 moves start to
                    ' 08:00, which is not after 09:00, so the exchange ends after one step.
                    If _EndDateTimeUtc < _StartDateTimeUtc Then
                        StartDateTimeUtc = _EndDateTimeUtc.AddHours(-1)
                    End If
                End If
            End Set
        End Property

        Private _OnAirOnly As Boolean = True
        Public Property OnAirOnly As Boolean
            Get
                Return _OnAirOnly
            End Get
            Set(value As Boolean)
                ' Each plain setter below uses the same pattern: compare, store, then notify.
                ' Assigning an unchanged value raises nothing.
                If Not _OnAirOnly.Equals(value) Then
                    _OnAirOnly = value
                    NotifyPropertyChanged("OnAirOnly")
                End If
            End Set
        End Property

        Private _IncludePreviews As Boolean = False
        Public Property IncludePreviews As Boolean
            Get
                Return _IncludePreviews
            End Get
            Set(value As Boolean)
                If Not _IncludePreviews.Equals(value) Then
                    _IncludePreviews = value
                    NotifyPropertyChanged("IncludePreviews")
                End If
            End Set
        End Property

        Private _StationId As Integer = 0
        ''' <summary>
        ''' Station Id - Set to 0 to ignore StationID
        ''' </summary>
        ''' <returns></returns>
        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set(value As Integer)
                If Not _StationId.Equals(value) Then
                    _StationId = value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        Private _LocationId As Integer = 0
        Public Property LocationId As Integer
            Get
                Return _LocationId
            End Get
            Set(value As Integer)
                If Not _LocationId.Equals(value) Then
                    _LocationId = value
                    NotifyPropertyChanged("LocationId")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the date pair, the media id setters do not adjust each other, so StartMediaId can
        ''' be set above EndMediaId.
        ''' </summary>
        Private _UseMediaIdRange As Boolean
        Public Property UseMediaIdRange As Boolean
            Get
                Return _UseMediaIdRange
            End Get
            Set(value As Boolean)
                If Not _UseMediaIdRange.Equals(value) Then
                    _UseMediaIdRange = value
                    NotifyPropertyChanged("UseMediaIdRange")
                End If
            End Set
        End Property

        Private _StartMediaId As Integer = 1
        ''' <summary>
        ''' Start mediaID (set to 1 to ignore)
        ''' </summary>
        ''' <returns></returns>
        Public Property StartMediaId As Integer
            Get
                Return _StartMediaId
            End Get
            Set(value As Integer)
                If Not _StartMediaId.Equals(value) Then
                    _StartMediaId = value
                    NotifyPropertyChanged("StartMediaId")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read from DatabaseSettings.MaximumPossibleMediaId each time an instance is created.
        ''' </summary>
        Private _EndMediaId As Integer = DatabaseSettings.MaximumPossibleMediaId
        ''' <summary>
        ''' End media ID (use MaximumPossibleMediaID to acommodate all media items we can hold in database).
        ''' </summary>
        ''' <returns></returns>
        Public Property EndMediaId As Integer
            Get
                Return _EndMediaId
            End Get
            Set(value As Integer)
                If Not _EndMediaId.Equals(value) Then
                    _EndMediaId = value
                    NotifyPropertyChanged("EndMediaId")
                End If
            End Set
        End Property

        Private _UseItemType As Boolean
        Public Property UseItemType As Boolean
            Get
                Return _UseItemType
            End Get
            Set(value As Boolean)
                If Not _UseItemType.Equals(value) Then
                    _UseItemType = value
                    NotifyPropertyChanged("UseItemType")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to three flags combined: songs, jingles and voice tracks.
        ''' </summary>
        Private _ItemType As MediaItemTypes = MediaItemTypes.Song Or MediaItemTypes.Jingle Or MediaItemTypes.VoiceTrack
        ''' <summary>
        ''' Only return this item type (mediaItemTypes flags)
        ''' </summary>
        ''' <returns></returns>
        Public Property ItemType As MediaItemTypes
            Get
                Return _ItemType
            End Get
            Set(value As MediaItemTypes)
                If Not _ItemType.Equals(value) Then
                    _ItemType = value
                    NotifyPropertyChanged("ItemType")
                End If
            End Set
        End Property

        Private _ReturnLocationInformation As Boolean
        Public Property ReturnLocationInformation As Boolean
            Get
                Return _ReturnLocationInformation
            End Get
            Set(value As Boolean)
                If Not _ReturnLocationInformation.Equals(value) Then
                    _ReturnLocationInformation = value
                    NotifyPropertyChanged("ReturnLocationInformation")
                End If
            End Set
        End Property

        Private _ReturnStationInformation As Boolean
        Public Property ReturnStationInformation As Boolean
            Get
                Return _ReturnStationInformation
            End Get
            Set(value As Boolean)
                If Not _ReturnStationInformation.Equals(value) Then
                    _ReturnStationInformation = value
                    NotifyPropertyChanged("ReturnStationInformation")
                End If
            End Set
        End Property

        Private _ReturnPreciseTiming As Boolean
        Public Property ReturnPreciseTiming As Boolean
            Get
                Return _ReturnPreciseTiming
            End Get
            Set(value As Boolean)
                If Not _ReturnPreciseTiming.Equals(value) Then
                    _ReturnPreciseTiming = value
                    NotifyPropertyChanged("ReturnPreciseTiming")
                End If
            End Set
        End Property

        ''' <summary>
        ''' All defaults come from field initializers, which run on each construction. Date.Today is
        ''' therefore the day the instance was created, not the day of the read.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class
End Interface
