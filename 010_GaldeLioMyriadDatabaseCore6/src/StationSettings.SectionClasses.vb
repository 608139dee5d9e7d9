Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.Database
Imports GaldeLio.Common6.Types.ISO3166
Imports GaldeLio.Common6.Types
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadCore6.Connections
Imports System.Security.Cryptography

Partial Class StationSettings
#Region "Methods (Public)"

    Partial Class LogEditingSettings
        Implements INotifyPropertyChanged

#Region "Properties (Public)"

#End Region 'Properties (Public)

#Region "Begin INotifyPropertyChanged Interface"

        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so no null check is needed.
        ''' propName must match the property name exactly, because bindings match on it. Setters
        ''' that pass a string literal do not follow a rename the way NameOf does.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#End Region 'Begin INotifyPropertyChanged Interface

#Region "Properties (Public)"

        ''' <summary>
        ''' Gets or sets if bound items can be placed before a music link (default value is 'True')
        ''' </summary>
        ''' <value>Boolean value</value>
        ''' <returns>The Boolean status of bound items and music links</returns>
        ''' <remarks></remarks>
        Public Property AllowBoundItemsNextToLinks() As Boolean
            Get
                Return _AllowBoundItemsNextToLinks
            End Get
            Set(ByVal value As Boolean)
                ' Assigning the current value raises nothing. This also stops a two-way
                ' binding from echoing its own change back into a loop of notifications.
                If _AllowBoundItemsNextToLinks.Equals(value) = False Then
                    _AllowBoundItemsNextToLinks = value
                    NotifyPropertyChanged("AllowBoundItemsNextToLinks")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets and sets the default stopAytEnd value for all newly added hour items to the log.
        ''' </summary>
        ''' <value>The stopatend value</value>
        ''' <returns>The default stopAtEnd value</returns>
        ''' <remarks></remarks>
        Public Property NewItemsStopAtEnd() As Boolean
            Get
                Return _NewItemsStopAtEnd
            End Get
            Set(ByVal value As Boolean)
                If _NewItemsStopAtEnd.Equals(value) = False Then
                    _NewItemsStopAtEnd = value
                    NotifyPropertyChanged("NewItemsStopAtEnd")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets and sets if the Is Fill this hour checkbox is visible in the clock layout ribbon (default false).
        ''' Removes it from other places if not designed properly.
        ''' </summary>
        ''' <value>The visibility value</value>
        ''' <returns>visibility of the fill this hour checkbox based on this setting</returns>
        ''' <remarks></remarks>
        Public Property ShowFillThisHour() As Boolean
            Get
                Return _ShowFillThisHour
            End Get
            Set(ByVal value As Boolean)
                If _ShowFillThisHour.Equals(value) = False Then
                    _ShowFillThisHour = value
                    NotifyPropertyChanged("ShowFillThisHour")
                End If
            End Set
        End Property
#End Region 'Properties (Public)

#Region "Listener requests"

        ''' <summary>
        ''' Allow listener requests.  Can be toggled per clock 
        ''' </summary>
        ''' <value>Boolean value</value>
        ''' <returns>The Boolean status of using listener requests</returns>
        ''' <remarks></remarks>
        Public Property AllowListenerRequests() As Boolean
            Get
                Return _AllowListenerRequests
            End Get
            Set(ByVal value As Boolean)
                ' The same rule in early-return form: an unchanged value returns before the
                ' field is written or any event is raised.
                If _AllowListenerRequests.Equals(value) Then Return
                _AllowListenerRequests = value
                NotifyPropertyChanged(NameOf(AllowListenerRequests))
            End Set
        End Property

        ''' <summary>
        ''' The maximum age of a submitted request.
        ''' </summary>
        ''' <value>TimeSpan value</value>
        ''' <returns>Max age of request</returns>
        ''' <remarks></remarks>
        Public Property DefaultListenerMaxRequestAge As TimeSpan

            Get
                Return _DefaultListenerMaxRequestAge

            End Get
            Set(ByVal value As TimeSpan)
                ' TimeSpan equality compares ticks, so two values with the same tick count
                ' count as unchanged. Until it is assigned, this starts at TimeSpan.Zero.
                If _DefaultListenerMaxRequestAge.Equals(value) Then Return
                _DefaultListenerMaxRequestAge = value
                NotifyPropertyChanged(NameOf(DefaultListenerMaxRequestAge))
            End Set
        End Property


        ''' <summary>
        ''' Use song separation for listener requests.  Can be toggled per clock 
        ''' </summary>
        ''' <value>Boolean value</value>
        ''' <returns>The Boolean status of using song separation for listener requests</returns>
        ''' <remarks></remarks>
        Public Property UseListenerRequestSongSeparation As Boolean
            Get
                Return _UseListenerRequestSongSeparation
            End Get
            Set(ByVal value As Boolean)
                If _UseListenerRequestSongSeparation.Equals(value) Then Return
                _UseListenerRequestSongSeparation = value
                NotifyPropertyChanged(NameOf(UseListenerRequestSongSeparation))
            End Set
        End Property

        ''' <summary>
        ''' The amount of time a requested song cannot be repeated after it is played.  
        ''' </summary>
        ''' <value>TimeSpan value</value>
        ''' <returns>TimeSpan of time</returns>
        ''' <remarks></remarks>
        Public Property ListenerRequestSongSeparation As TimeSpan
            Get
                Return _ListenerRequestSongSeparation
            End Get
            Set(ByVal value As TimeSpan)
                If _ListenerRequestSongSeparation.Equals(value) Then Return
                _ListenerRequestSongSeparation = value
                NotifyPropertyChanged(NameOf(ListenerRequestSongSeparation))
            End Set
        End Property

        ''' <summary>
        ''' Use artist separation for listener requests.  Can be toggled per clock 
        ''' </summary>
        ''' <value>Boolean value</value>
        ''' <returns>The Boolean status of using artist separation for listener requests</returns>
        ''' <remarks></remarks>
        Public Property UseListenerRequestArtistSeparation As Boolean
            Get
                Return _UseListenerRequestArtistSeparation
            End Get
            Set(ByVal value As Boolean)
                If _UseListenerRequestArtistSeparation.Equals(value) Then Return
                _UseListenerRequestArtistSeparation = value
                NotifyPropertyChanged(NameOf(UseListenerRequestArtistSeparation))
            End Set
        End Property

        ''' <summary>
        ''' The amount of time an artist cannot be repeated after it is played
        ''' </summary>
        ''' <value>TimeSpan value</value>
        ''' <returns>TimeSpan of time</returns>
        ''' <remarks></remarks>
        Public Property ListenerRequestArtistSeparation As TimeSpan
            Get
                Return _ListenerRequestArtistSeparation
            End Get
            Set(ByVal value As TimeSpan)
                If _ListenerRequestArtistSeparation.Equals(value) Then Return
                _ListenerRequestArtistSeparation = value
                NotifyPropertyChanged(NameOf(ListenerRequestArtistSeparation))
            End Set
        End Property
#End Region 'Listener requests


    End Class

    ''' <summary>
    ''' Only the properties with a backing field raise PropertyChanged. The auto-properties with
    ''' initializers raise nothing when assigned, so a bound screen sees their new values only
    ''' when it reads them again.
    ''' </summary>
    Class SplitSettingsClass
        Inherits GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections.SettingsBase


