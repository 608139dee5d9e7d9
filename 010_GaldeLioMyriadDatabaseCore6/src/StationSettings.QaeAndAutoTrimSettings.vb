' Holds one station's settings as a set of nested groups, each created by a field initializer so
' it exists before any constructor body runs. The public constructor chains to the Friend one,
' which fills MyriadItemTypeDetails. It then records the database and station id and builds the
' main and advert log locations from them. The file name helpers build paths from the database's
' Stations folder, its DBName and the station id padded to four digits, and they depend on
' MyriadDatabase being set. QaeSettings, AutoTrimSettings and LogDisplaySettings raise
' PropertyChanged only from properties that have explicit setters; their auto-properties change
' without notification.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6


Partial Public Class StationSettings
    Implements INotifyPropertyChanged
    ReadOnly _Metrics As New ObjectWatcher(Me)
    ''' <summary>
    ''' Every group below is assigned at declaration, so code running in either constructor can read
    ''' these references without checking for Nothing.
    ''' </summary>
    Private _Qae As New QaeSettings
    Private _AutoTrim As New AutoTrimSettings
    Private _LogDisplay As New LogDisplaySettings
    Private _LogEditing As New LogEditingSettings
    ''' <summary>
    ''' Starts as an empty collection; entries are added to it rather than the collection being
    ''' created on first use.
    ''' </summary>
    Private _Connections As New ObservableCollection(Of Stations.Settings.Connections.SettingsBase)
    Private _Split As New SplitSettingsClass
    Private _NowPlaying As New NowPlayingSettings
    Private _BroadcastDotRadio As New BroadcastDotRadioSettings
    Private _LogImport As New LogImportSettings
    Private _SegueEditor As New SegueEditorSettingsClass
    Private _AiVoiceLink As New AiVoiceLinkSettingsClass
    Private _AutoHooks As New AutoHookSettingsClass
    Private _Scheduling As New SchedulingSettings
    Private _Library As New LibrarySettings
    Private _InternetServices As New InternetServicesSettings
    Private _Weather As New WeatherSettings
    Private _Traffic As New TrafficSettings
    Private _SmartInfo As New SmartInfoSettings

    ''' <summary>
    ''' Leaves MyriadDatabase unassigned, so an instance built only through this constructor gets
    ''' empty strings from the filename helpers until a database is set.
    ''' </summary>
    Friend Sub New()
        MyriadItemTypeDetails = New ObservableCollection(Of MyriadItemTypeDetailsClass)(GetNewMyriadItemTypeDetails())
    End Sub

    Public Sub New(myriadDatabase As MyriadDatabase, stationId As Integer)
        ' MyClass.New runs this class's parameterless constructor first, so MyriadItemTypeDetails
        ' is filled before the log locations are created.
        MyClass.New()
        Me.MyriadDatabase = myriadDatabase
        Me.StationId = stationId
        ' The main location's key comes from NameOf, so renaming the MainLogs property changes
        ' that key, while the advert location uses the literal "AdvertsLogs", which does not
        ' follow its property name; the two locations also differ in both Boolean arguments.
        MainLogs = New LogFilesLocation(myriadDatabase, stationId, NameOf(MainLogs), False, False) With {.FirstFilePath = "Logs\Main"}
        AdvertLogs = New LogFilesLocation(myriadDatabase, stationId, "AdvertsLogs", True, True) With {.FirstFilePath = "Logs\Adverts"}

    End Sub

    ''' <summary>
    ''' Returns a path with no extension so callers can add their own suffix; for DBName "Main" and
    ''' StationId 7 it ends in "NowPlaying-Main-0007". It returns "" when no database is attached.
    ''' </summary>
    Public Function GetNowPlayingBaseFilename() As String
        If MyriadDatabase Is Nothing Then Return ""
        With MyriadDatabase
            Dim filename = System.IO.Path.Combine(.FileLocations.Stations, "NowPlaying-" & .DatabaseDescription.DBName & "-" & StationId.ToString("0000"))
            Return filename
        End With
    End Function
    ''' <summary>
    ''' Appends to the base name even when that name is empty, so without a database this returns
    ''' ".xml" rather than "".
    ''' </summary>
    Public Function GetNowPlayingBillboardFilename() As String
        Return GetNowPlayingBaseFilename() & ".xml"
    End Function
    ''' <summary>
    ''' The XML file that Weather Watcher exports this station's forecast to, beside the now playing
    ''' files: "WeatherWatcher-Main-0007.xml" for DBName "Main" and StationId 7.
    ''' </summary>
    Public Function GetWeatherWatcherFilename() As String
        ' Unlike the billboard name, this returns a true empty string when no database is
        ' attached, because the extension is added inside the Combine call and not after the
        ' guard.
        If MyriadDatabase Is Nothing Then Return ""
        Return System.IO.Path.Combine(MyriadDatabase.FileLocations.Stations, "WeatherWatcher-" & MyriadDatabase.DatabaseDescription.DBName & "-" & StationId.ToString("0000") & ".xml")
    End Function

    ''' <summary>
    ''' Only MaxNumberCuedActiveItems, AdditionalActiveItemsToCache and
    ''' MaxNumberFullyCuedActiveMediaItems raise PropertyChanged; a listener bound to any other
    ''' property here is not told when it changes.
    ''' </summary>
    Public Class QaeSettings
        Implements INotifyPropertyChanged

        Public Property SweeperPosition As SweeperPositionEnum = SweeperPositionEnum.IntroEnd

        Public Property JumpToNowBeforeStarting As Boolean = False
        Public Property WarnUserIfStartingLogFromWrongHour As Boolean = True
        Public Property AutoRestartDelayDuration As TimeSpan = TimeSpan.FromSeconds(10)
        Public Property AutoRestartIsEnabled As Boolean = True

        ''' <summary>
        ''' The default of 2 is also the base term of GetMaxNumberActiveItemsAhead.
        ''' </summary>
        Dim _MaxNumberCuedActiveItems As Integer = 2
        Public Property MaxNumberCuedActiveItems As Integer
            Get
                Return _MaxNumberCuedActiveItems
            End Get
            Set(value As Integer)
                ' The equality check suppresses the event when the same value is assigned again;
                ' unlike AdditionalActiveItemsToCache, no range is enforced, so zero or negative
                ' values are stored as given.
                If Not _MaxNumberCuedActiveItems.Equals(value) Then
                    _MaxNumberCuedActiveItems = value

                    NotifyPropertyChanged(NameOf(MaxNumberCuedActiveItems))

                End If
            End Set
        End Property


        ''' <summary>
        ''' Reads both backing fields directly: with the defaults it returns 2 + 0 = 2, and with
        ''' AdditionalActiveItemsToCache at 3 it returns 5. No change notification is raised for
        ''' this derived value.
        ''' </summary>
        Function GetMaxNumberActiveItemsAhead() As Integer
            Return _MaxNumberCuedActiveItems + _AdditionalActiveItemsToCache
        End Function

        Dim _AdditionalActiveItemsToCache As Integer = 0
        Public Property AdditionalActiveItemsToCache As Integer
            Get
                Return _AdditionalActiveItemsToCache
            End Get
            Set(value As Integer)
                ' Negative input is clamped to 0 before the comparison, so assigning -5 while the
                ' value is already 0 raises no event, and the lookahead total never falls below
                ' MaxNumberCuedActiveItems.
                If value < 0 Then
                    value = 0
                End If
                If Not _AdditionalActiveItemsToCache.Equals(value) Then
                    _AdditionalActiveItemsToCache = value

                    NotifyPropertyChanged(NameOf(AdditionalActiveItemsToCache))

                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 1 and, like the cued maximum, has no lower bound in the setter.
        ''' </summary>
        Dim _MaxNumberFullyCuedActiveMediaItems As Integer = 1
        Public Property MaxNumberFullyCuedActiveMediaItems As Integer
            Get
                Return _MaxNumberFullyCuedActiveMediaItems
            End Get
            Set(value As Integer)
                If Not _MaxNumberFullyCuedActiveMediaItems.Equals(value) Then
                    _MaxNumberFullyCuedActiveMediaItems = value

                    NotifyPropertyChanged(NameOf(MaxNumberFullyCuedActiveMediaItems))

                End If
            End Set
        End Property


        Public Property FadeAudioOnLogGo As Boolean = True
        Public Property GoFadeDuration As TimeSpan = TimeSpan.FromSeconds(4)
        Public Property FadeAudioOnPlayerPlay As Boolean = True
        Public Property PlayerFadeDuration As TimeSpan = TimeSpan.FromSeconds(4)
        Public Property PreCueDuration As TimeSpan = TimeSpan.FromSeconds(30)
        Public Property PreCueIsDelayed As Boolean = True


        Public Property WaitForAbsoluteTimes As Boolean = True
        Public Property MinimumCalculationDuration As TimeSpan = TimeSpan.FromSeconds(15)
        Public Property WriteAdvertReconciliation As Boolean = True

        Public Property SkipHourRestrictedItems As Boolean = False


        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend lets code elsewhere in the assembly raise the event by name, including
        ''' for auto-properties that do not raise it themselves.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
    End Class

    ''' <summary>
    ''' The properties with backing fields notify listeners on real changes; the auto-properties,
    ''' including the trim durations and AutoTrimRules, do not.
    ''' </summary>
    Public Class AutoTrimSettings
        Implements INotifyPropertyChanged

        Public Property MaxTrimLastItemIsEnabled As Boolean = False
        Public Property MaxTrimLastItemDuration As TimeSpan = TimeSpan.FromSeconds(90)
        Public Property MaxTrimEachItemDuration As TimeSpan = TimeSpan.FromSeconds(10)


        Public Property AudioNormalFadeDuration As TimeSpan = TimeSpan.FromSeconds(4)

        Public Property ForceFadeLastItemBeforeHourEnd As Boolean = True

        Private _AutoTrimAllowFadeMode As AutoTrimAllowFadeModeEnum = AutoTrimAllowFadeModeEnum.FadeAndSoftFade
        Public Property AutoTrimAllowFadeMode As AutoTrimAllowFadeModeEnum
            Get
                Return _AutoTrimAllowFadeMode
            End Get
            Set(value As AutoTrimAllowFadeModeEnum)
                If Not _AutoTrimAllowFadeMode.Equals(value) Then
                    _AutoTrimAllowFadeMode = value

                    NotifyPropertyChanged(NameOf(AutoTrimAllowFadeMode))

                End If
            End Set
        End Property

        'defaults
        Public Property AutoTrimRules As AutoTrimRulesEnum = AutoTrimRulesEnum.AutoAndForceFade

        Public Property AllowFadeItemsPreVoiceLinks As Boolean = True
        Public Property AllowFadeNonSongItemsPreVoiceLinks As Boolean = True

        ''' <summary>
        ''' Songs take AllowFadeItemsPreVoiceLinks, and every other item type, whatever its value,
        ''' falls to AllowFadeNonSongItemsPreVoiceLinks; both default to True, so the item type
        ''' makes no difference until one of them is changed.
        ''' </summary>
        Function GetFadePreVoiceLinksByItemType(itemType As MyriadItemTypes) As Boolean
            Select Case itemType
                Case MyriadItemTypes.Song
                    Return AllowFadeItemsPreVoiceLinks
                Case Else
                    Return AllowFadeNonSongItemsPreVoiceLinks
            End Select
        End Function
        ''' <summary>
        ''' Defaults to Standard; the setter raises PropertyChanged only when the mode really
        ''' changes.
        ''' </summary>
        Private _DropMode As AutoTrimDropModeEnum = AutoTrimDropModeEnum.Standard
        Public Property DropMode As AutoTrimDropModeEnum
            Get
                Return _DropMode
            End Get
            Set(value As AutoTrimDropModeEnum)
                If Not _DropMode.Equals(value) Then
                    _DropMode = value

                    NotifyPropertyChanged(NameOf(DropMode))

                End If
            End Set
        End Property

        'timestretch
        Dim _EnableTimeStretch As Boolean
        ''' <summary>
        ''' The backing field has no initializer, so time stretching starts disabled.
        ''' </summary>
        Public Property EnableTimeStretch As Boolean
            Get
                Return _EnableTimeStretch
            End Get
            Set(value As Boolean)
                If Not _EnableTimeStretch.Equals(value) Then
                    _EnableTimeStretch = value

                    NotifyPropertyChanged(NameOf(EnableTimeStretch))

                End If
            End Set
        End Property


        ''' <summary>
        ''' Defaults to 2 and, together with MaxTimeShrinkPercentage at 3, is stored without range
        ''' checks; Double.Equals treats NaN as equal to NaN, so assigning NaN twice raises only one
        ''' event.
        ''' </summary>
        Dim _MaxTimeStretchPercentage As Double = 2
        Public Property MaxTimeStretchPercentage As Double
            Get
                Return _MaxTimeStretchPercentage
            End Get
            Set(value As Double)
                If Not _MaxTimeStretchPercentage.Equals(value) Then
                    _MaxTimeStretchPercentage = value

                    NotifyPropertyChanged(NameOf(MaxTimeStretchPercentage))

                End If
            End Set
        End Property

        Dim _MaxTimeShrinkPercentage As Double = 3
        Public Property MaxTimeShrinkPercentage As Double
            Get
                Return _MaxTimeShrinkPercentage
            End Get
            Set(value As Double)
                If Not _MaxTimeShrinkPercentage.Equals(value) Then
                    _MaxTimeShrinkPercentage = value

                    NotifyPropertyChanged(NameOf(MaxTimeShrinkPercentage))

                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts True, unlike EnableTimeStretch, so pitch preservation is already on when
        ''' stretching is first enabled.
        ''' </summary>
        Dim _TimeStretchPreservePitch As Boolean = True
        Public Property TimeStretchPreservePitch As Boolean
            Get
                Return _TimeStretchPreservePitch
            End Get
            Set(value As Boolean)
                If Not _TimeStretchPreservePitch.Equals(value) Then
                    _TimeStretchPreservePitch = value

                    NotifyPropertyChanged(NameOf(TimeStretchPreservePitch))

                End If
            End Set
        End Property

        'Hard Constrain
        Dim _AllowLinksToBeDroppedWhenSongsAreDropped As Boolean
        ''' <summary>
        ''' The backing field has no initializer, so this starts False.
        ''' </summary>
        Public Property AllowLinksToBeDroppedWhenSongsAreDropped As Boolean
            Get
                Return _AllowLinksToBeDroppedWhenSongsAreDropped
            End Get
            Set(value As Boolean)
                If Not _AllowLinksToBeDroppedWhenSongsAreDropped.Equals(value) Then
                    _AllowLinksToBeDroppedWhenSongsAreDropped = value

                    NotifyPropertyChanged(NameOf(AllowLinksToBeDroppedWhenSongsAreDropped))

                End If
            End Set
        End Property

        'AutoFills
        Dim _DeleteAutoFilledItemsFromLiveHours As Boolean = True
        ''' <summary>
        ''' Starts True, the only AutoFills setting that defaults to enabled.
        ''' </summary>
        Public Property DeleteAutoFilledItemsFromLiveHours As Boolean
            Get
                Return _DeleteAutoFilledItemsFromLiveHours
            End Get
            Set(value As Boolean)
                If Not _DeleteAutoFilledItemsFromLiveHours.Equals(value) Then
                    _DeleteAutoFilledItemsFromLiveHours = value

                    NotifyPropertyChanged(NameOf(DeleteAutoFilledItemsFromLiveHours))

                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to DontAutoFill; this is the setting that turns auto-filling on.
        ''' </summary>
        Dim _AutoFillMode As AutoFillModeEnum = AutoFillModeEnum.DontAutoFill
        Public Property AutoFillMode As AutoFillModeEnum
            Get
                Return _AutoFillMode
            End Get
            Set(value As AutoFillModeEnum)
                If Not _AutoFillMode.Equals(value) Then
                    _AutoFillMode = value

                    NotifyPropertyChanged(NameOf(AutoFillMode))

                End If
            End Set
        End Property


        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
    End Class

    ''' <summary>
    ''' Of these settings, only AdvertsSymbol raises PropertyChanged; the four Boolean display
    ''' options change silently.
    ''' </summary>
    Public Class LogDisplaySettings
        Implements INotifyPropertyChanged

        Public Property DisplayTimingFromLog As Boolean = False
        Public Property PreferMediaItemTitles As Boolean = False

        Public Property DisplayReferenceTimes As Boolean = False

        Public Property UseColorsFromMediaItems As Boolean = False

        ''' <summary>
        ''' Assigning Nothing to an enum gives it the CurrencyEnum member whose underlying value is
        ''' zero, not a null value.
        ''' </summary>
        Private _AdvertsSymbol As CurrencyEnum = Nothing
        Public Property AdvertsSymbol As CurrencyEnum
            Get
                Return _AdvertsSymbol
            End Get
            Set(value As CurrencyEnum)
                If Not _AdvertsSymbol.Equals(value) Then
                    _AdvertsSymbol = value

                    NotifyPropertyChanged(NameOf(AdvertsSymbol))

                End If
            End Set
        End Property


        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
    End Class

    Partial Public Class LogEditingSettings
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' None of these fields has an initializer, so the Booleans start False and the TimeSpan
        ''' fields start at TimeSpan.Zero.
        ''' </summary>
        Private _AllowBoundItemsNextToLinks As Boolean
        Private _NewItemsStopAtEnd As Boolean

        Private _ShowFillThisHour As Boolean

        Private _AllowListenerRequests As Boolean
        Private _DefaultListenerMaxRequestAge As TimeSpan

        Private _UseListenerRequestSongSeparation As Boolean
        Private _ListenerRequestSongSeparation As TimeSpan

        Private _UseListenerRequestArtistSeparation As Boolean
        Private _ListenerRequestArtistSeparation As TimeSpan

        ''' <summary>
        ''' Uses the PropertyChangedEventHandler delegate rather than the explicit signature the
        ''' sibling classes use; subscribers see the same event shape either way.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    End Class

End Class
