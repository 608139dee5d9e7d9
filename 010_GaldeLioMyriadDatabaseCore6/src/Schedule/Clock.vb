' Holds one schedule clock: its settings, per-category song and link rule sets keyed by attribute
' number, and the ordered log items that make up an advanced clock. ConvertToAdvancedClock builds
' those items. It takes the station's shared playout log from the database, then creates
' placeholders through GetNewLogItem, which calls ConfigureNewLogItem, which calls
' ConfigureExistingLogItem. StationId, HourMode and Settings are read throughout, so they should
' be set before items are generated. The metrics functions and HasAskYear only read the settings,
' rules and items and summarise them.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Media
Imports Newtonsoft.Json
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule
''' <summary>
''' StationId, ClockType, HourMode, ClockName, ClockReference and NotifyPropertyChanged are used
''' here but not declared here, so they are inherited.
''' </summary>
Public Class Clock
    Inherits ClockInfo

#Region "Properties"

#Region "Settings"
    ' 'FromDatabaseAndMediaLibrary' - Interface
    Private WithEvents _Settings As ClockSettings = New ClockSettings

    ' Flag/operational property - Database
    Public Property Settings As ClockSettings
        Get
            ' Lazily recreates the settings, so callers never get Nothing even after Nothing was
            ' assigned through the setter.
            If _Settings Is Nothing Then _Settings = New ClockSettings
            Return _Settings
        End Get
        Set(value As ClockSettings)
            ' Any assignment over a Nothing field is accepted. Because the field is WithEvents,
            ' assigning it moves the PropertyChanged handler to the new object.
            If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
                _Settings = value
                NotifyPropertyChanged("Settings")
            End If
        End Set
    End Property

    'Settings has changed
    Private Sub _Settings_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Settings.PropertyChanged
        ' Edits inside the current settings object surface as SettingsChanged, while replacing the
        ' whole object raises the ordinary "Settings" property notification instead.
        RaiseEvent SettingsChanged(Me, e)
    End Sub

    Public Event SettingsChanged(sender As Object, e As PropertyChangedEventArgs)

#End Region

    'FromDatabaseAndMediaLibrary - Interface
    Private _BackColor As Color?
    Public Property BackColor As Color?
        Get
            Return _BackColor
        End Get
        Set(value As Color?)
            ' When there is no current colour, every assignment stores and notifies, including
            ' assigning Nothing again.
            If Not _BackColor.HasValue OrElse Not _BackColor.Equals(value) Then
                _BackColor = value
                NotifyPropertyChanged("BackColor")
            End If
        End Set
    End Property

#Region "Song/Link Rules"

    ' FromDatabaseAndMediaLibrary - Rule
    Private _SongCategoryRules As Dictionary(Of Integer, RuleSet)
    Public Property SongCategoryRules As Dictionary(Of Integer, RuleSet)
        Get
            If _SongCategoryRules Is Nothing Then _SongCategoryRules = New Dictionary(Of Integer, RuleSet)
            Return _SongCategoryRules
        End Get
        Set(value As Dictionary(Of Integer, RuleSet))
            ' Dictionary does not override Equals, so this is a reference comparison: a different
            ' dictionary with identical contents still replaces the field and notifies.
            If _SongCategoryRules Is Nothing OrElse Not _SongCategoryRules.Equals(value) Then
                _SongCategoryRules = value
                NotifyPropertyChanged("SongCategoryRules")
            End If
        End Set
    End Property

    'Default String rules running???
    Public Sub PopulateAllSongRuleSetsFromAttributes(attributes As List(Of StationAttribute))
        ' Rebuilds in place, so no property notification is raised. Only string-type music
        ' attributes get a rule set, added in ascending attribute number. A duplicate
        ' AttributeNumber in the input makes Add throw.
        SongCategoryRules.Clear()
        For Each sa As StationAttribute In (From a As StationAttribute In attributes
                                            Where a.ItemType = MediaItemTypes.Music AndAlso a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.String
                                            Order By a.AttributeNumber)
            ' Each rule set captures ClockReference as it is now, so call this after the clock's
            ' reference is set.
            SongCategoryRules.Add(sa.AttributeNumber, New RuleSet(MediaItemTypes.Music, RuleSet.SetTypeEnum.ClockCategory, ClockReference, sa.AttributeNumber))
        Next
    End Sub

    ' FromDatabaseAndMediaLibrary - Rule
    Private _LinkCategoryRules As Dictionary(Of Integer, RuleSet)
    Public Property LinkCategoryRules As Dictionary(Of Integer, RuleSet)
        Get
            If _LinkCategoryRules Is Nothing Then _LinkCategoryRules = New Dictionary(Of Integer, RuleSet)
            Return _LinkCategoryRules
        End Get
        Set(value As Dictionary(Of Integer, RuleSet))
            If _LinkCategoryRules Is Nothing OrElse Not _LinkCategoryRules.Equals(value) Then
                _LinkCategoryRules = value
                NotifyPropertyChanged("LinkCategoryRules")
            End If
        End Set
    End Property

    'Default String rules running???
    Public Sub PopulateAllLinkRuleSetsFromAttributes(attributes As List(Of StationAttribute))
        ' Same rebuild as the song rules, but limited to string-type link attributes.
        LinkCategoryRules.Clear()
        For Each sa As StationAttribute In (From a As StationAttribute In attributes
                                            Where a.ItemType = MediaItemTypes.Links AndAlso a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.String
                                            Order By a.AttributeNumber)
            LinkCategoryRules.Add(sa.AttributeNumber, New RuleSet(MediaItemTypes.Links, RuleSet.SetTypeEnum.ClockCategory, ClockReference, sa.AttributeNumber))
        Next
    End Sub