#Region "Public Properties"


        ''' <summary>
        ''' Determines if split logs should be sent when the breaks are marked as disabled
        ''' </summary>
        ''' <value>True or False.</value>
        ''' <returns>True or False.</returns>
        ''' <remarks></remarks>
        Public Property SendDumpOnGo As Boolean = True

        ''' <summary>
        ''' Determines whether or not a GO will wait for a dump to be complete
        ''' </summary>
        Public Property WaitUntilComplete As Boolean = True

        ''' <summary>
        ''' Determines the number of hours to query the database for breaks.
        ''' </summary>
        ''' <value>Integer Value.</value>
        ''' <returns>A Integer Value.</returns>
        Public Property NumberHoursToQuery As Integer = 3

        ''' <summary>
        ''' 0.5 seconds is 500 ms, or 5,000,000 ticks. TimeSpan.FromSeconds rounds to the
        ''' nearest millisecond, so finer fractions written here are lost.
        ''' </summary>
        Public Property FlagDiscrepancyDuration As TimeSpan = TimeSpan.FromSeconds(0.5)


        ''' <summary>
        ''' Controls the maximum break duration that splits will automatically fit in and 
        ''' stretch tracks up to the max.  If a break is longer than this value it will be seperated and treated as an individual break
        ''' </summary>
        ''' <value></value>
        ''' <returns>TimeSpan</returns>
        ''' <remarks></remarks>
        Public Property MaxSplitBreakDuration As TimeSpan = TimeSpan.FromMinutes(5)

        ''' <summary>
        ''' Indicates if individual breaks in a group of breaks can be extended individually until the next item in insertion, eg break maximum duration
        ''' </summary>
        ''' <value>True or False</value>
        ''' <returns>True or False</returns>
        ''' <remarks></remarks>
        Public Property IsSplitBreakTimeStretchingEnabled As Boolean = False

        ''' <summary>
        ''' Whether time stretch logic should be applied when 1 to X breaks are inserted one after another. Defualts to True
        ''' </summary>
        ''' <value>True or False</value>
        ''' <returns>True or False</returns>
        ''' <remarks></remarks>
        Public Property IsSplitGroupTimeStretchingEnabled As Boolean = True

        ''' <summary>
        ''' The Maximum percentage of time a track can be stretched when multiple breaks are inserted.
        ''' </summary>
        ''' <value>Integer Value</value>
        ''' <returns>Integer Value</returns>
        ''' <remarks></remarks>
        Public Property MaxSplitGroupTimeStretchPercentage As Integer = 10


        ''' <summary>
        ''' Compared through Equals on the enum, so assigning the same member again raises
        ''' nothing. With no initializer it starts at the enum's zero value.
        ''' </summary>
        Private _SplitBreakNowPlaying As StationSettings.SplitBreakNowPlayingEnum
        ''' <summary>
        ''' The label that will be sent to listeners when a split break is playing. 
        ''' Used with Flexnano splits and works by sending a fake entry into the playlog.
        ''' The sent data and times is slightly modified on the live system in the playlog. Dont both leaving it enabled
        ''' unless it is absolutely required
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SplitBreakNowPlaying As StationSettings.SplitBreakNowPlayingEnum
            Get
                Return _SplitBreakNowPlaying
            End Get
            Set(value As StationSettings.SplitBreakNowPlayingEnum)
                If _SplitBreakNowPlaying.Equals(value) Then Return
                _SplitBreakNowPlaying = value
                NotifyPropertyChanged(NameOf(SplitBreakNowPlaying))
            End Set
        End Property


        ''' <summary>
        ''' A Const is copied into each calling assembly at compile time. Changing this text has
        ''' no effect on callers in other assemblies until they are rebuilt, so the text must
        ''' stay as it is wherever it is matched.
        ''' </summary>
        Public Const SELECTED_BREAKS_OPTOUT_STRING As String = "**ALLOWOPTOUT**"


        Private _SendSelectiveCombinedSplitBreakNowPlayingDuration As Boolean
        ''' <summary>
        ''' Use the selected now playing option to replace $N with the total duration of all advert breaks
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SendSelectiveCombinedSplitBreakNowPlayingDuration As Boolean
            Get
                Return _SendSelectiveCombinedSplitBreakNowPlayingDuration
            End Get
            Set(value As Boolean)
                If _SendSelectiveCombinedSplitBreakNowPlayingDuration.Equals(value) Then Return
                _SendSelectiveCombinedSplitBreakNowPlayingDuration = value
                NotifyPropertyChanged(NameOf(SendSelectiveCombinedSplitBreakNowPlayingDuration))
            End Set
        End Property

        ''' <summary>
        ''' Never reassigned in this class, so ConnectionType always reports
        ''' AzureServiceBusOutgoing for split settings.
        ''' </summary>
        Private _ConnectionType As GaldeLio.MyriadCore6.Connections.ConnectionTypeEnum = GaldeLio.MyriadCore6.Connections.ConnectionTypeEnum.AzureServiceBusOutgoing

        Public Overrides ReadOnly Property ConnectionType As GaldeLio.MyriadCore6.Connections.ConnectionTypeEnum
            Get
                Return _ConnectionType
            End Get
        End Property

        ''' <summary>
        ''' Never reassigned, so Summary is always an empty string and never Nothing.
        ''' </summary>
        Private _Summary As String = ""

        Public Overrides ReadOnly Property Summary As String
            Get
                Return _Summary
            End Get
        End Property


        ''' <summary>
        ''' Initializes a new instance of the <see cref="SplitSettingsClass"/> class.
        ''' </summary>
        Public Sub New()
            ' Runs after the base constructor, so these values replace whatever SettingsBase
            ' assigned to them. IsEnabled starts False to agree with SplitType, whose field
            ' starts at None (0) and is not set here.
            ComputerPort = 6969 'default value
            IsEnabled = False

        End Sub

        ''' <summary>
        ''' Always empty, so a GetSettingsString and SetFromSettingsString round trip carries
        ''' none of these split settings.
        ''' </summary>
        Public Overrides Function GetSettingsString() As String
            Return ""
        End Function

        ''' <summary>
        ''' The argument is never read. Any string, including Nothing or empty, returns True and
        ''' leaves every property unchanged.
        ''' </summary>
        Public Overrides Function SetFromSettingsString(settings As String) As Boolean
            Return True 'done elsewhere and legacy
        End Function

        ''' <summary>
        ''' Returns an empty string.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetSettingsErrors() As String
            Return "" 'done elsewhere now
        End Function

        ''' <summary>
        ''' With no initializer this starts at None (0). The constructor sets IsEnabled False to
        ''' match.
        ''' </summary>
        Private _SplitType As SplitTypeEnum

        ''' <summary>
        ''' Gets or sets the type of Splits to use. The Default is Basic splits.
        ''' SE splits are supported (Networked Splits) but not recomended if or when the newtorking is limited (slow)
        ''' In very busy networks GO speed can be slow. In this case, it's recommended that SML is used to speed up GO processing.
        ''' </summary>
        ''' <value>
        ''' Eg. <see cref="SplitTypeEnum.Basic"/>, <see cref="SplitTypeEnum.LocalSplits"/>
        ''' </value>
        Public Property SplitType As SplitTypeEnum
            Get
                Return _SplitType
            End Get
            Set(ByVal value As SplitTypeEnum)
                If _SplitType.Equals(value) = False Then
                    ' The field is stored before IsEnabled is derived from it, so IsEnabled
                    ' always follows the new type. CBool maps None (0) to False and every
                    ' other member to True, so choosing any split type turns splits on and
                    ' choosing None turns them off. Handlers of the SplitType notification
                    ' therefore see IsEnabled already updated.
                    _SplitType = value
                    'enable if selecting a type of split other than none
                    IsEnabled = CBool(_SplitType)
                    NotifyPropertyChanged("SplitType")
                End If
            End Set
        End Property

        Public Enum SplitTypeEnum
            ''' <summary>
            ''' No split type has been selected.
            ''' </summary>
            None = 0

            ''' <summary>
            ''' Basic splits.
            ''' </summary>
            Basic = 1

            ''' <summary>
            ''' Use Networked SE splits. This is the old style SE splits using the Media Engine network
            ''' </summary>
            <Obsolete("Network SE is not supported in Myriad v6", True)>
            LegacyNetworkSE = 2

            ''' <summary>
            ''' SE local device splits. This is using splits configured as a system wide Everest PB. ie. Split to Self with no need to network.
            ''' This can also be a MyriadRemoteControl device or Wireless splits from SABMedia.
            ''' </summary>
            LocalSplits = 3

            ''' <summary>
            ''' Now supported by directly connecting to Myriad Remote Control.  The primary reason for this is so users can 
            ''' plugin their Myriad Remote Control to a separate device without the need to install SQL, Media engine etc.
            ''' MRC != Myriad, it's just a tool to do splits and other basic functions. MRC vs MME, which is better?  MME more scalable, more features.
            ''' </summary>
            RemoteSplitMaster = 4
            Local = LocalSplits
            MySQL = 5
        End Enum


        ''' <summary>
        ''' Starts False. Only a real change raises a notification.
        ''' </summary>
        Private _ConnectToSplitMaster As Boolean

        ''' <summary>
        ''' Defines that Myriad will use the SplitMaster Server instead of a persistent socket when sending splits
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ConnectToSplitMaster As Boolean
            Get
                Return _ConnectToSplitMaster
            End Get
            Set(value As Boolean)
                If _ConnectToSplitMaster.Equals(value) Then Return
                _ConnectToSplitMaster = value
                NotifyPropertyChanged(NameOf(ConnectToSplitMaster))
            End Set
        End Property

        Private _MasterComputerAddress As String = ""

        ''' <summary>
        ''' Gets or sets the address of the remote splitmaster computer.  Defaults to an empty string
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MasterComputerAddress As String
            Get
                Return _MasterComputerAddress
            End Get
            Set(value As String)
                ' When the current address is Nothing the equality test is skipped, so any
                ' assignment then notifies, even Nothing over Nothing. String.Equals returns
                ' False for a Nothing argument, so clearing an address that is set also
                ' notifies. The comparison is case-sensitive, so a change only in letter case
                ' counts as a change.
                If _MasterComputerAddress IsNot Nothing AndAlso _MasterComputerAddress.Equals(value) Then Return
                _MasterComputerAddress = value
                NotifyPropertyChanged(NameOf(MasterComputerAddress))
            End Set
        End Property

