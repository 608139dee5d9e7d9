' Holds a set of station settings as observable properties. Each setter stores the new value and
' raises PropertyChanged with the property's name only when the value differs, so listeners react
' to real changes alone. Value-type setters compare with Equals. String and descriptor setters
' also notify whenever the stored field is still Nothing, so the first assignment always raises
' the event. Field initializers supply the defaults, and Newtonsoft JSON deserialization keeps
' them for any property missing from the JSON. UpdateInterval is kept out of JSON entirely, and
' InstantUpdateIsEnabled is a plain auto-property that never notifies.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.OCP.SocialMedia
Imports Newtonsoft.Json

Namespace OCP

    ''' <summary>
    ''' No setter takes a lock, and PropertyChanged handlers run synchronously on whichever thread
    ''' performs the assignment, before the setter returns.
    ''' </summary>
    Public Class OCPStationSettings
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Declared explicitly so the class satisfies INotifyPropertyChanged; listeners receive Me
        ''' as sender and the exact name string that each setter passes.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler _
    Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises PropertyChanged for the named property.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As [String])
            ' RaiseEvent does nothing when no handler is attached, so setters can call this
            ' freely. Listeners match on the string, so it must equal the property name exactly;
            ' UpdateInterval passes its property name, not its field name _CheckInterval.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Starts True, so a new instance, or one deserialized from JSON without IsEnabled, is
        ''' enabled.
        ''' </summary>
        Private _IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return _IsEnabled
            End Get
            Set(ByVal value As Boolean)
                ' Boolean Equals: assigning True while already True changes nothing and raises
                ' nothing; assigning False stores it and raises PropertyChanged("IsEnabled") once.
                If _IsEnabled.Equals(value) = False Then
                    _IsEnabled = value
                    NotifyPropertyChanged("IsEnabled")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Auto-property with no change check, so assignments never raise PropertyChanged and
        ''' listeners are not told; it defaults to False.
        ''' </summary>
        Public Property InstantUpdateIsEnabled As Boolean

        Private _IsCollapsed As Boolean = False
        Public Property IsCollapsed As Boolean
            Get
                Return _IsCollapsed
            End Get
            Set(ByVal value As Boolean)
                If _IsCollapsed.Equals(value) = False Then
                    _IsCollapsed = value
                    NotifyPropertyChanged("IsCollapsed")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This default file name applies until something is assigned; the setter accepts Nothing
        ''' or an empty string without checking.
        ''' </summary>
        Private _MissingImageFilename As String = "nopicture.jpg"
        Public Property MissingImageFilename As String
            Get
                Return _MissingImageFilename
            End Get
            Set(ByVal value As String)
                ' The Is Nothing test runs first so Equals is never called on a Nothing field,
                ' which would throw. String Equals is ordinal and case-sensitive, so
                ' "NoPicture.jpg" after "nopicture.jpg" counts as a change, and assigning Nothing
                ' over a set value also notifies.
                If _MissingImageFilename Is Nothing OrElse _MissingImageFilename.Equals(value) = False Then
                    _MissingImageFilename = value
                    NotifyPropertyChanged("MissingImageFilename")
                End If
            End Set
        End Property

        Private _LoggingEnabled As Boolean
        Public Property LoggingEnabled As Boolean
            Get
                Return _LoggingEnabled
            End Get
            Set(ByVal value As Boolean)
                If _LoggingEnabled.Equals(value) = False Then
                    _LoggingEnabled = value
                    NotifyPropertyChanged("LoggingEnabled")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts as Nothing, unlike the file name above.
        ''' </summary>
        Private _LoggingPath As String
        Public Property LoggingPath As String
            Get
                Return _LoggingPath
            End Get
            Set(ByVal value As String)
                ' Trace from the initial Nothing: set "" notifies; set "" again does not; set
                ' Nothing notifies because "".Equals(Nothing) is False; set Nothing again notifies
                ' too, because the field is Nothing.
                If _LoggingPath Is Nothing OrElse _LoggingPath.Equals(value) = False Then
                    _LoggingPath = value
                    NotifyPropertyChanged("LoggingPath")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Purging defaults on, paired with PurgeLogsAge below.
        ''' </summary>
        Private _PurgeLogs As Boolean = True
        Public Property PurgeLogs As Boolean
            Get
                Return _PurgeLogs
            End Get
            Set(ByVal value As Boolean)
                If _PurgeLogs.Equals(value) = False Then
                    _PurgeLogs = value
                    NotifyPropertyChanged("PurgeLogs")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 90; no range check here, so zero or negative values are stored as given.
        ''' </summary>
        Private _PurgeLogsAge As Integer = 90
        Public Property PurgeLogsAge As Integer
            Get
                Return _PurgeLogsAge
            End Get
            Set(ByVal value As Integer)
                If _PurgeLogsAge.Equals(value) = False Then
                    _PurgeLogsAge = value
                    NotifyPropertyChanged("PurgeLogsAge")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False; it is independent of the prefix and timeout below, which keep their
        ''' values whether or not it is on.
        ''' </summary>
        Private _TurnOnTravelFlag As Boolean
        Public Property TurnOnTravelFlag As Boolean
            Get
                Return _TurnOnTravelFlag
            End Get
            Set(ByVal value As Boolean)
                If _TurnOnTravelFlag.Equals(value) = False Then
                    _TurnOnTravelFlag = value
                    NotifyPropertyChanged("TurnOnTravelFlag")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Starts as Nothing, so the first assignment always notifies even when it is Nothing.
        ''' </summary>
        Private _TravelFlagPrefix As String
        Public Property TravelFlagPrefix As String
            Get
                Return _TravelFlagPrefix
            End Get
            Set(ByVal value As String)
                If _TravelFlagPrefix Is Nothing OrElse _TravelFlagPrefix.Equals(value) = False Then
                    _TravelFlagPrefix = value
                    NotifyPropertyChanged("TravelFlagPrefix")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Defaults to 60 and accepts any Integer, including zero or negative.
        ''' </summary>
        Private _TravelFlagTimeout As Integer = 60
        Public Property TravelFlagTimeout As Integer
            Get
                Return _TravelFlagTimeout
            End Get
            Set(ByVal value As Integer)
                If _TravelFlagTimeout.Equals(value) = False Then
                    _TravelFlagTimeout = value
                    NotifyPropertyChanged("TravelFlagTimeout")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Both chevron-removal flags start True, so a new instance has them on until they are
        ''' switched off.
        ''' </summary>
        Private _RemoveArtistTitleChevrons As Boolean = True
        Public Property RemoveArtistTitleChevrons As Boolean
            Get
                Return _RemoveArtistTitleChevrons
            End Get
            Set(ByVal value As Boolean)
                If _RemoveArtistTitleChevrons.Equals(value) = False Then
                    _RemoveArtistTitleChevrons = value
                    NotifyPropertyChanged("RemoveArtistTitleChevrons")
                End If
            End Set
        End Property

        Private _RemoveShowPresenterChevrons As Boolean = True
        Public Property RemoveShowPresenterChevrons As Boolean
            Get
                Return _RemoveShowPresenterChevrons
            End Get
            Set(ByVal value As Boolean)
                If _RemoveShowPresenterChevrons.Equals(value) = False Then
                    _RemoveShowPresenterChevrons = value
                    NotifyPropertyChanged("RemoveShowPresenterChevrons")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Each output kind (file, DAB, encoder, HTTP, serial) has its own flag, defaulting to
        ''' False, and its own period, defaulting to 30; none of the setters links a flag to its
        ''' period.
        ''' </summary>
        Private _UpdateFileOutputs As Boolean
        Public Property UpdateFileOutputs As Boolean
            Get
                Return _UpdateFileOutputs
            End Get
            Set(ByVal value As Boolean)
                If _UpdateFileOutputs.Equals(value) = False Then
                    _UpdateFileOutputs = value
                    NotifyPropertyChanged("UpdateFileOutputs")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as given with no range check; 0 or a negative number is accepted here.
        ''' </summary>
        Private _UpdateFileOutputsPeriod As Integer = 30
        Public Property UpdateFileOutputsPeriod As Integer
            Get
                Return _UpdateFileOutputsPeriod
            End Get
            Set(ByVal value As Integer)
                If _UpdateFileOutputsPeriod.Equals(value) = False Then
                    _UpdateFileOutputsPeriod = value
                    NotifyPropertyChanged("UpdateFileOutputsPeriod")
                End If
            End Set
        End Property

        Private _UpdateDabOutputs As Boolean
        Public Property UpdateDabOutputs As Boolean
            Get
                Return _UpdateDabOutputs
            End Get
            Set(ByVal value As Boolean)
                If _UpdateDabOutputs.Equals(value) = False Then
                    _UpdateDabOutputs = value
                    NotifyPropertyChanged("UpdateDabOutputs")
                End If
            End Set
        End Property

        Private _UpdateDabOutputPeriod As Integer = 30
        Public Property UpdateDabOutputPeriod As Integer
            Get
                Return _UpdateDabOutputPeriod
            End Get
            Set(ByVal value As Integer)
                If _UpdateDabOutputPeriod.Equals(value) = False Then
                    _UpdateDabOutputPeriod = value
                    ' The raised name is "UpdateDabOutputPeriod", without the plural s that its
                    ' siblings use, because it must match this property's own name.
                    NotifyPropertyChanged("UpdateDabOutputPeriod")
                End If
            End Set
        End Property

        Private _UpdateEncoderOutputs As Boolean
        Public Property UpdateEncoderOutputs As Boolean
            Get
                Return _UpdateEncoderOutputs
            End Get
            Set(ByVal value As Boolean)
                If _UpdateEncoderOutputs.Equals(value) = False Then
                    _UpdateEncoderOutputs = value
                    NotifyPropertyChanged("UpdateEncoderOutputs")
                End If
            End Set
        End Property

        Private _UpdateEncoderOutputsPeriod As Integer = 30
        Public Property UpdateEncoderOutputsPeriod As Integer
            Get
                Return _UpdateEncoderOutputsPeriod
            End Get
            Set(ByVal value As Integer)
                If _UpdateEncoderOutputsPeriod.Equals(value) = False Then
                    _UpdateEncoderOutputsPeriod = value
                    NotifyPropertyChanged("UpdateEncoderOutputsPeriod")
                End If
            End Set
        End Property

        Private _UpdateHttpOutputs As Boolean
        Public Property UpdateHttpOutputs As Boolean
            Get
                Return _UpdateHttpOutputs
            End Get
            Set(ByVal value As Boolean)
                If _UpdateHttpOutputs.Equals(value) = False Then
                    _UpdateHttpOutputs = value
                    NotifyPropertyChanged("UpdateHttpOutputs")
                End If
            End Set
        End Property

        Private _UpdateHttpOutputsPeriod As Integer = 30
        Public Property UpdateHttpOutputsPeriod As Integer
            Get
                Return _UpdateHttpOutputsPeriod
            End Get
            Set(ByVal value As Integer)
                If _UpdateHttpOutputsPeriod.Equals(value) = False Then
                    _UpdateHttpOutputsPeriod = value
                    NotifyPropertyChanged("UpdateHttpOutputsPeriod")
                End If
            End Set
        End Property

        Private _UpdateSerialOutputs As Boolean
        Public Property UpdateSerialOutputs As Boolean
            Get
                Return _UpdateSerialOutputs
            End Get
            Set(ByVal value As Boolean)
                If _UpdateSerialOutputs.Equals(value) = False Then
                    _UpdateSerialOutputs = value
                    NotifyPropertyChanged("UpdateSerialOutputs")
                End If
            End Set
        End Property

        Private _UpdateSerialOutputsPeriod As Integer = 30
        Public Property UpdateSerialOutputsPeriod As Integer
            Get
                Return _UpdateSerialOutputsPeriod
            End Get
            Set(ByVal value As Integer)
                If _UpdateSerialOutputsPeriod.Equals(value) = False Then
                    _UpdateSerialOutputsPeriod = value
                    NotifyPropertyChanged("UpdateSerialOutputsPeriod")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The three UpdateOn flags start False and notify only on a real change, like the other
        ''' Boolean settings.
        ''' </summary>
        Private _UpdateOnStartTimeChange As Boolean
        Public Property UpdateOnStartTimeChange As Boolean
            Get
                Return _UpdateOnStartTimeChange
            End Get
            Set(ByVal value As Boolean)
                If _UpdateOnStartTimeChange.Equals(value) = False Then
                    _UpdateOnStartTimeChange = value
                    NotifyPropertyChanged("UpdateOnStartTimeChange")
                End If
            End Set
        End Property

        Private _UpdateOnPresenterChange As Boolean
        Public Property UpdateOnPresenterChange As Boolean
            Get
                Return _UpdateOnPresenterChange
            End Get
            Set(ByVal value As Boolean)
                If _UpdateOnPresenterChange.Equals(value) = False Then
                    _UpdateOnPresenterChange = value
                    NotifyPropertyChanged("UpdateOnPresenterChange")
                End If
            End Set
        End Property

        Private _UpdateOnShowTitleChange As Boolean
        Public Property UpdateOnShowTitleChange As Boolean
            Get
                Return _UpdateOnShowTitleChange
            End Get
            Set(ByVal value As Boolean)
                If _UpdateOnShowTitleChange.Equals(value) = False Then
                    _UpdateOnShowTitleChange = value
                    NotifyPropertyChanged("UpdateOnShowTitleChange")
                End If
            End Set
        End Property

        'Used for facebook
        Private _FacebookPage As FacebookPageDescriptor
        ''' <summary>
        ''' Uses FacebookPageDescriptor's Equals, so whether a new instance with the same content
        ''' counts as a change depends on that type. Assigning Nothing over a page notifies, since
        ''' Equals(Nothing) on an object returns False.
        ''' </summary>
        Public Property FacebookPage As FacebookPageDescriptor
            Get
                Return _FacebookPage
            End Get
            Set(ByVal value As FacebookPageDescriptor)
                If _FacebookPage Is Nothing OrElse _FacebookPage.Equals(value) = False Then
                    _FacebookPage = value
                    NotifyPropertyChanged("FacebookPage")
                End If
            End Set
        End Property

        Private _StationReference As String
        Public Property StationReference As String
            Get
                Return _StationReference
            End Get
            Set(ByVal value As String)
                If _StationReference Is Nothing OrElse _StationReference.Equals(value) = False Then
                    _StationReference = value
                    NotifyPropertyChanged("StationReference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the same string rule: it notifies while the field is Nothing, and otherwise only
        ''' when the ordinal comparison differs.
        ''' </summary>
        Private _FacebookAuthToken As String
        Public Property FacebookAuthToken As String
            Get
                Return _FacebookAuthToken
            End Get
            Set(ByVal value As String)
                If _FacebookAuthToken Is Nothing OrElse _FacebookAuthToken.Equals(value) = False Then
                    _FacebookAuthToken = value
                    NotifyPropertyChanged("FacebookAuthToken")
                End If
            End Set
        End Property

        Private _BlueskyIdentity As String
        Public Property BlueskyIdentity As String
            Get
                Return _BlueskyIdentity
            End Get
            Set(ByVal value As String)
                If _BlueskyIdentity Is Nothing OrElse _BlueskyIdentity.Equals(value) = False Then
                    _BlueskyIdentity = value
                    NotifyPropertyChanged("BlueskyIdentity")
                End If
            End Set
        End Property

        Private _BlueskyPassword As String
        Public Property BlueskyPassword As String
            Get
                Return _BlueskyPassword
            End Get
            Set(ByVal value As String)
                If _BlueskyPassword Is Nothing OrElse _BlueskyPassword.Equals(value) = False Then
                    _BlueskyPassword = value
                    NotifyPropertyChanged("BlueskyPassword")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like the other Bluesky strings, it starts as Nothing, and the setter performs no format
        ''' check.
        ''' </summary>
        Private _BlueskyViaUrl As String
        Public Property BlueskyViaUrl As String
            Get
                Return _BlueskyViaUrl
            End Get
            Set(ByVal value As String)
                If _BlueskyViaUrl Is Nothing OrElse _BlueskyViaUrl.Equals(value) = False Then
                    _BlueskyViaUrl = value
                    NotifyPropertyChanged("BlueskyViaUrl")
                End If
            End Set
        End Property

        Private _BlueskyHandle As String
        Public Property BlueskyHandle As String
            Get
                Return _BlueskyHandle
            End Get
            Set(ByVal value As String)
                If _BlueskyHandle Is Nothing OrElse _BlueskyHandle.Equals(value) = False Then
                    _BlueskyHandle = value
                    NotifyPropertyChanged("BlueskyHandle")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False; the setter does not require BlueskyArtistsListUri to be set first.
        ''' </summary>
        Private _AddArtistsToBlueskyList As Boolean
        Public Property AddArtistsToBlueskyList As Boolean
            Get
                Return _AddArtistsToBlueskyList
            End Get
            Set(ByVal value As Boolean)
                If _AddArtistsToBlueskyList.Equals(value) = False Then
                    _AddArtistsToBlueskyList = value
                    NotifyPropertyChanged("AddArtistsToBlueskyList")
                End If
            End Set
        End Property

        Private _BlueskyArtistsListUri As String
        Public Property BlueskyArtistsListUri As String
            Get
                Return _BlueskyArtistsListUri
            End Get
            Set(ByVal value As String)
                If _BlueskyArtistsListUri Is Nothing OrElse _BlueskyArtistsListUri.Equals(value) = False Then
                    _BlueskyArtistsListUri = value
                    NotifyPropertyChanged("BlueskyArtistsListUri")
                End If
            End Set
        End Property

        <Obsolete("Use StationInfo.BrApiKey instead")>
        Private _GarnoBexAPIKey As String
        ''' <summary>
        ''' Obsolete only produces compiler warnings where the member is used; Newtonsoft still
        ''' serializes and deserializes this property, so JSON that holds it still loads.
        ''' </summary>
        <Obsolete("Use StationInfo.BrApiKey instead")>
        Public Property GarnoBexAPIKey As String
            Get
                Return _GarnoBexAPIKey
            End Get
            Set(ByVal value As String)
                If _GarnoBexAPIKey Is Nothing OrElse _GarnoBexAPIKey.Equals(value) = False Then
                    _GarnoBexAPIKey = value
                    NotifyPropertyChanged("GarnoBexAPIKey")
                End If
            End Set
        End Property

        ''' <summary>
        ''' 1.5 seconds is 1500 ms. Because the public property carries JsonIgnore, the value is
        ''' never written to or read from JSON, so each new or deserialized instance starts at 1500
        ''' ms until code assigns it.
        ''' </summary>
        <JsonIgnore>
        Private _CheckInterval As TimeSpan = TimeSpan.FromSeconds(1.5)
        <JsonIgnore>
        Public Property UpdateInterval As TimeSpan
            Get
                Return _CheckInterval
            End Get
            Set(ByVal value As TimeSpan)
                ' TimeSpan equality compares ticks, so assigning TimeSpan.FromMilliseconds(1500)
                ' over the default raises nothing.
                If _CheckInterval.Equals(value) = False Then
                    _CheckInterval = value
                    Me.NotifyPropertyChanged("UpdateInterval")
                End If
            End Set
        End Property

    End Class

End Namespace
