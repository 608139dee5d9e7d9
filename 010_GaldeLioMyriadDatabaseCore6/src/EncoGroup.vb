' Wraps one ENCO group record. The raw text fields are kept as read, and the read-only properties
' below turn them into typed flags, a colour, a duration and a timestamp on every get, using
' EncoParsers for the duration and timestamp. The group also holds a MediaItemTypes choice,
' exposed both as one property and as mutually exclusive Boolean views for radio-style binding,
' plus the category resolved for the group. Only MediaItemType, the Boolean views and
' ResolvedMediaCategory raise PropertyChanged, because the raw fields are plain auto-properties.
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Public Class EncoGroup
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for the given name, which is a string literal at each call, so
    ''' renaming a property means updating those literals too.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ' Raw ENCO fields
    Public Property LOCATION As String
    ''' <summary>
    ''' Like the other raw fields, holds the text as read and raises no change notification; when
    ''' blank, DisplayName falls back to LOCATION alone.
    ''' </summary>
    Public Property DESCRIPT As String
    Public Property COLOR As String
    Public Property HIDE As String
    Public Property FILTER As String
    Public Property AUTOPLIST As String
    Public Property LOC1 As String
    Public Property LOC2 As String
    Public Property LOC3 As String
    Public Property AVGLEN As String
    Public Property SCHEDMAINT As String
    Public Property ENSUBGROUP As String
    Public Property TIMESTAMP As String
    Public Property RESHUFFLE As String

    ''' <summary>
    ''' A flag is set when, after trimming and upper-casing, it is exactly "1", "T" or "Y": " y "
    ''' gives True, while "TRUE", "Yes", "0" and null or whitespace give False.
    ''' </summary>
    Private Shared Function IsTrueFlag(ByVal value As String) As Boolean
        If String.IsNullOrWhiteSpace(value) Then
            Return False
        End If

        Dim normalized = value.Trim().ToUpperInvariant()
        Return normalized = "1" OrElse normalized = "T" OrElse normalized = "Y"
    End Function

    ' Parsed helpers
    Public ReadOnly Property ColorInt As Integer?
        Get
            ' Integer.TryParse uses the current culture; a null, blank or non-integer COLOR yields
            ' Nothing instead of throwing.
            Dim value As Integer
            If Integer.TryParse(COLOR, value) Then
                Return value
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reads COLOR as a packed integer with red in the lowest byte, green in the next and blue in
    ''' the third, discarding any higher byte: 255 gives pure red and 65280 gives pure green.
    ''' Unparsable text gives Transparent rather than black.
    ''' </summary>
    Public ReadOnly Property ColorValue As Windows.Media.Color
        Get
            Dim value As Integer
            If Integer.TryParse(COLOR, value) Then
                ' Masking with &HFF before CByte keeps each part within 0 to 255, so negative or
                ' large integers never overflow the conversion.
                Dim r As Byte = CByte(value And &HFF)
                Dim g As Byte = CByte((value >> 8) And &HFF)
                Dim b As Byte = CByte((value >> 16) And &HFF)
                Return Windows.Media.Color.FromRgb(r, g, b)
            End If
            Return Windows.Media.Colors.Transparent
        End Get
    End Property

    Public ReadOnly Property IsHidden As Boolean
        Get
            Return IsTrueFlag(HIDE)
        End Get
    End Property

    Public ReadOnly Property IsAutoPlaylist As Boolean
        Get
            Return IsTrueFlag(AUTOPLIST)
        End Get
    End Property

    ''' <summary>
    ''' Text such as "3:45" becomes 3 minutes 45 seconds; anything not in minutes:seconds form gives
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property AverageLength As TimeSpan?
        Get
            Return EncoParsers.ParseMmSsDuration(AVGLEN)
        End Get
    End Property

    Public ReadOnly Property ScheduleMaintenanceEnabled As Boolean
        Get
            Return IsTrueFlag(SCHEDMAINT)
        End Get
    End Property

    Public ReadOnly Property SubgroupEnabled As Boolean
        Get
            Return IsTrueFlag(ENSUBGROUP)
        End Get
    End Property

    ''' <summary>
    ''' The result is converted to local time, so the same TIMESTAMP text shows different clock
    ''' times on machines in different time zones.
    ''' </summary>
    Public ReadOnly Property TimestampValue As DateTime?
        Get
            Return EncoParsers.ParseUnixTimestamp(TIMESTAMP)
        End Get
    End Property

    Public ReadOnly Property ShouldReshuffle As Boolean
        Get
            Return IsTrueFlag(RESHUFFLE)
        End Get
    End Property

    ''' <summary>
    ''' LOCATION "A" with DESCRIPT "B" gives "A - B"; with a blank description only LOCATION is
    ''' returned, which may itself be Nothing.
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            If String.IsNullOrWhiteSpace(DESCRIPT) Then
                Return LOCATION
            End If

            Return $"{LOCATION} - {DESCRIPT}"
        End Get
    End Property

    ' Mapping to MediaItemTypes
    Private _MediaItemType As MediaItemTypes = MediaItemTypes.BasicMediaItem

    Public Property MediaItemType As MediaItemTypes
        Get
            Return _MediaItemType
        End Get
        Set(value As MediaItemTypes)
            ' Only a real change is stored, and because every IsXxx view is computed from this
            ' value, each view is announced along with MediaItemType.
            If Not _MediaItemType.Equals(value) Then
                _MediaItemType = value
                NotifyPropertyChanged("MediaItemType")
                NotifyPropertyChanged("IsNewsMedia")
                NotifyPropertyChanged("IsSongCategory")
                NotifyPropertyChanged("IsLinkCategory")
                NotifyPropertyChanged("IsAdvertCategory")
                NotifyPropertyChanged("IsVoiceLink")
                NotifyPropertyChanged("IsBasicMediaItem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting True switches MediaItemType to SongCategory. Setting False changes nothing, since
    ''' another view must be chosen instead, yet the views are still re-announced so bindings
    ''' re-read the stored state.
    ''' </summary>
    Public Property IsSongCategory As Boolean
        Get
            Return MediaItemType = MediaItemTypes.SongCategory
        End Get
        Set(value As Boolean)
            If value Then MediaItemType = MediaItemTypes.SongCategory
            NotifyPropertyChanged("IsSongCategory")
            NotifyPropertyChanged("IsLinkCategory")
            NotifyPropertyChanged("IsAdvertCategory")
            NotifyPropertyChanged("IsVoiceLink")
            NotifyPropertyChanged("IsBasicMediaItem")
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as IsSongCategory, selecting LinkCategory; the advert, basic, news and
    ''' voice-link views below repeat it.
    ''' </summary>
    Public Property IsLinkCategory As Boolean
        Get
            Return MediaItemType = MediaItemTypes.LinkCategory
        End Get
        Set(value As Boolean)
            If value Then MediaItemType = MediaItemTypes.LinkCategory
            NotifyPropertyChanged("IsSongCategory")
            NotifyPropertyChanged("IsLinkCategory")
            NotifyPropertyChanged("IsAdvertCategory")
            NotifyPropertyChanged("IsVoiceLink")
            NotifyPropertyChanged("IsBasicMediaItem")
        End Set
    End Property

    Public Property IsAdvertCategory As Boolean
        Get
            Return MediaItemType = MediaItemTypes.AdvertCategory
        End Get
        Set(value As Boolean)
            If value Then MediaItemType = MediaItemTypes.AdvertCategory
            NotifyPropertyChanged("IsSongCategory")
            NotifyPropertyChanged("IsLinkCategory")
            NotifyPropertyChanged("IsAdvertCategory")
            NotifyPropertyChanged("IsVoiceLink")
            NotifyPropertyChanged("IsBasicMediaItem")
        End Set
    End Property

    Public Property IsBasicMediaItem As Boolean
        Get
            Return MediaItemType = MediaItemTypes.BasicMediaItem
        End Get
        Set(value As Boolean)
            If value Then MediaItemType = MediaItemTypes.BasicMediaItem
            NotifyPropertyChanged("IsSongCategory")
            NotifyPropertyChanged("IsLinkCategory")
            NotifyPropertyChanged("IsAdvertCategory")
            NotifyPropertyChanged("IsVoiceLink")
            NotifyPropertyChanged("IsBasicMediaItem")
        End Set
    End Property

    Public Property IsNewsMedia As Boolean
        Get
            Return MediaItemType = MediaItemTypes.NewsMedia
        End Get
        Set(value As Boolean)
            If value Then MediaItemType = MediaItemTypes.NewsMedia
            NotifyPropertyChanged("IsNewsMedia")
            NotifyPropertyChanged("IsSongCategory")
            NotifyPropertyChanged("IsLinkCategory")
            NotifyPropertyChanged("IsAdvertCategory")
            NotifyPropertyChanged("IsVoiceLink")
            NotifyPropertyChanged("IsBasicMediaItem")
        End Set
    End Property

    Public Property IsVoiceLink As Boolean
        Get
            Return MediaItemType = MediaItemTypes.VoiceLink
        End Get
        Set(value As Boolean)
            If value Then MediaItemType = MediaItemTypes.VoiceLink
            NotifyPropertyChanged("IsSongCategory")
            NotifyPropertyChanged("IsLinkCategory")
            NotifyPropertyChanged("IsAdvertCategory")
            NotifyPropertyChanged("IsVoiceLink")
            NotifyPropertyChanged("IsBasicMediaItem")
        End Set
    End Property

    ''' <summary>
    ''' Stores the resolved MediaItemCategory for this ENCO group after import/lookup.
    ''' </summary>
    Private _ResolvedMediaCategory As StationAttribute
    Public Property ResolvedMediaCategory As StationAttribute
        Get
            Return _ResolvedMediaCategory
        End Get
        Set(value As StationAttribute)
            ' Stores and notifies when the current value is null or differs by Equals; assigning
            ' an equal category is ignored.
            If _ResolvedMediaCategory Is Nothing OrElse Not (_ResolvedMediaCategory.Equals(value)) Then
                _ResolvedMediaCategory = value
                NotifyPropertyChanged("ResolvedMediaCategory")
            End If
        End Set
    End Property
End Class