#End Region '/Public Properties

    End Class

    Class NowPlayingSettings
        Implements INotifyPropertyChanged

#Region "Methods (Public)"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="NowPlayingSettings"/> class.
        ''' </summary>
        Public Sub New()
        End Sub

#End Region 'Methods (Public)

        ''' <summary>
        ''' Only AllowManualUpdate, WriteBillboardFile and SendNowPlayingToMediaEngine raise
        ''' PropertyChanged. SendNextItemsCount, NumberHoursToCheck and
        ''' ClearOnCurrentItemStopped are auto-properties and raise nothing when assigned.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


#Region "Properties (Public)"

        ''' <summary>
        ''' Gets or sets a value that is incremented and added to the currently playing item, eg if the command must be sent when the itecm that follows will play
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SendNextItemsCount As Integer = 1


        ''' <summary>
        ''' The number of hours of log data to query to get the next item to play.
        ''' If a manually selected item is missing then you can increase this value
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property NumberHoursToCheck As Integer = 2

        ''' <summary>
        ''' If selected, and similar to vista settings, when the playing item stops, the billboard is updated
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ClearOnCurrentItemStopped As Boolean = True

        ''' <summary>
        ''' Starts True through the field initializer, not the setter, so constructing an
        ''' instance raises no PropertyChanged.
        ''' </summary>
        Private _AllowManualUpdate As Boolean = True

        ''' <summary>
        ''' Gets or sets if the user can manually select them item they want to display. Default is true. 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowManualUpdate As Boolean
            Get
                Return _AllowManualUpdate
            End Get
            Set(value As Boolean)
                If _AllowManualUpdate.Equals(value) Then Return
                _AllowManualUpdate = value
                NotifyPropertyChanged(NameOf(AllowManualUpdate))
            End Set
        End Property


        ''' <summary>
        ''' With no initializer this starts False, so nothing is written to the database until
        ''' it is enabled.
        ''' </summary>
        Private _WriteBillboardFile As Boolean

        ''' <summary>
        ''' When enabled, billboard data is sent to the datbase regardless of socket type
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property WriteBillboardFile As Boolean
            Get
                Return _WriteBillboardFile
            End Get
            Set(value As Boolean)
                If _WriteBillboardFile.Equals(value) Then Return
                _WriteBillboardFile = value
                NotifyPropertyChanged(NameOf(WriteBillboardFile))

            End Set
        End Property

        ''' <summary>
        ''' Starts True through the initializer, so a new instance sends to the Media Engine
        ''' unless this is turned off. Construction raises no event.
        ''' </summary>
        Private _SendNowPlayingToMediaEngine As Boolean = True

        ''' <summary>
        ''' When enabled, Billboard data is sent to the Media engine when there is a GO.
        ''' </summary>
        ''' <value></value>
        Public Property SendNowPlayingToMediaEngine As Boolean
            Get
                Return _SendNowPlayingToMediaEngine
            End Get
            Set(value As Boolean)
                If _SendNowPlayingToMediaEngine.Equals(value) Then Return
                _SendNowPlayingToMediaEngine = value
                NotifyPropertyChanged(NameOf(SendNowPlayingToMediaEngine))
            End Set
        End Property

