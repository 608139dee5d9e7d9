Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports System.Globalization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports Newtonsoft.Json

' The station's own settings: one [StationSettings] row (StationId, Item, Value) per setting that
' differs from its default, read into the settings groups by ReadSettings and written back one
' by one by DbCoreShared.WriteStationSettingsAsync through the Write...SettingToStation methods.
Partial Public Class StationSettings

    ''' <summary>
    ''' The rows last read for this station; the indexer reads and writes single values in it.
    ''' </summary>
    Private _SettingsTable As DataTable

    Public Property Qae As QaeSettings
        Get
            Return _Qae
        End Get
        Set(value As QaeSettings)
            If _Qae Is Nothing OrElse Not _Qae.Equals(value) Then
                _Qae = value
                NotifyPropertyChanged(NameOf(Qae))
            End If
        End Set
    End Property

    Public Property AutoTrim As AutoTrimSettings
        Get
            Return _AutoTrim
        End Get
        Set(value As AutoTrimSettings)
            If _AutoTrim Is Nothing OrElse Not _AutoTrim.Equals(value) Then
                _AutoTrim = value
                NotifyPropertyChanged(NameOf(AutoTrim))
            End If
        End Set
    End Property

    Public Property MyriadItemTypeDetails As ObservableCollection(Of MyriadItemTypeDetailsClass)
        Get
            Return _MyriadItemTypeDetails
        End Get
        Set(value As ObservableCollection(Of MyriadItemTypeDetailsClass))
            _MyriadItemTypeDetails = value
            NotifyPropertyChanged(NameOf(MyriadItemTypeDetails))
        End Set
    End Property

#Region "Item types"

    ''' <summary>
    ''' One entry for each log item type the station colours: the types from AbsoluteTime to
    ''' HourStart, each with the same plain colours until the station sets its own.
    ''' </summary>
    Private Shared Function GetNewMyriadItemTypeDetails() As List(Of MyriadItemTypeDetailsClass)
        Dim list As New List(Of MyriadItemTypeDetailsClass)
        For Each itemType As MyriadItemTypes In [Enum].GetValues(GetType(MyriadItemTypes))
            If itemType > MyriadItemTypes.Empty AndAlso itemType <= MyriadItemTypes.HourStart AndAlso Not list.Any(Function(d) d.ItemType = itemType) Then
                list.Add(New MyriadItemTypeDetailsClass(itemType, Windows.Media.Colors.DimGray, Windows.Media.Colors.White, Windows.Media.Colors.WhiteSmoke, Windows.Media.Colors.Black))
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' The details of the item type; a type the station has no entry for gets a new entry with
    ''' the plain colours, so callers always get details.
    ''' </summary>
    Public Function GetMyriadItemTypeDetails(itemType As MyriadItemTypes) As MyriadItemTypeDetailsClass
        Dim details = _MyriadItemTypeDetails?.FirstOrDefault(Function(d) d.ItemType = itemType)
        If details Is Nothing Then
            details = New MyriadItemTypeDetailsClass(itemType, Windows.Media.Colors.DimGray, Windows.Media.Colors.White, Windows.Media.Colors.WhiteSmoke, Windows.Media.Colors.Black)
        End If
        Return details
    End Function

    Public Function GetMyriadItemTypeBackColor(itemType As MyriadItemTypes) As Windows.Media.Color
        Return GetMyriadItemTypeDetails(itemType).BackColorDark
    End Function

#End Region

#Region "Reading"

    ''' <summary>
    ''' A setting by name as stored text; defaultValue when the station has no such row. Setting
    ''' a value stores it for the station at once.
    ''' </summary>
    Default Public Property Item(name As String, defaultValue As String) As String
        Get
            Return ReadSettingFromDataTable(_SettingsTable, name, defaultValue)
        End Get
        Set(value As String)
            If _SettingsTable Is Nothing Then _SettingsTable = NewSettingsTable()
            Dim rows = _SettingsTable.Select("[Item]='" & name.Replace("'", "''") & "'")
            If rows.Length > 0 Then
                rows(0)("Value") = value
            Else
                _SettingsTable.Rows.Add(name, value)
            End If
            If MyriadDatabase Is Nothing Then Return
            Using connection = MyriadDatabase.GetNewDbConnection()
                If connection IsNot Nothing Then WriteStringSettingToStation(connection, name, value, defaultValue, True)
            End Using
        End Set
    End Property

    ''' <summary>
    ''' A text setting by name, as Item.
    ''' </summary>
    Public Property StringSetting(name As String, defaultValue As String) As String
        Get
            Return Item(name, defaultValue)
        End Get
        Set(value As String)
            Item(name, defaultValue) = value
        End Set
    End Property

    Private Shared Function NewSettingsTable() As DataTable
        Dim table As New DataTable
        table.Columns.Add("Item", GetType(String))
        table.Columns.Add("Value", GetType(String))
        Return table
    End Function

    Private Function ReadBooleanSettingFromDataTable(table As DataTable, itemName As String, defaultValue As Boolean) As Boolean
        Return ReadSettingFromDataTable(Of Boolean)(table, itemName, defaultValue)
    End Function

    Private Function ReadStringSettingFromDataTable(table As DataTable, itemName As String, defaultValue As String) As String
        Return ReadSettingFromDataTable(table, itemName, defaultValue)
    End Function

    ''' <summary>
    ''' A settings object stored as JSON; the current object when there is none or it can't be read.
    ''' </summary>
    Private Function ReadJsonSettingFromDataTable(Of T)(table As DataTable, itemName As String, current As T) As T
        Dim json = ReadSettingFromDataTable(table, itemName, "")
        If String.IsNullOrWhiteSpace(json) Then Return current
        Try
            Dim value = JsonConvert.DeserializeObject(Of T)(json)
            Return If(value Is Nothing, current, value)
        Catch ex As Exception
            Return current
        End Try
    End Function

    ''' <summary>
    ''' A log files location is stored as JSON under its name (MainLogs, AdvertsLogs).
    ''' </summary>
    Private Sub ReadLogsLocationFromDatatable(table As DataTable, location As LogFilesLocation)
        If location Is Nothing Then Return
        Dim json = ReadSettingFromDataTable(table, location.Name, "")
        If String.IsNullOrWhiteSpace(json) Then Return
        Try
            JsonConvert.PopulateObject(json, location)
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.ReadingMetadataFrom0Text, location.Name), ex, True)
        End Try
    End Sub

    Private Sub ReadLogsLocationFromLegacyDatatable(table As DataTable, location As LogFilesLocation)
        ReadLogsLocationFromDatatable(table, location)
    End Sub

    ''' <summary>
    ''' Reads the settings of settingsStationId into this object: its [StationSettings] rows and
    ''' its connections. A station with no rows yet takes the legacy SettingsV5 table once.
    ''' </summary>
    Public Function ReadSettings(connection As SqlConnection, settingsStationId As Integer, silentMode As Boolean) As Boolean
        If connection Is Nothing Then Return False
        Me.SettingsStationId = settingsStationId
        Dim table = NewSettingsTable()
        Try
            Using command As New SqlCommand("SELECT [Item],[Value] FROM [StationSettings] WHERE [StationId]=@StationId", connection)
                command.Parameters.Add("@StationId", SqlDbType.Int).Value = settingsStationId
                Using adapter As New SqlDataAdapter(command)
                    adapter.Fill(table)
                End Using
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToReadStationSettingsForStationIdFromDatabaseText, settingsStationId), ex, silentMode)
            Return False
        End Try
        _SettingsTable = table

        If table.Rows.Count = 0 Then
            ReadLegacySettingsFromSettingsTable(connection, True)
        Else
            Try
                With Me.Qae
                    .SweeperPosition = ReadSettingFromDataTable(table, "QAE.SweeperPosition", StationSettings.SweeperPositionEnum.IntroStart)
                    .WaitForAbsoluteTimes = ReadSettingFromDataTable(table, "QAE.WaitForAbsoluteTimes", True)
                    .JumpToNowBeforeStarting = ReadSettingFromDataTable(table, "QAE.JumpToNowBeforeStarting", False)
                    .WarnUserIfStartingLogFromWrongHour = ReadSettingFromDataTable(table, "QAE.WarnUserIfStartingLogFromWrongHour", True)
                    .AutoRestartIsEnabled = ReadSettingFromDataTable(table, "QAE.AutoRestartIsEnabled", True)
                    .AutoRestartDelayDuration = ReadSettingFromDataTable(table, "QAE.AutoRestartDelayDuration", TimeSpan.FromSeconds(10))
                    .MaxNumberCuedActiveItems = ReadNumericSettingFromDataTable(table, "QAE.MaxNumberCuedActiveItems", 2)
                    .AdditionalActiveItemsToCache = ReadNumericSettingFromDataTable(table, "QAE.AdditionalActiveItemsToCache", 0)
                    .MaxNumberFullyCuedActiveMediaItems = ReadNumericSettingFromDataTable(table, "QAE.MaxNumberFullyCuedActiveMediaItems", 1)
                    .PreCueDuration = ReadSettingFromDataTable(table, "QAE.PreCueDuration", TimeSpan.FromSeconds(30))
                    .PreCueIsDelayed = ReadSettingFromDataTable(table, "QAE.PreCueIsDelayed", True)
                    .MinimumCalculationDuration = ReadSettingFromDataTable(table, "QAE.MinimumCalculationDuration", TimeSpan.FromSeconds(15))
                    .GoFadeDuration = ReadSettingFromDataTable(table, "QAE.GoFadeDuration", TimeSpan.FromSeconds(4))
                    .FadeAudioOnLogGo = ReadSettingFromDataTable(table, "QAE.FadeAudioOnLogGo", True)
                    .FadeAudioOnPlayerPlay = ReadSettingFromDataTable(table, "QAE.FadeAudioOnPlayerPlay", True)
                    .PlayerFadeDuration = ReadSettingFromDataTable(table, "QAE.FadeAudioOnPlayerPlayDuration", TimeSpan.FromSeconds(4))
                    .WriteAdvertReconciliation = ReadSettingFromDataTable(table, "QAE.WriteAdvertReconciliation", True)
                    .SkipHourRestrictedItems = ReadSettingFromDataTable(table, "QAE.SkipHourRestrictedItems", False)
                End With
                With Me.AutoTrim
                    .MaxTrimLastItemDuration = ReadSettingFromDataTable(table, "AutoTrim.MaxTrimLastItemDuration", TimeSpan.FromSeconds(90))
                    .MaxTrimLastItemIsEnabled = ReadSettingFromDataTable(table, "AutoTrim.MaxTrimLastItemIsEnabled", False)
                    .MaxTrimEachItemDuration = ReadSettingFromDataTable(table, "AutoTrim.MaxTrimEachItemDuration", TimeSpan.FromSeconds(10))
                    .AudioNormalFadeDuration = ReadSettingFromDataTable(table, "AutoTrim.AudioNormalFadeDuration", TimeSpan.FromSeconds(4))
                    .AutoTrimAllowFadeMode = ReadSettingFromDataTable(table, "AutoTrim.AutoTrimAllowFadeMode", StationSettings.AutoTrimAllowFadeModeEnum.FadeAndSoftFade)
                    .ForceFadeLastItemBeforeHourEnd = ReadSettingFromDataTable(table, "AutoTrim.ForceFadeLastItemBeforeHourEnd", True)
                    .AutoTrimRules = ReadSettingFromDataTable(table, "AutoTrim.AutoTrimRules", StationSettings.AutoTrimRulesEnum.AutoAndForceFade)
                    .AllowLinksToBeDroppedWhenSongsAreDropped = ReadSettingFromDataTable(table, "AutoTrim.AllowLinksToBeDroppedWhenSongsAreDropped", False)
                    .DropMode = ReadSettingFromDataTable(table, "AutoTrim.DropMode", StationSettings.AutoTrimDropModeEnum.Standard)
                    .EnableTimeStretch = ReadSettingFromDataTable(table, "AutoTrim.EnableTimeStretch", False)
                    .MaxTimeStretchPercentage = ReadNumericSettingFromDataTable(table, "AutoTrim.MaxTimeStretchPercentage", 2)
                    .MaxTimeShrinkPercentage = ReadNumericSettingFromDataTable(table, "AutoTrim.MaxTimeShrinkPercentage", 3)
                    .TimeStretchPreservePitch = ReadSettingFromDataTable(table, "AutoTrim.TimeStretchPreservePitch", True)
                    .AllowFadeItemsPreVoiceLinks = ReadSettingFromDataTable(table, "AutoTrim.AllowFadeItemsPreVoiceLinks", True)
                    .AllowFadeNonSongItemsPreVoiceLinks = ReadSettingFromDataTable(table, "AutoTrim.AllowFadeNonSongItemsPreVoiceLinks", True)
                    .AutoFillMode = ReadSettingFromDataTable(table, "AutoTrim.AutoFillMode", StationSettings.AutoFillModeEnum.UseAssignmentGrid)
                    .DeleteAutoFilledItemsFromLiveHours = ReadSettingFromDataTable(table, "AutoTrim.DeleteAutoFilledItemsFromLiveHours", True)
                End With
                With Me.Split
                    .SplitType = ReadSettingFromDataTable(table, "Split.SplitType", StationSettings.SplitSettingsClass.SplitTypeEnum.None)
                    .ConnectToSplitMaster = ReadSettingFromDataTable(table, "Split.ConnectToSplitMaster", False)
                    .MasterComputerAddress = ReadSettingFromDataTable(table, "Split.MasterComputerAddress", "")
                    .MaxSplitBreakDuration = ReadSettingFromDataTable(table, "Split.MaxSplitBreakDuration", TimeSpan.FromMinutes(5))
                    .ComputerAddress = ReadSettingFromDataTable(table, "Split.ComputerAddress", "localhost")
                    .ComputerPort = ReadNumericSettingFromDataTable(table, "Split.ComputerPort", 6969)
                    .ExternalReference = ReadSettingFromDataTable(table, "Split.ExternalReference", "")
                    .SplitBreakNowPlaying = ReadSettingFromDataTable(table, "Split.SplitBreakNowPlayingEnum", StationSettings.SplitBreakNowPlayingEnum.SendEachAdvertItem)
                    .SendDumpOnGo = ReadSettingFromDataTable(table, "Split.SendDumpOnGo", True)
                    .WaitUntilComplete = ReadSettingFromDataTable(table, "Split.WaitUntilComplete", True)
                    .NumberHoursToQuery = ReadNumericSettingFromDataTable(table, "Split.NumberHoursToQuery", 2)
                    .FlagDiscrepancyDuration = ReadSettingFromDataTable(table, "Split.FlagDiscrepancyDuration", TimeSpan.FromSeconds(0.5))
                    .IsSplitBreakTimeStretchingEnabled = ReadSettingFromDataTable(table, "Split.IsSplitBreakTimeStretchingEnabled", False)
                    .IsSplitGroupTimeStretchingEnabled = ReadSettingFromDataTable(table, "Split.IsSplitGroupTimeStretchingEnabled", True)
                End With
                With Me.LogEditing
                    .NewItemsStopAtEnd = ReadSettingFromDataTable(table, "LogEditing.NewItemsStopAtEnd", False)
                    .AllowBoundItemsNextToLinks = ReadSettingFromDataTable(table, "LogEditing.AllowBoundItemsNextToLinks", False)
                    .ShowFillThisHour = ReadSettingFromDataTable(table, "LogEditing.ShowFillThisHour", False)
                    .AllowListenerRequests = ReadSettingFromDataTable(table, "LogEditing.AllowListenerRequests", False)
                    .DefaultListenerMaxRequestAge = ReadSettingFromDataTable(table, "LogEditing.DefaultListenerMaxRequestAge", New TimeSpan(6, 30, 0))
                    .UseListenerRequestSongSeparation = ReadSettingFromDataTable(table, "LogEditing.UseListenerRequestSongSeparation", True)
                    .ListenerRequestSongSeparation = ReadSettingFromDataTable(table, "LogEditing.ListenerRequestSongSeparation", New TimeSpan(2, 0, 0))
                    .UseListenerRequestArtistSeparation = ReadSettingFromDataTable(table, "LogEditing.UseListenerRequestArtistSeparation", True)
                    .ListenerRequestArtistSeparation = ReadSettingFromDataTable(table, "LogEditing.ListenerRequestArtistSeparation", New TimeSpan(1, 0, 0))
                End With
                With Me.LogDisplay
                    .DisplayTimingFromLog = ReadSettingFromDataTable(table, "LogDisplay.DisplayTimingFromLog", False)
                    .PreferMediaItemTitles = ReadSettingFromDataTable(table, "LogDisplay.PreferMediaItemTitles", False)
                    .DisplayReferenceTimes = ReadSettingFromDataTable(table, "LogDisplay.DisplayReferenceTimes", False)
                    .UseColorsFromMediaItems = ReadSettingFromDataTable(table, "LogDisplay.UseColorsFromMediaItems", False)
                    .AdvertsSymbol = ReadSettingFromDataTable(table, "LogDisplay.AdvertsSymbol", CurrencyEnum.GbpStarling)
                End With
                With Me.Scheduling
                    .AutoScheduleHoursAhead = ReadNumericSettingFromDataTable(table, "Scheduling.AutoScheduleHoursAhead", 0)
                    .AutoScheduleCustomDays = ReadNumericSettingFromDataTable(table, "Scheduling.AutoScheduleCustomDays", 3)
                    Dim autoScheduleHoursAheadMinsPastHourDefault As Integer = 40
                    If AzureStorage.IsConnected Then autoScheduleHoursAheadMinsPastHourDefault = -1
                    .AutoScheduleHoursAheadMinsPastHour = ReadNumericSettingFromDataTable(table, "Scheduling.AutoScheduleHoursAheadMinsPastHour", autoScheduleHoursAheadMinsPastHourDefault)
                    .EnableVirtualCategories = ReadSettingFromDataTable(table, "Scheduling.EnableVirtualCategories", False)
                    .DelayAdvertLogMerge = ReadSettingFromDataTable(table, "Scheduling.DelayAdvertLogMerge", False)
                    .RemoveLogEntriesIsEnabled = ReadSettingFromDataTable(table, "Scheduling.RemoveLogEntriesIsEnabled", True)
                    .RemoveLogEntriesAfterDays = ReadNumericSettingFromDataTable(table, "Scheduling.RemoveLogEntriesAfterDays", 90)
                    .ReportLogUnderrunningThreshold = ReadSettingFromDataTable(table, "Scheduling.ReportLogUnderrunningThreshold", TimeSpan.FromMinutes(60))
                    .AutoWarningsReportAfterMainLogImport = ReadSettingFromDataTable(table, "Scheduling.AutoWarningsReportAfterMainLogImport", False)
                    .AutoWarningsReportAfterAdvertLogImport = ReadSettingFromDataTable(table, "Scheduling.AutoWarningsReportAfterAdvertLogImport", False)
                    .SoftDeleteLinksBeforeBreaks = ReadSettingFromDataTable(table, "Scheduling.SoftDeleteLinksBeforeBreaks", False)
                    .SoftDeleteLinksAfterBreaks = ReadSettingFromDataTable(table, "Scheduling.SoftDeleteLinksAfterBreaks", False)
                    .ItemSepWarningThreshold = ReadSettingFromDataTable(table, "Scheduling.ItemSepWarningThreshold", TimeSpan.FromHours(2))
                    .ItemSepYestTomWarningThreshold = ReadSettingFromDataTable(table, "Scheduling.ItemSepYestTomWarningThreshold", TimeSpan.FromHours(2))
                    .ArtistSepWarningThreshold = ReadSettingFromDataTable(table, "Scheduling.ArtistSepWarningThreshold", TimeSpan.FromHours(1.5))
                    .UseAlbumSepWarningThreshold = ReadSettingFromDataTable(table, "Scheduling.UseAlbumSepWarningThreshold", False)
                    .AlbumSepWarningThreshold = ReadSettingFromDataTable(table, "Scheduling.AlbumSepWarningThreshold", TimeSpan.FromHours(1.5))
                    .KeepTestedItemsList = ReadSettingFromDataTable(table, "Scheduling.KeepTestedItemsList", False)
                    .KeepEntireTestedItemsList = ReadSettingFromDataTable(table, "Scheduling.KeepEntireTestedItemsList", False)
                    .RemoveTestedItemsAfterDays = ReadNumericSettingFromDataTable(table, "Scheduling.RemoveTestedItemsAfterDays", 10)
                    .ScheduleAdverts = ReadSettingFromDataTable(table, "Scheduling.ScheduleAdverts", False)
                    .LimitMaxAdvertsInBreak = ReadSettingFromDataTable(table, "Scheduling.LimitMaxAdvertsInBreak", False)
                    .MaxAdvertsInBreak = ReadNumericSettingFromDataTable(table, "Scheduling.MaxAdvertsInBreak", 10)
                    .LimitMaxAdvertBreakDuration = ReadSettingFromDataTable(table, "Scheduling.LimitMaxAdvertBreakDuration", False)
                    .MaxAdvertBreakDuration = ReadSettingFromDataTable(table, "Scheduling.MaxAdvertBreakDuration", TimeSpan.Parse("00:03:00"))
                    .AdvertsForceFullSchedule = ReadSettingFromDataTable(table, "Scheduling.AdvertsForceFullSchedule", False)
                    .AdvertsDiagnosticMode = ReadSettingFromDataTable(table, "Scheduling.AdvertsDiagnosticMode", False)
                    .ImportSplitBreakDurationFromLogFiles = ReadSettingFromDataTable(table, "Scheduling.ImportSplitBreakDurationFromLogFiles", True)
                    .EstimatedAdvertBreakDuration = ReadSettingFromDataTable(table, "Scheduling.EstimatedAdvertBreakDuration", TimeSpan.FromSeconds(120))
                    .ResearchShowBRVotes = ReadSettingFromDataTable(table, "Scheduling.ResearchShowBRVotes", True)
                End With
                With Me.NowPlaying
                    .SendNextItemsCount = ReadNumericSettingFromDataTable(table, "OCP.SendNextItemsCount", 1)
                    .NumberHoursToCheck = ReadNumericSettingFromDataTable(table, "OCP.NumberHoursToCheck", 2)
                    .ClearOnCurrentItemStopped = ReadSettingFromDataTable(table, "OCP.ClearOnCurrentItemStopped", True)
                    .AllowManualUpdate = ReadSettingFromDataTable(table, "OCP.AllowManualUpdate", False)
                    .WriteBillboardFile = ReadSettingFromDataTable(table, "OCP.WriteBillboardFile", False)
                    .SendNowPlayingToMediaEngine = ReadNumericSettingFromDataTable(table, "OCP.SendNowPlayingToMediaEngine", -1)
                End With
                With Me.BroadcastDotRadio
                    .IsSongFactsEnabled = ReadSettingFromDataTable(table, "BR.IsSongFactsEnabled", True)
                End With
                With Me.SegueEditor
                    .NormaliseNewLinks = ReadSettingFromDataTable(table, "SegueEditor.NormaliseNewLinks", True)
                    .AutoDetectVoiceLinkExtro = ReadSettingFromDataTable(table, "SegueEditor.AutoDetectVoiceLinkExtro", True)
                    .SetNewLinksToBeKilled = ReadSettingFromDataTable(table, "SegueEditor.SetNewLinksToBeKilled", False)
                    .SetNewLinksToBeKilledAfterDays = ReadNumericSettingFromDataTable(table, "SegueEditor.SetNewLinksToBeKilledAfterDays", 30)
                    .AllowInsertVoiceLinksBetweenLockedItems = ReadSettingFromDataTable(table, "SegueEditor.AllowInsertVoiceLinksBetweenLockedItems", False)
                End With
                With Me.AiVoiceLink
                    .StationName = ReadSettingFromDataTable(table, "AiVoiceLink.StationName", "")
                    .StationTagLine = ReadSettingFromDataTable(table, "AiVoiceLink.StationTagLine", "")
                    .DuckedVolumedB = ReadNumericSettingFromDataTable(table, "AiVoiceLink.DuckeddB", -10)
                    .PreBroadcastRenderTime = ReadSettingFromDataTable(table, "AiVoiceLink.PreBroadcastRenderTime", TimeSpan.FromMinutes(5))
                    .MaxPreviousItemOverlayDuration = ReadSettingFromDataTable(table, "AiVoiceLink.MaxPreviousItemOverlayDuration", TimeSpan.FromSeconds(30))
                    .IntroEndOffset = ReadSettingFromDataTable(table, "AiVoiceLink.IntroEndOffset", TimeSpan.FromSeconds(0.5))
                    .VoiceSource = ReadSettingFromDataTable(table, "AiVoiceLink.VoiceSource", StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Disabled)
                    .AzureSubscriptionKey = ReadSettingFromDataTable(table, "AiVoiceLink.AzureSubscriptionKey", "")
                    .AzureRegion = ReadSettingFromDataTable(table, "AiVoiceLink.AzureRegion", "westeurope")
                    .AzureVoiceReference = ReadSettingFromDataTable(table, "AiVoiceLink.AzureVoiceReference", "en-GB-RyanNeural")
                    .AzureVoiceStyle = ReadSettingFromDataTable(table, "AiVoiceLink.AzureVoiceStyle", "cheerful")
                    .GoogleVoiceReference = ReadSettingFromDataTable(table, "AiVoiceLink.GoogleVoiceReference", "")
                    .LocalVoiceReference = ReadSettingFromDataTable(table, "AiVoiceLink.LocalVoiceReference", "")
                    .ElevenLabsApiKey = ReadSettingFromDataTable(table, "AiVoiceLink.ElevenLabsApiKey", "")
                    .ElevenLabsVoiceReference = ReadSettingFromDataTable(table, "AiVoiceLink.ElevenLabsVoiceReference", "")
                    .ElevenLabsVoiceModelReference = ReadSettingFromDataTable(table, "AiVoiceLink.ElevenLabsVoiceModelReference", "")
                    .ElevenLabsVoiceSettings = ReadSettingFromDataTable(table, "AiVoiceLink.ElevenLabsVoiceSettings", "")
                    .VoiceRate = ReadNumericSettingFromDataTable(table, "AiVoiceLink.VoiceRate", 5)
                    .GptSource = ReadSettingFromDataTable(table, "AiVoiceLink.GptSource", StationSettings.AiVoiceLinkSettingsClass.GptSourceEnum.Disabled)
                    .DefaultStyleKeywords = ReadSettingFromDataTable(table, "AiVoiceLink.DefaultStyleKeywords", "")
                    .RequestGptTranslation = ReadSettingFromDataTable(table, "AiVoiceLink.RequestGptTranslation", False)
                    .GptTranslationLanguage = ReadSettingFromDataTable(table, "AiVoiceLink.GptTranslationLanguage", "")
                    .AzureOpenAiEndpoint = ReadSettingFromDataTable(table, "AiVoiceLink.AzureOpenAiEndpoint", "")
                    .AzureOpenAiApiKey = ReadSettingFromDataTable(table, "AiVoiceLink.AzureOpenAiApiKey", "")
                    .AzureOpenAiDeploymentName = ReadSettingFromDataTable(table, "AiVoiceLink.AzureOpenAiDeploymentName", "")
                    .OpenAiApiKey = ReadSettingFromDataTable(table, "AiVoiceLink.OpenAiApiKey", "")
                    .OpenAiModel = ReadSettingFromDataTable(table, "AiVoiceLink.OpenAiModel", "gpt-4o")
                    .GptTemperature = ReadNumericSettingFromDataTable(table, "AiVoiceLink.GptTemperature", 0.1)
                    .GptMaxTokens = ReadNumericSettingFromDataTable(table, "AiVoiceLink.GptMaxTokens", 300)
                    .GptLongResponseMaxTokens = ReadNumericSettingFromDataTable(table, "AiVoiceLink.GptLongResponseMaxTokens", 2000)
                    .UseFuturiAudioAI = ReadSettingFromDataTable(table, "AiVoiceLink.UseFuturiAudioAI", False)
                    .FuturiAudioAIApiKey = ReadSettingFromDataTable(table, "AiVoiceLink.FuturiAudioAIApiKey", "")
                    .FuturiAudioAIStationId = ReadSettingFromDataTable(table, "AiVoiceLink.FuturiAudioAIStationId", "")
                End With
                With Me.LogImport
                    .Priority = ReadSettingFromDataTable(table, "LogImport.Priority", StationSettings.LogImportPriorityEnum.ImportThenSchedule)
                    .EnableSimulcastLogImport = ReadSettingFromDataTable(table, "LogImport.EnableSimulcastLogImport", False)
                    .EnableCustomSimulcastFileLocationsPerClock = ReadSettingFromDataTable(table, "LogImport.EnableCustomSimulcastFileLocationsPerClock", False)
                End With
                With Me.AutoHooks
                    With .Defaults
                        .StartMediaId = ReadNumericSettingFromDataTable(table, "AutoHooks.StartMediaId", 0)
                        .SeparatorMediaId = ReadNumericSettingFromDataTable(table, "AutoHooks.SeparatorMediaId", 0)
                        .EndMediaId = ReadNumericSettingFromDataTable(table, "AutoHooks.EndMediaId", 0)
                        .AlternateMediaId = ReadNumericSettingFromDataTable(table, "AutoHooks.AlternateMediaId", 0)
                        .NumberItems = ReadNumericSettingFromDataTable(table, "AutoHooks.NumberItems", 3)
                        .NumberHours = ReadNumericSettingFromDataTable(table, "AutoHooks.NumberHours", 1)
                        .SelectionMode = ReadSettingFromDataTable(table, "AutoHooks.SelectionMode", AutoHookParams.SelectionModeEnum.Next)
                        .StopAtNextHook = ReadSettingFromDataTable(table, "AutoHooks.StopAtNextHook", True)
                    End With
                    .IncludeSongs = ReadSettingFromDataTable(table, "AutoHooks.IncludeSongs", True)
                    .IncludeLinks = ReadSettingFromDataTable(table, "AutoHooks.IncludeLinks", False)
                    .IncludeAdverts = ReadSettingFromDataTable(table, "AutoHooks.IncludeAdverts", False)
                    .IncludeMediaItems = ReadSettingFromDataTable(table, "AutoHooks.IncludeMediaItems", False)
                    .IncludeNews = ReadSettingFromDataTable(table, "AutoHooks.IncludeNews", False)
                End With
                With Me.InternetServices
                    .LocationLatitude = ReadNumericSettingFromDataTable(table, "InternetServices.LocationLatitude", 53.718212)
                    .LocationLongitude = ReadNumericSettingFromDataTable(table, "InternetServices.LocationLongitude", -0.428109)
                End With
                With Me.Weather
                    .Provider = ReadSettingFromDataTable(table, "Weather.Provider", -1)
                    .UkMetOfficeSettings = ReadJsonSettingFromDataTable(table, "Weather.UkMetOfficeSettings", .UkMetOfficeSettings)
                    .OpenWeatherMapSettings = ReadJsonSettingFromDataTable(table, "Weather.OpenWeatherMapSettings", .OpenWeatherMapSettings)
                    .AusBOMSettings = ReadJsonSettingFromDataTable(table, "Weather.AusBOMSettings", .AusBOMSettings)
                    .IoMGovWeatherSettings = ReadJsonSettingFromDataTable(table, "Weather.IoMGovWeatherSettings", .IoMGovWeatherSettings)
                    .CanadaMSCSettings = ReadJsonSettingFromDataTable(table, "Weather.CanadaMSCWeatherSettings", .CanadaMSCSettings)
                    .YRNoSettings = ReadJsonSettingFromDataTable(table, "Weather.YRNoWeatherSettings", .YRNoSettings)
                    .GenericSettings = ReadJsonSettingFromDataTable(table, "Weather.GenericSettings", .GenericSettings)
                End With
                With Me.Traffic
                    .Provider = ReadSettingFromDataTable(table, "Traffic.Provider", StationSettings.TrafficProviderEnum.Disabled)
                    .InrixUkSettings = ReadJsonSettingFromDataTable(table, "Traffic.InrixUkSettings", .InrixUkSettings)
                    .NationalHighwaysSettings = ReadJsonSettingFromDataTable(table, "Traffic.NationalHighwaysSettings", .NationalHighwaysSettings)
                    .TrafficWalesSettings = ReadJsonSettingFromDataTable(table, "Traffic.TrafficWalesSettings", .TrafficWalesSettings)
                    .TrafficGenericSettings = ReadJsonSettingFromDataTable(table, "Traffic.TrafficGenericSettings", .TrafficGenericSettings)
                    .HereTrafficSettings = ReadJsonSettingFromDataTable(table, "Traffic.HERETrafficSettings", .HereTrafficSettings)
                    .BRARIVONorwaySettings = ReadJsonSettingFromDataTable(table, "Traffic.BRARIVONoTrafficSettings", .BRARIVONorwaySettings)
                End With
                With Me.SmartInfo
                    .CustomTab1.Caption = ReadSettingFromDataTable(table, "SmartInfo.CustomTab1.Caption", "Custom")
                    .CustomTab1.Provider = ReadSettingFromDataTable(table, "SmartInfo.CustomTab1.Provider", .CustomTab1.Provider)
                    .CustomTab1.RssSettings = ReadJsonSettingFromDataTable(table, "SmartInfo.CustomTab1.RssSettings", .CustomTab1.RssSettings)
                End With
                With Me.Library
                    .ItemHistoryDisplayDays = ReadNumericSettingFromDataTable(table, "Library.ItemHistoryDisplayDays", 28)
                    .UseRecentPlayWarningThreshold = ReadSettingFromDataTable(table, "Library.UseRecentPlayWarningThreshold", False)
                    .RecentPlayWarningThreshold = ReadSettingFromDataTable(table, "Library.RecentPlayWarningThreshold", TimeSpan.FromHours(2))
                End With
                For Each details In _MyriadItemTypeDetails
                    ReadMyriadItemTypeDetailsFromDatatable(table, details)
                Next
                ReadLogsLocationFromDatatable(table, MainLogs)
                ReadLogsLocationFromDatatable(table, AdvertLogs)
            Catch ex As Exception
                ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToReadStationSettingsForStationIdFromDatabaseText, settingsStationId), ex, silentMode)
                Return False
            End Try
        End If

        Return ReadConnections(connection, settingsStationId, silentMode)
    End Function

    ''' <summary>
    ''' The station's connections (encoders, display units, remote databases) from
    ''' [StationConnections], each made by the connections factory from its stored settings.
    ''' </summary>
    Private Function ReadConnections(connection As SqlConnection, settingsStationId As Integer, silentMode As Boolean) As Boolean
        Dim list As New ObservableCollection(Of SettingsBase)
        Try
            Using command As New SqlCommand("SELECT [ConnectionType],[ConnectionNumber],[ComputerAddress],[ComputerPort],[Description],[IsEnabled],[Settings] FROM [StationConnections] WHERE [StationId]=@StationId ORDER BY [ConnectionType],[ConnectionNumber]", connection)
                command.Parameters.Add("@StationId", SqlDbType.Int).Value = settingsStationId
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim item = Factory.GetNewConnectionSettings(SafeItem(Of Integer)(reader, "ConnectionType", 0), SafeItem(reader, "Settings", ""))
                        If item Is Nothing Then Continue While
                        item.ConnectionNumber = SafeItem(Of Integer)(reader, "ConnectionNumber", 0)
                        item.ComputerAddress = SafeItem(reader, "ComputerAddress", "")
                        item.ComputerPort = SafeItem(Of Integer)(reader, "ComputerPort", 0)
                        item.Description = SafeItem(reader, "Description", "")
                        item.IsEnabled = SafeItem(Of Boolean)(reader, "IsEnabled", False)
                        list.Add(item)
                    End While
                End Using
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToReadStationSettingsForStationIdFromDatabaseText, settingsStationId), ex, silentMode)
            Return False
        End Try
        Me.Connections = list
        Return True
    End Function