#End Region

#Region "Clock Items"

    ' FromDatabaseAndMediaLibrary - Rule
    Private _ClockItems As New ObservableCollection(Of LogItem)
    ''' <summary>
    ''' There is no setter, so the collection instance stays fixed and is only cleared and refilled
    ''' in place.
    ''' </summary>
    Public ReadOnly Property ClockItems As ObservableCollection(Of LogItem)
        Get
            Return _ClockItems
        End Get
    End Property

#End Region

#End Region

#Region "New"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(stationId As Integer)
        Me.StationId = stationId
    End Sub

#End Region

#Region "Advanced Clock"

    ''' <summary>
    ''' Returns False, leaving the items untouched, when the clock is already advanced or the
    ''' station has no shared playout log. Otherwise it replaces ClockItems with generated
    ''' placeholders and switches the clock type.
    ''' </summary>
    Public Function ConvertToAdvancedClock(database As MyriadDatabase) As Boolean
        If ClockType = ClockTypeEnum.AdvancedClock Then
            Return False
        End If

        Dim newItems As New List(Of LogItem)
        Dim log As MyriadLog = database.GetSharedPlayoutLog(StationId, False)
        If log Is Nothing Then
            Return False
        End If

        Dim attributesStationId As Integer = log.AttributesStationId
        ' Every generated link and music item gets this chain type, taken from the station's
        ' log-editing setting.
        Dim newChainType As LogItemChainTypeEnum = If(log.StationSettings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.Stop, LogItemChainTypeEnum.Segue)
        Dim totalLength As TimeSpan = TimeSpan.Zero

        ' The existing items are discarded before any new ones are built.
        ClockItems.Clear()

        With Settings
            If .UseStartWithMediaId Then
                Dim startItem As LogItem = log.GetNewLogItemFromMediaItem(database.Media.ReadItem(.StartWithMediaId, attributesStationId, MediaItemAdditionalInfoEnum.Attributes, True, False))
                If startItem IsNot Nothing Then
                    ConfigureExistingLogItem(startItem, database)
                    newItems.Add(startItem)
                    ' Negative lengths are clamped to zero so they cannot shorten the running
                    ' total.
                    totalLength += Max(startItem.ActualLength, TimeSpan.Zero)
                End If
            End If

            If .UseStartAutoHook Then
                Dim autoHookItem As New LogItem With {.ItemType = MyriadItemTypes.AutoHook}
                ConfigureExistingLogItem(autoHookItem, database)
                ' Overrides InformationString(1) with the clock's own start auto-hook settings
                ' before the log populates the item. ConfigureNewLogItem is not used here, so the
                ' station default auto-hook settings are not applied.
                autoHookItem.InformationString(1) = JsonConvert.SerializeObject(.StartAutoHook)
                log.PopulateAutoHookLogItem(autoHookItem, False)
                newItems.Add(autoHookItem)
                totalLength += Max(autoHookItem.ActualLength, TimeSpan.Zero)
            End If

            Dim finishItem As LogItem = Nothing
            If .UseFinishWithMediaId Then
                finishItem = log.GetNewLogItemFromMediaItem(database.Media.ReadItem(.FinishWithMediaId, attributesStationId, MediaItemAdditionalInfoEnum.Attributes, True, False))
                If finishItem IsNot Nothing Then
                    ConfigureExistingLogItem(finishItem, database)
                    If finishItem IsNot Nothing Then
                        ' The finish item's length is counted before filling. This reserves its
                        ' time even though the item itself is appended only after the loop.
                        totalLength += Max(finishItem.ActualLength, TimeSpan.Zero)
                    End If
                End If
            End If

            Dim itemsSinceLink As Integer = 0
            ' The music and link placeholders use the 210 s and 10 s lengths set in
            ' ConfigureNewLogItem. Example: a 60-minute minimum, no start or finish items and a
            ' link interval of 3 gives a link before music items 1, 4, 7, 10, 13 and 16. That is 6
            ' links and 17 songs, 3630 s in total, when the loop stops.
            Do Until totalLength >= .MinimumDuration
                If .UseAutoAddLinkInterval Then
                    ' With no start item, newItems is still empty on the first pass, so the clock
                    ' opens with a link.
                    If itemsSinceLink >= .AutoAddLinkInterval OrElse newItems.Count = 0 Then
                        Dim linkItem As LogItem = GetNewLogItem(MyriadItemTypes.Link, newChainType, database)
                        newItems.Add(linkItem)
                        totalLength += Max(linkItem.ActualLength, TimeSpan.Zero)
                        itemsSinceLink = 0
                    End If
                End If

                Dim musicItem As LogItem = GetNewLogItem(MyriadItemTypes.MusicItem, newChainType, database)
                newItems.Add(musicItem)
                totalLength += Max(musicItem.ActualLength, TimeSpan.Zero)
                itemsSinceLink += 1
            Loop

            If finishItem IsNot Nothing Then
                newItems.Add(finishItem)
            End If

            ClockItems.AddRange(newItems)
        End With

        ' The clock type changes only after the new items have been added.
        ClockType = ClockTypeEnum.AdvancedClock
        Return True
    End Function

    ''' <summary>
    ''' Creates a blank item of the requested type and chain type, then applies the per-type
    ''' defaults.
    ''' </summary>
    Public Function GetNewLogItem(itemType As MyriadItemTypes, newChainType As LogItemChainTypeEnum, database As MyriadDatabase) As LogItem
        If Settings Is Nothing Then
            Return Nothing
        End If

        Dim newItem As New LogItem With {.ItemType = itemType, .ChainType = newChainType}
        ConfigureNewLogItem(newItem, database)
        Return newItem
    End Function

    ''' <summary>
    ''' Fills type-specific default Information values, then runs the shared refresh in
    ''' ConfigureExistingLogItem.
    ''' </summary>
    Public Sub ConfigureNewLogItem(item As LogItem, database As MyriadDatabase)
        If item Is Nothing Then
            Return
        End If

        With item
            Select Case .ItemType
                Case MyriadItemTypes.Fade
                    .Information(1) = 90

                Case MyriadItemTypes.AutoHook
                    ' The auto-hook defaults come from the station's shared log. If there is no
                    ' log, the item is left unpopulated.
                    Dim log As MyriadLog = database.GetSharedPlayoutLog(StationId, False)
                    If log IsNot Nothing Then
                        .InformationString(1) = JsonConvert.SerializeObject(log.StationSettings.AutoHooks.Defaults)
                        log.PopulateAutoHookLogItem(item, False)
                    End If

                Case MyriadItemTypes.VoiceTrack
                    .Information(3) = 1
                    .InformationString(1) = ""
                    .InformationString(2) = ""
                    ' Voice tracks always become Sweep, overriding whatever chain type the caller
                    ' passed.
                    .ChainType = LogItemChainTypeEnum.Sweep

                Case MyriadItemTypes.MusicItem
                    ' Placeholder length that ConvertToAdvancedClock counts toward the minimum
                    ' duration.
                    .ActualLength = TimeSpan.FromSeconds(210)
                    For n As Integer = 2 To 5
                        ' Marks Information slots 2 to 5 as -1. ConfigureExistingLogItem tests
                        ' slot 2 for a value of zero or more.
                        .Information(n) = -1
                    Next

                Case MyriadItemTypes.Link
                    .ActualLength = TimeSpan.FromSeconds(10)
                    For n As Integer = 2 To 5
                        .Information(n) = -1
                    Next

                Case MyriadItemTypes.Jingle, MyriadItemTypes.JingleCategory, MyriadItemTypes.Sweeper
                    For n As Integer = 2 To 5
                        .Information(n) = -1
                    Next

                Case MyriadItemTypes.AdvertBreak
                    .Information(1) = 1
                    .Information(2) = 1

                Case MyriadItemTypes.Note
                    .ItemReference = "faceblue"

                Case MyriadItemTypes.Marker
                    .Information(1) = 1

                Case MyriadItemTypes.Command, MyriadItemTypes.Script
                    .Information(1) = 0
            End Select

            ' A media-type item with no media id gets -1 instead of 0.
            If MediaEngCoreShared.IsMyriadTypeMediaItem(.ItemType, False) AndAlso .MediaId = 0 Then
                .MediaId = -1
            End If
        End With

        ConfigureExistingLogItem(item, database)
    End Sub

    ''' <summary>
    ''' Refreshes values that depend on the database or the clock, so it can be run again on items
    ''' that already exist. Every item ends up with the clock's hour mode.
    ''' </summary>
    Public Sub ConfigureExistingLogItem(item As LogItem, database As MyriadDatabase)
        If item Is Nothing Then
            Return
        End If

        With item
            Select Case .ItemType
                Case MyriadItemTypes.Advert
                    ' Adverts, advert breaks, commands and scripts get their titles from schedule
                    ' storage for this station.
                    database.ScheduleStorage.UpdateClockLineTitle(StationId, item)
                Case MyriadItemTypes.AdvertBreak
                    database.ScheduleStorage.UpdateClockLineTitle(StationId, item)
                Case MyriadItemTypes.Command, MyriadItemTypes.Script
                    database.ScheduleStorage.UpdateClockLineTitle(StationId, item)
                Case MyriadItemTypes.MusicItem
                Case MyriadItemTypes.Note
                    ' A note's title is copied from its first information string.
                    .ItemTitle = .InformationString(1)
            End Select

            Select Case .ItemType
                Case MyriadItemTypes.Link, MyriadItemTypes.Jingle, MyriadItemTypes.MusicItem, MyriadItemTypes.Sweeper
                    If .MediaId = 0 Then
                        .MediaId = -1
                    End If

                Case MyriadItemTypes.JingleCategory
                    ' A category is looked up only when slot 2 holds a real attribute number. The
                    ' -1 default skips the lookup, and an unknown number leaves the description
                    ' unchanged.
                    If .Information(2) >= 0 Then
                        Dim attribute As StationAttribute = database.GetStationAttribute(StationId, MediaItemTypes.Jingles, AttributeTypeInfo.AttributesTypeEnum.String, CInt(.Information(2)))
                        If attribute IsNot Nothing Then
                            .InformationString(2) = attribute.Description
                        End If
                    End If
            End Select

            ' Converts the clock's HourMode to the log item's enum by cast, so the two enums must
            ' keep matching values.
            .ParentSectionHourMode = CType(HourMode, DbCoreShared.QaeModeEnum)
        End With
    End Sub

#End Region

#Region "Metrics"

    ''' <summary>
    ''' Returns text metrics: name, hour mode, type, and the distinct rule numbers used across all
    ''' song and all link rule sets.
    ''' </summary>
    Public Function GetMetricsProperties() As Dictionary(Of String, String)
        Dim retVal As New Dictionary(Of String, String) From {
            {"clockName", ClockName},
            {"hourMode", HourMode.ToString},
            {"clockType", ClockType.EnumName}
        }

        'SongCategories
        Dim l = (From r In SongCategoryRules.Values
                 From n In r.Rules
                 Select n.RuleNumber).Distinct()
        Dim rules As List(Of RuleBase.RuleNumberEnum) = (From r In l Order By r).ToList
        If rules IsNot Nothing Then
            ' Rule numbers are sorted by enum value and joined with commas, for example {5,2,5}
            ' becomes two entries. With no rules the value is an empty string.
            retVal("songCategoriesInUse") = String.Join(",", rules.ToArray)
        End If

        'LinkCategories
        Dim t = (From r In LinkCategoryRules.Values
                 From n In r.Rules
                 Select n.RuleNumber).Distinct()
        Dim rulesLink As List(Of RuleBase.RuleNumberEnum) = (From r In t Order By r).ToList
        If rulesLink IsNot Nothing Then
            retVal("linkCategoriesInUse") = String.Join(",", rulesLink.ToArray)
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Returns numeric metrics from the settings and from counts over the clock items.
    ''' </summary>
    Public Function GetMetricsMetrics() As Dictionary(Of String, Double)
        Dim retVal As New Dictionary(Of String, Double)

        With Settings
            retVal.Add("minimumDuration", .MinimumDuration.TotalMilliseconds)

            If .UseAutoAddLinkInterval Then
                ' Present only when automatic link insertion is on.
                retVal.Add("autoAddLinkInterval", .AutoAddLinkInterval)
            End If

            ' A Boolean converted with CInt gives -1 for True and 0 for False.
            retVal.Add("useStartWithMediaId", CInt(.UseStartWithMediaId))
            retVal.Add("useFinishWithMediaId", CInt(.UseFinishWithMediaId))

            ' Only categories with a weighting above zero are counted.
            retVal.Add("numberSongCategories", .SongCategoryWeightings.Where(Function(c) c.Weighting > 0).Count)
            retVal.Add("numberLinkCategories", .LinkCategoryWeightings.Where(Function(c) c.Weighting > 0).Count)
        End With

        retVal.Add("clockItemsCount", ClockItems.Count)

        For Each logItemType In {MyriadItemTypes.Link, MyriadItemTypes.MusicItem}
            ' Distinct avoids counting the same attribute type twice when enum members share a
            ' value.
            For Each attributeType As AttributeTypeInfo.AttributesTypeEnum In [Enum].GetValues(GetType(AttributeTypeInfo.AttributesTypeEnum)).Cast(Of AttributeTypeInfo.AttributesTypeEnum).Distinct
                ' Counts items of this type that have required attributes of this attribute type.
                ' The key is written only when the count is non-zero.
                Dim mustHaveCount As Integer = ClockItems.Where(Function(i) i.ItemType = logItemType AndAlso
                                                            i.SchedulerSettings.ShouldSerializeItemAttributes AndAlso
                                                            i.SchedulerSettings.GetScheduledAttributes(attributeType).Count > 0).Count
                If mustHaveCount > 0 Then
                    retVal($"{logItemType.EnumName}.MustHave{attributeType.EnumName}Count") = mustHaveCount.ToInvariantString
                End If

                ' The same count for prevented attributes.
                Dim mustNotHaveCount As Integer = ClockItems.Where(Function(i) i.ItemType = logItemType AndAlso
                                                            i.SchedulerSettings.ShouldSerializePreventedAttributes AndAlso
                                                            i.SchedulerSettings.GetPreventedAttributes(attributeType).Count > 0).Count
                If mustNotHaveCount > 0 Then
                    retVal($"{logItemType.EnumName}.MustNotHave{attributeType.EnumName}Count") = mustNotHaveCount.ToInvariantString
                End If
            Next
        Next

        Return retVal
    End Function

    Public Function HasAskYear() As Boolean
        If ClockItems Is Nothing Then
            Return False
        End If

        ' Null-propagation turns a missing item or missing scheduler settings into Nothing, which
        ' the lambda treats as False. Only a negative StartYear makes this return True.
        Return ClockItems.Any(Function(i) i?.SchedulerSettings?.StartYear < 0)
    End Function

#End Region

End Class

End Namespace
