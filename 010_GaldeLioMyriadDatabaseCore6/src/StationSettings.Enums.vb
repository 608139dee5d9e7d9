' The station settings' choice lists and the traffic provider settings that the settings pieces,
' the smart info providers and the playout engine use, with the members they name.
Partial Public Class StationSettings

    Public Enum TrafficProviderEnum
        Disabled = 0
        None = Disabled
        BRARIVONorway
        InrixUk
        HighwaysEngland
        NationalHighways
        TrafficWales
        TrafficGeneric
        HERE
        ILMGrid
        RtaIreland
        Sanral
    End Enum

    Public Enum WeatherUnitsEnum
        Metric
        Imperial
        British
    End Enum

    Public Enum SplitBreakNowPlayingEnum
        SendEachAdvertItem
        SendBreakOnly
    End Enum

    Public Enum LanguageEnum
        English
        French
    End Enum

    Public Enum AutoTrimAllowFadeModeEnum
        FadeAndSoftFade
        OnlyFadeItemsWithFadeEnding
        AlwaysTryToFadeFirstItem
        DoNotFade
    End Enum

    Public Enum AutoTrimDropModeEnum
        Standard
        OnlyEarliestItemsOnWire
        StopAtFirstItemTooLong
    End Enum

    Public Enum AutoFillModeEnum
        DontAutoFill = 0
        None = DontAutoFill
        UseAssignmentGrid
    End Enum

    Public Enum LogImportPriorityEnum
        ImportThenSchedule
        UseIfAvailable
        LogFile
        No
        AllHoursFromClockAssignments
    End Enum

    Public Enum AutoScheduleHoursEnum
        LogRunsOut
    End Enum

    Public Enum YRNoForecastPeriodEnum
        CurrentDay
        Next5Days
    End Enum

    Public Enum CanadaProvinceEnum
        AB
        BC
        MB
        NB
        NL
        NS
        NT
        NU
        [ON]
        PE
        QC
        SK
        YT
    End Enum

    Public Enum AusBOMLocationEnum
        NewSouthWales
        NorthernTerritories
        Queensland
        SouthAustralia
        Tasmania
        Victoria
        WesternAustralia
    End Enum

    Public Enum CanadaMSCPeriodEnum
        CurrentDay
        AllPeriods
    End Enum

    Public Enum HighwaysEnglandRegionsEnum
        All
        EastMidlands
        Eastern
        NorthEast
        NorthWest
        SouthEast
        SouthWest
        WestMidlands
    End Enum

    Public Enum WeatherProviderEnum
        None = -1
        UkMetOffice = 0
        UkMetOfficeGovernment = UkMetOffice
        WeatherWatcher
        WeatherWatcherOnline = WeatherWatcher
        IoMGovernment
        OpenWeatherMap
        OpenWeatherMaps = OpenWeatherMap
        AusBOM
        AusBOMGovernment = AusBOM
        CanadaMSC
        YRNo
        Generic
    End Enum

    Public Enum OpenWeatherMapPeriodEnum
        OneDay
        CurrentDay = OneDay
        FiveDay
        Next5Days = FiveDay
    End Enum

    Public Enum SweeperPositionEnum
        IntroStart
        SweepToStartOfIntro = IntroStart
        IntroEnd
        SweepToEndOfIntro = IntroEnd
        NextItemIntroEnd
        AfterOverlapRegion
        Dry
        DoNotSweepToStartOfVoiceTrack = Dry
    End Enum

    Public Enum AutoTrimRulesEnum
        None
        NoFades = None
        AutoFadeOnly
        AutoAndForceFade
        AlwaysFade
        AutoAndForceFadeAll
        AlwaysFadeAll
        All = AlwaysFadeAll
        EomItems
        ResumeClosingEomItems
        CloseOnHourItems
    End Enum

    Public Enum CustomTabProviderEnum
        None
        Custom1
        Custom2
    End Enum

    Public Class InternetServicesSettings
        Public Property LocationLatitude As Decimal = 51.507351D
        Public Property LocationLongitude As Decimal = -0.127758D
    End Class

    Public Class LibrarySettings
        Public Property ItemHistoryDisplayDays As Integer = 28
        Public Property UseRecentPlayWarningThreshold As Boolean
        Public Property RecentPlayWarningThreshold As TimeSpan = TimeSpan.FromHours(2)
    End Class

    Public Class SmartInfoSettings

        Public Class CustomTabSettings
            Public Class RssSettingsClass
                Public Property Url As String
            End Class

            Public Property Caption As String = "Custom"
            Public Property Provider As CustomTabProviderEnum = CustomTabProviderEnum.None
            Public Property RssSettings As RssSettingsClass
        End Class

        Public Property CustomTab1 As New CustomTabSettings

        Public ReadOnly Property HasCustomTab1Provider As Boolean
            Get
                Return CustomTab1 IsNot Nothing AndAlso CustomTab1.Provider <> CustomTabProviderEnum.None
            End Get
        End Property

    End Class

    Partial Public Class WeatherSettings
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        Private _Provider As WeatherProviderEnum = WeatherProviderEnum.None
        Public Property Provider As WeatherProviderEnum
            Get
                Return _Provider
            End Get
            Set(value As WeatherProviderEnum)
                If Not _Provider.Equals(value) Then
                    _Provider = value
                    NotifyPropertyChanged("Provider")
                End If
            End Set
        End Property

        Public Property UkMetOfficeSettings As New UkMetOfficeSettingsClass
        Public Property OpenWeatherMapSettings As New OpenWeatherMapSettingsClass
        Public Property AusBOMSettings As New AusBOMSettingsClass
        Public Property IoMGovWeatherSettings As New IoMGovWeatherSettingsClass
        Public Property CanadaMSCSettings As New CanadaMSCSettingsClass
        Public Property YRNoSettings As New YRNoSettingsClass
        Public Property GenericSettings As New GenericSettingsClass

        Partial Public Class AusBOMSettingsClass
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
            End Sub
        End Class

        Public Class UkMetOfficeSettingsClass
            Public Property MetOfficeWeatherSiteId As Integer
            Public Property DataHubApiKey As String = ""
            Public Property ForecastPeriod As GaldeLio.MyriadCore6.UKMetOfficePeriodEnum
            Public Property DailyDaysAhead As Integer = 3
            Public Property WeatherUnits As WeatherUnitsEnum = WeatherUnitsEnum.British
        End Class

        Public Class OpenWeatherMapSettingsClass
            Public Property APIKey As String = ""
            Public Property Period As OpenWeatherMapPeriodEnum = OpenWeatherMapPeriodEnum.OneDay
            Public Property Units As WeatherUnitsEnum = WeatherUnitsEnum.Metric
        End Class

        Public Class IoMGovWeatherSettingsClass
            Public Property UseCurrentForecast As Boolean = True
            Public Property Use5DayForecast As Boolean
            Public Property UseCurrentShippingForecast As Boolean
            Public Property Use5DayShippingForecast As Boolean
        End Class
    End Class

    Partial Public Class TrafficSettings

        Public Class TrafficWalesSettingsClass
            Public Property UseWelshVersion As Boolean
        End Class

        Public Class TrafficGenericSettingsClass
            ''' <summary>
            ''' One or more feed addresses, separated by ";".
            ''' </summary>
            Public Property Urls As String = ""
        End Class

        Partial Public Class NationalHighwaysSettingsClass
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            Public Property SubscriptionKey As String
                Get
                    Return _SubscriptionKey
                End Get
                Set(value As String)
                    _SubscriptionKey = value
                    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SubscriptionKey"))
                End Set
            End Property

            Public Property IncidentRadiusKm As Integer
                Get
                    Return _IncidentRadiusKm
                End Get
                Set(value As Integer)
                    _IncidentRadiusKm = value
                    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("IncidentRadiusKm"))
                End Set
            End Property

            Public Property RefreshIntervalMins As Integer
                Get
                    Return _RefreshIntervalMins
                End Get
                Set(value As Integer)
                    _RefreshIntervalMins = value
                    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("RefreshIntervalMins"))
                End Set
            End Property

            Public Property NumberOfDays As Integer
                Get
                    Return _NumberOfDays
                End Get
                Set(value As Integer)
                    _NumberOfDays = value
                    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("NumberOfDays"))
                End Set
            End Property

            Public Property IncludeTFLStatus As Boolean
                Get
                    Return _IncludeTFLStatus
                End Get
                Set(value As Boolean)
                    _IncludeTFLStatus = value
                    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("IncludeTFLStatus"))
                End Set
            End Property
        End Class

        Public Class HERETrafficSettingsClass
            Public Property ApiKey As String = ""
            Public Property IncidentRadiusKm As Double = 50.0
        End Class

    End Class

End Class