#End Region 'Properties (Public)

    End Class

    Class BroadcastDotRadioSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


        ''' <summary>
        ''' Starts False. Only a real change raises a notification, with the name taken from
        ''' NameOf.
        ''' </summary>
        Private _IsSongFactsEnabled As Boolean

        Public Property IsSongFactsEnabled As Boolean
            Get
                Return _IsSongFactsEnabled
            End Get
            Set(value As Boolean)
                If _IsSongFactsEnabled.Equals(value) Then Return
                _IsSongFactsEnabled = value
                NotifyPropertyChanged(NameOf(IsSongFactsEnabled))
            End Set
        End Property
    End Class

    Class LogImportSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "Properties (Public)"


        ''' <summary>
        ''' Initialized on the field so a new instance starts at ImportThenSchedule without
        ''' raising PropertyChanged. An assignment of the same member raises nothing.
        ''' </summary>
        Private _Priority As LogImportPriorityEnum = LogImportPriorityEnum.ImportThenSchedule

        ''' <summary>
        ''' Gets and sets the log import priority.
        ''' </summary>
        ''' <value>The log import priority</value>
        ''' <returns>The log import priority</returns>
        ''' <remarks></remarks>
        Public Property Priority As LogImportPriorityEnum
            Get
                Return _Priority
            End Get
            Set(value As LogImportPriorityEnum)
                If _Priority.Equals(value) Then Return
                _Priority = value
                NotifyPropertyChanged(NameOf(Priority))
            End Set
        End Property


        ''' <summary>
        ''' Starts False, so simulcast import is off until it is enabled. The per-clock option
        ''' below has its own separate flag.
        ''' </summary>
        Private _EnableSimulcastLogImport As Boolean

        ''' <summary>
        ''' When enabled, log files are moved from one location to another on running hours as part of showing the log file, not the schedule
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EnableSimulcastLogImport As Boolean
            Get
                Return _EnableSimulcastLogImport
            End Get
            Set(value As Boolean)
                If _EnableSimulcastLogImport.Equals(value) Then Return
                _EnableSimulcastLogImport = value
                NotifyPropertyChanged(NameOf(EnableSimulcastLogImport))
            End Set
        End Property


        Private _EnableCustomSimulcastFileLocationsPerClock As Boolean

        ''' <summary>
        ''' When enabled, log files are moved from one location to another on running hours as part of showing the log file, not the schedule
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property EnableCustomSimulcastFileLocationsPerClock As Boolean
            Get
                Return _EnableCustomSimulcastFileLocationsPerClock
            End Get
            Set(value As Boolean)
                If _EnableCustomSimulcastFileLocationsPerClock.Equals(value) Then Return
                _EnableCustomSimulcastFileLocationsPerClock = value
                NotifyPropertyChanged(NameOf(EnableCustomSimulcastFileLocationsPerClock))
            End Set
        End Property