#End Region

#Region "Writing"

    ''' <summary>
    ''' Stores one value for the station. A value equal to its default removes the row, so the
    ''' table holds only what differs and a reader falls back to the same default.
    ''' </summary>
    Private Function WriteSettingValueToStation(connection As SqlConnection, itemName As String, value As String, isDefault As Boolean, silentMode As Boolean) As Boolean
        If connection Is Nothing OrElse String.IsNullOrEmpty(itemName) Then Return False
        Try
            If isDefault Then
                Using command As New SqlCommand("DELETE FROM [StationSettings] WHERE [StationId]=@StationId AND [Item]=@Item", connection)
                    command.Parameters.Add("@StationId", SqlDbType.Int).Value = SettingsStationId
                    command.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                    command.ExecuteNonQuery()
                End Using
                Return True
            End If
            Using command As New SqlCommand("UPDATE [StationSettings] SET [Value]=@Value WHERE [StationId]=@StationId AND [Item]=@Item", connection)
                command.Parameters.Add("@StationId", SqlDbType.Int).Value = SettingsStationId
                command.Parameters.Add("@Item", SqlDbType.NVarChar).Value = itemName
                command.Parameters.Add("@Value", SqlDbType.NVarChar).Value = If(value, CObj(DBNull.Value))
                If command.ExecuteNonQuery() = 0 Then
                    command.CommandText = "INSERT INTO [StationSettings] ([StationId],[Item],[Value]) VALUES (@StationId,@Item,@Value)"
                    command.ExecuteNonQuery()
                End If
            End Using
            Return True
        Catch ex As Exception
            ReportError("writing the station setting '" & itemName & "'", ex, silentMode)
            Return False
        End Try
    End Function

    Public Function WriteBooleanSettingToStation(connection As SqlConnection, itemName As String, value As Boolean, defaultValue As Boolean, silentMode As Boolean) As Boolean
        Return WriteSettingValueToStation(connection, itemName, value.ToString, value = defaultValue, silentMode)
    End Function

    Public Function WriteStringSettingToStation(connection As SqlConnection, itemName As String, value As String, defaultValue As String, silentMode As Boolean) As Boolean
        Return WriteSettingValueToStation(connection, itemName, value, String.Equals(If(value, ""), If(defaultValue, "")), silentMode)
    End Function

    ''' <summary>
    ''' Numbers are stored in the invariant culture, as ReadNumericSettingFromDataTable reads them.
    ''' </summary>
    Public Function WriteNumericSettingToStation(connection As SqlConnection, itemName As String, value As Double, defaultValue As Double, silentMode As Boolean) As Boolean
        Return WriteSettingValueToStation(connection, itemName, value.ToString(CultureInfo.InvariantCulture), value = defaultValue, silentMode)
    End Function

    Public Function WriteTimeSpanSettingToStation(connection As SqlConnection, itemName As String, value As TimeSpan, defaultValue As TimeSpan, silentMode As Boolean) As Boolean
        Return WriteSettingValueToStation(connection, itemName, value.ToString(), value = defaultValue, silentMode)
    End Function

    ''' <summary>
    ''' Enums are stored by member name (a number given as a number), which the readers parse back.
    ''' </summary>
    Public Function WriteEnumSettingToStation(connection As SqlConnection, itemName As String, value As Object, defaultValue As Object, silentMode As Boolean) As Boolean
        Return WriteSettingValueToStation(connection, itemName, value?.ToString, Object.Equals(value, defaultValue) OrElse (value IsNot Nothing AndAlso defaultValue IsNot Nothing AndAlso CLng(value) = CLng(defaultValue)), silentMode)
    End Function

    Public Sub WriteLogsLocationToStation(connection As SqlConnection, location As LogFilesLocation, silentMode As Boolean)
        If location Is Nothing Then Return
        WriteStringSettingToStation(connection, location.Name, JsonConvert.SerializeObject(location), "", silentMode)
    End Sub

    Public Sub SetLastSettingsWrittenDate()
        Item("LastSettingsWrittenUtc", Nothing) = DateTime.UtcNow.ToString("o")
    End Sub