#End Region 'Properties (Public)

    End Class

    Class SegueEditorSettingsClass
        Implements INotifyPropertyChanged

#Region "Implements INotify"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Notifies property changed.
        ''' </summary>
        ''' <param name="propName">Name of the prop.</param>
        ''' <remarks></remarks>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#End Region 'Implements INotify

        Private _NormaliseNewLinks As Boolean = True

        ''' <summary>
        ''' Gets and sets value to normalise newly added links if they dont have a Normalise setting. 
        ''' </summary>
        ''' <value>Boolean value</value>
        ''' <returns>NormaliseNewLinks value</returns>
        Public Property NormaliseNewLinks() As Boolean
            Get
                Return _NormaliseNewLinks
            End Get
            Set(ByVal value As Boolean)
                _NormaliseNewLinks = value
            End Set
        End Property

        Private _AutoDetectVoiceLinkExtro As Boolean = True

        ''' <summary>
        ''' Gets and sets value to automatically detect the extro of voice links. 
        ''' </summary>
        ''' <value>Boolean value</value>
        ''' <returns>AutoDetectVoiceLinkExtro value</returns>
        Public Property AutoDetectVoiceLinkExtro() As Boolean
            Get
                Return _AutoDetectVoiceLinkExtro
            End Get
            Set(ByVal value As Boolean)
                ' Unlike the normalise and kill defaults beside it, this setter checks for a
                ' change and notifies bound screens.
                If _AutoDetectVoiceLinkExtro.Equals(value) Then Return
                _AutoDetectVoiceLinkExtro = value
                NotifyPropertyChanged("AutoDetectVoiceLinkExtro")
            End Set
        End Property

        Private _SetNewLinksToBeKilled As Boolean = False

        ''' <summary>
        ''' Gets and sets value to set newly added links to be killed by default. 
        ''' </summary>
        ''' <value>Boolean value</value>
        ''' <returns>SetNewLinksToBeKilled value</returns>
        Public Property SetNewLinksToBeKilled() As Boolean
            Get
                Return _SetNewLinksToBeKilled
            End Get
            Set(ByVal value As Boolean)
                _SetNewLinksToBeKilled = value
            End Set
        End Property

        ''' <summary>
        ''' A plain auto-property with an initializer, so assigning it raises no
        ''' PropertyChanged. The unit is days, so 30 is 720 hours.
        ''' </summary>
        Public Property SetNewLinksToBeKilledAfterDays As Integer = 30


        ''' <summary>
        ''' Starts False, so voice links are not inserted between locked items unless this is
        ''' enabled.
        ''' </summary>
        Private _AllowInsertVoiceLinksBetweenLockedItems As Boolean
        ''' <summary>
        ''' When enabled Myriad will allow voice links to be inserted between other voicelinks and items, 
        ''' even if the items are annotated as locked. Voice links with fade ins are considered in this calculation
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AllowInsertVoiceLinksBetweenLockedItems As Boolean
            Get
                Return _AllowInsertVoiceLinksBetweenLockedItems
            End Get
            Set(value As Boolean)
                If _AllowInsertVoiceLinksBetweenLockedItems.Equals(value) Then Return
                _AllowInsertVoiceLinksBetweenLockedItems = value
                NotifyPropertyChanged(NameOf(AllowInsertVoiceLinksBetweenLockedItems))
            End Set
        End Property

    End Class


    Partial Class AiVoiceLinkSettingsClass
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "VoiceLink"

        ''' <summary>
        ''' A level in decibels, not a linear gain. -8 dB is about 0.40 of full amplitude, from
        ''' 10^(-8/20).
        ''' </summary>
        Private _DuckedVolumedB As Double = -8

#End Region

#Region "Azure"
        ''' <summary>
        ''' Fields without an initializer start as Nothing rather than an empty string. Code
        ''' that reads the station, key, endpoint and reference fields must handle Nothing.
        ''' </summary>
        Private _StationName As String

        Private _StationTagLine As String

        Private _VoiceSource As StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum

        Private _AzureSubscriptionKey As String

        ''' <summary>
        ''' Region, voice and style are identifiers passed to the speech service, not display
        ''' text. They must be spelled exactly as the service names them.
        ''' </summary>
        Private _AzureRegion As String = "westeurope"

        Private _AzureVoiceReference As String = "en-GB-RyanNeural"

        Private _AzureVoiceStyle As String = "cheerful"
#End Region

        Private _VoiceRate As Double = 5

        ''' <summary>
        ''' Used when the VoiceSource is OnComputer.  This is the Exact name off the locally installed voice
        ''' </summary>
        Private _LocalVoiceReference As String

        Private _ElevenLabsApiKey As String

        Private _ElevenLabsVoiceReference As String

        Private _ElevenLabsVoiceModelReference As String

        Private _ElevenLabsVoiceSettings As String

#Region "Google TTS"

        ''' <summary>
        ''' Gets or sets the GoogleVoice being used when the VoiceSource = OnComputer
        ''' </summary>
        Private _GoogleVoiceReference As String = ""

#End Region 'Google TTS

        ''' <summary>
        ''' With no initializer this starts at the zero value of GptSourceEnum.
        ''' </summary>
        Private _GptSource As StationSettings.AiVoiceLinkSettingsClass.GptSourceEnum

        ''' <summary>
        ''' The field below starts from this constant, so the default keywords are kept in one
        ''' place. As with any Const, other assemblies keep their compiled copy until they are
        ''' rebuilt.
        ''' </summary>
        Public Const DEFAULT_STYLE_KEYWORDS As String = "Warm, conversational, friendly"
        Private _DefaultStyleKeywords As String = DEFAULT_STYLE_KEYWORDS

        Private _RequestGptTranslation As Boolean

        Private _GptTranslationLanguage As String

        Private _AzureOpenAiEndpoint As String

        Private _AzureOpenAiApiKey As String

        Private _AzureOpenAiDeploymentName As String

        Private _OpenAiApiKey As String

        ''' <summary>
        ''' A model identifier given to the service as written, not a display label.
        ''' </summary>
        Private _OpenAiModel As String = "gpt-4o"

        ''' <summary>
        ''' A Single, so 0.1 is held as the nearest single-precision value (about 0.1000000015).
        ''' Compare it with a tolerance rather than with exact equality.
        ''' </summary>
        Private _GptTemperature As Single = 0.1

        Private _GptMaxTokens As Integer = 300

        ''' <summary>
        ''' Kept separate from _GptMaxTokens so longer replies get a larger limit. The defaults
        ''' are 1000 against 300.
        ''' </summary>
        Private _GptLongResponseMaxTokens As Integer = 1000

        Private _UseFuturiAudioAI As Boolean

        ''' <summary>
        ''' FrontRow API's are called using the API key and StationID of the radio station in question.  These are defined in the FR API console when a Shuffle project is created
        ''' </summary>
        Private _FuturiAudioAIStationId As String

        Private _FuturiAudioAIApiKey As String

    End Class


#End Region 'Methods (Public)

End Class