#End Region

    ''' <summary>
    ''' The advert break limits and research settings of scheduling (their fields stand with the
    ''' rest of the class).
    ''' </summary>
    Partial Public Class SchedulingSettings

        Public Property LimitMaxAdvertsInBreak As Boolean
            Get
                Return _LimitMaxAdvertsInBreak
            End Get
            Set(value As Boolean)
                If Not _LimitMaxAdvertsInBreak.Equals(value) Then
                    _LimitMaxAdvertsInBreak = value
                    NotifyPropertyChanged(NameOf(LimitMaxAdvertsInBreak))
                End If
            End Set
        End Property

        Public Property MaxAdvertsInBreak As Integer
            Get
                Return _MaxAdvertsInBreak
            End Get
            Set(value As Integer)
                If Not _MaxAdvertsInBreak.Equals(value) Then
                    _MaxAdvertsInBreak = value
                    NotifyPropertyChanged(NameOf(MaxAdvertsInBreak))
                End If
            End Set
        End Property

        Public Property LimitMaxAdvertBreakDuration As Boolean
            Get
                Return _LimitMaxAdvertBreakDuration
            End Get
            Set(value As Boolean)
                If Not _LimitMaxAdvertBreakDuration.Equals(value) Then
                    _LimitMaxAdvertBreakDuration = value
                    NotifyPropertyChanged(NameOf(LimitMaxAdvertBreakDuration))
                End If
            End Set
        End Property

        Public Property MaxAdvertBreakDuration As TimeSpan
            Get
                Return _MaxAdvertBreakDuration
            End Get
            Set(value As TimeSpan)
                If Not _MaxAdvertBreakDuration.Equals(value) Then
                    _MaxAdvertBreakDuration = value
                    NotifyPropertyChanged(NameOf(MaxAdvertBreakDuration))
                End If
            End Set
        End Property

        Public Property AdvertsForceFullSchedule As Boolean
            Get
                Return _AdvertsForceFullSchedule
            End Get
            Set(value As Boolean)
                If Not _AdvertsForceFullSchedule.Equals(value) Then
                    _AdvertsForceFullSchedule = value
                    NotifyPropertyChanged(NameOf(AdvertsForceFullSchedule))
                End If
            End Set
        End Property

        Public Property AdvertsDiagnosticMode As Boolean
            Get
                Return _AdvertsDiagnosticMode
            End Get
            Set(value As Boolean)
                If Not _AdvertsDiagnosticMode.Equals(value) Then
                    _AdvertsDiagnosticMode = value
                    NotifyPropertyChanged(NameOf(AdvertsDiagnosticMode))
                End If
            End Set
        End Property

        Public Property ImportSplitBreakDurationFromLogFiles As Boolean
            Get
                Return _ImportSplitBreakDurationFromLogFiles
            End Get
            Set(value As Boolean)
                If Not _ImportSplitBreakDurationFromLogFiles.Equals(value) Then
                    _ImportSplitBreakDurationFromLogFiles = value
                    NotifyPropertyChanged(NameOf(ImportSplitBreakDurationFromLogFiles))
                End If
            End Set
        End Property

        Public Property EstimatedAdvertBreakDuration As TimeSpan
            Get
                Return _EstimatedAdvertBreakDuration
            End Get
            Set(value As TimeSpan)
                If Not _EstimatedAdvertBreakDuration.Equals(value) Then
                    _EstimatedAdvertBreakDuration = value
                    NotifyPropertyChanged(NameOf(EstimatedAdvertBreakDuration))
                End If
            End Set
        End Property

        Public Property ResearchShowBRVotes As Boolean
            Get
                Return _ResearchShowBRVotes
            End Get
            Set(value As Boolean)
                If Not _ResearchShowBRVotes.Equals(value) Then
                    _ResearchShowBRVotes = value
                    NotifyPropertyChanged(NameOf(ResearchShowBRVotes))
                End If
            End Set
        End Property

    End Class

#Region "Numeric settings"

    ''' <summary>
    ''' A number stored for the station by name. With RetainLowestValue (RetainHighestValue) a
    ''' new value only replaces a higher (lower) one already stored.
    ''' </summary>
    Public Property NumericSetting(name As String, flags As UpdateSettingFlags) As Double
        Get
            Return ReadNumericSettingFromDataTable(_SettingsTable, name, 0)
        End Get
        Set(value As Double)
            Dim current = ReadNumericSettingFromDataTable(_SettingsTable, name, Double.NaN)
            If Not Double.IsNaN(current) Then
                If (flags And UpdateSettingFlags.RetainLowestValue) <> 0 AndAlso current < value Then Return
                If (flags And UpdateSettingFlags.RetainHighestValue) <> 0 AndAlso current > value Then Return
            End If
            Item(name, Nothing) = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property

#End Region

End Class

<Flags>
Public Enum UpdateSettingFlags
    None = 0
    RetainLowestValue = 1
    RetainHighestValue = 2
End Enum
