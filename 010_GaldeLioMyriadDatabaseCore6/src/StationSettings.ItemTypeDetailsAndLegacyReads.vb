' Loads and saves each item type's light and dark display colours, auto-trim flag and now-playing
' send flags in the station settings, and imports the older settings table into the current
' settings groups. The reader and writer build every key from the item type's enum name, such as
' "MyriadItemType.Weather.Color", so both must keep the same suffixes. Both keep the light colours
' equal to the dark ones whenever custom light colours are off. The legacy import fills one
' in-memory DataTable, reads each group with a per-key default, and runs the legacy item-type
' reader for every entry in the item type list.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Media
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Public Class StationSettings
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Reads one item type's settings from a table already loaded by the caller. Each colour is
    ''' parsed separately, so a bad value resets only that colour to its default and leaves the
    ''' others as read.
    ''' </summary>
    Private Sub ReadMyriadItemTypeDetailsFromDatatable(settingsDatatable As DataTable, myriadItemDetails As MyriadItemTypeDetailsClass)
        ' A missing table or item leaves every property of the item unchanged.
        If settingsDatatable Is Nothing OrElse myriadItemDetails Is Nothing Then Exit Sub

        With myriadItemDetails
            ' Every key for this item type shares this prefix, and
            ' WriteMyriadItemTypeDetailsToStation builds the same one, so the two must change
            ' together.
            Dim ItemNameString As String = "MyriadItemType." & .ItemType.EnumName
            Dim ExError As Exception

            ' Any exception while reading the flag falls back to True, which means the light
            ' colours are then read from their own keys.
            Try
                .CustomLightColors = ReadBooleanSettingFromDataTable(settingsDatatable, ItemNameString & ".CustomLightColors", True)
            Catch ExError
                .CustomLightColors = True
            End Try

            ' The light colours are read only when custom light colours are on. Otherwise they are
            ' overwritten from the dark colours further down, so reading them would have no
            ' effect.
            If .CustomLightColors Then
                Try
                    ' The stored text must be in a form ColorConverter accepts, such as
                    ' "#FF112233". An empty or unparseable value throws, and the catch puts the
                    ' default back.
                    .BackColorLight = ColorConverter.ConvertFromString(ReadStringSettingFromDataTable(settingsDatatable, ItemNameString & ".Color", .DefaultBackColorLight.ToString))
                Catch ExError
                    .BackColorLight = .DefaultBackColorLight
                End Try

                Try
                    .TextColorLight = ColorConverter.ConvertFromString(ReadStringSettingFromDataTable(settingsDatatable, ItemNameString & ".TextColor", .DefaultTextColorLight.ToString))
                Catch ExError
                    .TextColorLight = .DefaultTextColorLight
                End Try
            End If

            ' The dark colours are read whatever the flag is, because they are the source for the
            ' light colours when custom light colours are off.
            Try
                .BackColorDark = ColorConverter.ConvertFromString(ReadStringSettingFromDataTable(settingsDatatable, ItemNameString & ".BackColorDark", .DefaultBackColorDark.ToString))
            Catch ExError
                .BackColorDark = .DefaultBackColorDark
            End Try

            Try
                .TextColorDark = ColorConverter.ConvertFromString(ReadStringSettingFromDataTable(settingsDatatable, ItemNameString & ".TextColorDark", .DefaultTextColorDark.ToString))
            Catch ExError
                .TextColorDark = .DefaultTextColorDark
            End Try

            ' This runs after the dark colours are read and before the mirroring below. If the
            ' light colours differ from their defaults but the dark ones are still at theirs, the
            ' dark theme takes the light colours. When CustomLightColors is False the light
            ' colours are not read in this method, so the test is skipped.
            If .CustomLightColors AndAlso (Not .BackColorLight.Equals(.DefaultBackColorLight) Or Not .TextColorLight.Equals(.DefaultTextColorLight)) Then
                ' Both dark colours must still be at their defaults. If only the dark text colour
                ' was changed, for example, neither dark colour is replaced.
                If .BackColorDark.Equals(.DefaultBackColorDark) AndAlso .TextColorDark.Equals(.DefaultTextColorDark) Then
                    .BackColorDark = .BackColorLight
                    .TextColorDark = .TextColorLight
                End If
            End If

            ' With custom light colours off, the light theme shows exactly the dark theme's
            ' colours. Later code can compare or write the two sets without checking the flag.
            If Not .CustomLightColors Then
                .BackColorLight = .BackColorDark
                .TextColorLight = .TextColorDark
            End If

            ' Only types that can be auto-trimmed store this flag. For other types AutoTrimmable
            ' keeps whatever value it already had.
            If .IsAutoTrimCapable Then
                ' The default is True for the Weather type and False for every other type. The
                ' writer uses the same rule, so the two sides agree on which value counts as the
                ' default.
                Dim DefaultValue As Boolean = (.ItemType = MyriadItemTypes.Weather)
                .AutoTrimmable = ReadBooleanSettingFromDataTable(settingsDatatable, ItemNameString & ".AutoTrimmable", DefaultValue)
            End If

            ' The two send flags are read only for types that can be sent, each falling back to
            ' that type's own default.
            If .CanSendToOcp Then
                .OcpSendIfCurrent = ReadBooleanSettingFromDataTable(settingsDatatable, ItemNameString & ".OcpSendIfCurrent", .OcpSendIfCurrentDefault)
                .OcpSendIfNext = ReadBooleanSettingFromDataTable(settingsDatatable, ItemNameString & ".OcpSendIfNext", .OcpSendIfNextDefault)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes this Myriad Item Type Detail to the connected station settings.
    ''' </summary>
    Friend Sub WriteMyriadItemTypeDetailsToStation(connection As SqlConnection, item As MyriadItemTypeDetailsClass, silentMode As Boolean)
        ' Nothing is written when either argument is missing.
        If connection Is Nothing OrElse item Is Nothing Then Exit Sub

        With item
            ' This must match the prefix used by ReadMyriadItemTypeDetailsFromDatatable, or saved
            ' values would not be found when they are read back.
            Dim ItemNameString As String = "MyriadItemType." & .ItemType.EnumName

            ' The flag is written first, together with True as its default, the same default the
            ' reader uses.
            WriteBooleanSettingToStation(connection, ItemNameString & ".CustomLightColors", .CustomLightColors, True, silentMode)

            ' This changes the item itself as well as what is stored. After the call, its light
            ' colours equal its dark colours whenever the flag is off.
            If Not .CustomLightColors Then
                .BackColorLight = .BackColorDark
                .TextColorLight = .TextColorDark
            End If

            ' Colours are stored as Color.ToString text, which ColorConverter.ConvertFromString in
            ' the reader parses back. The ".Color" and ".TextColor" keys hold the light colours in
            ' this format.
            WriteStringSettingToStation(connection, ItemNameString & ".Color", .BackColorLight.ToString, .DefaultBackColorLight.ToString, silentMode)
            WriteStringSettingToStation(connection, ItemNameString & ".TextColor", .TextColorLight.ToString, .DefaultTextColorLight.ToString, silentMode)
            WriteStringSettingToStation(connection, ItemNameString & ".BackColorDark", .BackColorDark.ToString, .DefaultBackColorDark.ToString, silentMode)
            WriteStringSettingToStation(connection, ItemNameString & ".TextColorDark", .TextColorDark.ToString, .DefaultTextColorDark.ToString, silentMode)

            ' These conditions mirror the reader's, so each flag is written only for types whose
            ' reader would load it.
            If .IsAutoTrimCapable Then
                Dim DefaultValue As Boolean = (.ItemType = MyriadItemTypes.Weather)
                WriteBooleanSettingToStation(connection, ItemNameString & ".AutoTrimmable", .AutoTrimmable, DefaultValue, silentMode)
            End If

            If .CanSendToOcp Then
                WriteBooleanSettingToStation(connection, ItemNameString & ".OcpSendIfCurrent", .OcpSendIfCurrent, .OcpSendIfCurrentDefault, silentMode)
                WriteBooleanSettingToStation(connection, ItemNameString & ".OcpSendIfNext", .OcpSendIfNext, .OcpSendIfNextDefault, silentMode)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Imports the older settings table into the current settings groups. It returns True only when
    ''' every group was read without an exception, and False when there is no connection, too few
    ''' rows, or a database or other error.
    ''' </summary>
    Private Function ReadLegacySettingsFromSettingsTable(cn As SqlConnection, silentMode As Boolean) As Boolean
        If cn Is Nothing Then Return False

        Try
            ' The whole table is loaded at once, and each setting is then looked up by key in
            ' memory, not queried one by one.
            Using SettingsCommand As New SqlCommand("SELECT * From SettingsV5", cn)
                Using SettingsDataAdapter As New SqlDataAdapter(SettingsCommand)
                    ' AddWithKey brings the table's primary key into the DataTable along with its
                    ' columns.
                    SettingsDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey

                    Dim SettingsDatatable As New DataTable
                    SettingsDataAdapter.Fill(SettingsDatatable)

                    ' A table with fewer than 10 rows, for example 9, is treated as not worth
                    ' importing. The method returns False before any setting is changed.
                    If SettingsDatatable.Rows.Count < 10 Then Return False

                    ' Each ReadSettingFromDataTable call returns the given default when its key is
                    ' absent, so a partial legacy table still fills every property.
                    With _Qae
                        .SweeperPosition = ReadSettingFromDataTable(Of SweeperPositionEnum)(SettingsDatatable, "QAE.SweeperPosition", SweeperPositionEnum.IntroStart)
                        .JumpToNowBeforeStarting = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "QAE.JumpToNowBeforeStarting", False)
                        .AutoRestartDelayDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "QAE.AutoRestartDelayDuration", TimeSpan.FromSeconds(10))
                        .MaxNumberCuedActiveItems = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "QAE.MaxNumberCuedActiveItems", 2)
                        .MaxNumberFullyCuedActiveMediaItems = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "QAE.MaxNumberFullyCuedActiveMediaItems", 1)
                        .PreCueDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "QAE.PreCueDuration", TimeSpan.FromSeconds(30))
                        .PreCueIsDelayed = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "QAE.PreCueIsDelayed", True)
                        .MinimumCalculationDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "QAE.MinimumCalculationDuration", TimeSpan.FromSeconds(15))
                        .GoFadeDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "QAE.GoFadeDuration", TimeSpan.FromSeconds(4))
                        .FadeAudioOnLogGo = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "QAE.FadeAudioOnLogGo", True)
                        .FadeAudioOnPlayerPlay = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "QAE.FadeAudioOnPlayerPlay", True)
                        .PlayerFadeDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "QAE.FadeAudioOnPlayerPlayDuration", TimeSpan.FromSeconds(4))
                        .WriteAdvertReconciliation = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "QAE.WriteAdvertReconciliation", True)
                    End With

                    With _AutoTrim
                        .MaxTrimLastItemDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "AutoTrim.MaxTrimLastItemDuration", TimeSpan.FromSeconds(90))
                        .MaxTrimLastItemIsEnabled = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "AutoTrim.MaxTrimLastItemIsEnabled", False)
                        .MaxTrimEachItemDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "AutoTrim.MaxTrimEachItemDuration", TimeSpan.FromSeconds(10))
                        .AudioNormalFadeDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "AutoTrim.AudioNormalFadeDuration", TimeSpan.FromSeconds(4))
                        ' This value is always set to True and is not read from the table.
                        .ForceFadeLastItemBeforeHourEnd = True
                        ' The auto-trim rules default to AutoAndForceFade when the key is absent.
                        .AutoTrimRules = ReadSettingFromDataTable(Of AutoTrimRulesEnum)(SettingsDatatable, "AutoTrim.AutoTrimRules", AutoTrimRulesEnum.AutoAndForceFade)
                        .AllowFadeItemsPreVoiceLinks = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "AutoTrim.AllowFadeItemsPreVoiceLinks", True)
                        ' The older table holds a single setting for both cases, so the non-song
                        ' value copies the general one.
                        .AllowFadeNonSongItemsPreVoiceLinks = .AllowFadeItemsPreVoiceLinks
                        .AutoFillMode = ReadSettingFromDataTable(Of AutoFillModeEnum)(SettingsDatatable, "AutoTrim.AutoFillMode", AutoFillModeEnum.UseAssignmentGrid)
                    End With

                    With _Split
                        ' This call passes no type argument, so the type comes from the string
                        ' default.
                        .ComputerAddress = ReadSettingFromDataTable(SettingsDatatable, "Split.ComputerAddress", "localhost")
                        .ComputerPort = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "Split.ComputerPort", 6969)
                        .SendDumpOnGo = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "Split.SendDumpOnGo", True)
                        .WaitUntilComplete = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "Split.WaitUntilComplete", True)
                        .NumberHoursToQuery = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "Split.NumberHoursToQuery", 2)
                        .FlagDiscrepancyDuration = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "Split.FlagDiscrepancyDuration", TimeSpan.FromSeconds(0.5))
                    End With

                    _Library.ItemHistoryDisplayDays = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "Library.ItemHistoryDisplayDays", 28)

                    _LogEditing.NewItemsStopAtEnd = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "LogEditing.NewItemsStopAtEnd", False)

                    With _LogDisplay
                        .DisplayTimingFromLog = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "LogDisplay.DisplayTimingFromLog", False)
                        .PreferMediaItemTitles = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "LogDisplay.PreferMediaItemTitles", False)
                        .DisplayReferenceTimes = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "LogDisplay.DisplayReferenceTimes", False)
                        .UseColorsFromMediaItems = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "LogDisplay.UseColorsFromMediaItems", False)
                        .AdvertsSymbol = ReadSettingFromDataTable(Of Common6.CurrencyEnum)(SettingsDatatable, "LogDisplay.AdvertsSymbol", Common6.CurrencyEnum.None)
                    End With

                    ' Each entry in the item type list is filled from the older key layout, not by
                    ' ReadMyriadItemTypeDetailsFromDatatable.
                    For Each Item As MyriadItemTypeDetailsClass In _MyriadItemTypeDetails
                        ReadMyriadItemTypeDetailsFromLegacyDatatable(SettingsDatatable, Item)
                    Next

                    With _Scheduling
                        .RemoveLogEntriesIsEnabled = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "Scheduling.RemoveLogEntriesIsEnabled", True)
                        .RemoveLogEntriesAfterDays = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "Scheduling.RemoveLogEntriesAfterDays", 90)
                        .ReportLogUnderrunningThreshold = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "Scheduling.ReportLogUnderrunningThreshold", TimeSpan.FromMinutes(60))
                        .ItemSepWarningThreshold = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "Scheduling.ItemSepWarningThreshold", TimeSpan.FromHours(2))
                        .ItemSepYestTomWarningThreshold = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "Scheduling.ItemSepYestTomWarningThreshold", TimeSpan.FromHours(2))
                        .ArtistSepWarningThreshold = ReadSettingFromDataTable(Of TimeSpan)(SettingsDatatable, "Scheduling.ArtistSepWarningThreshold", TimeSpan.FromHours(1.5))
                    End With

                    With _NowPlaying
                        .SendNextItemsCount = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "OCP.SendNextItemsCount", 1)
                        .NumberHoursToCheck = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "OCP.NumberHoursToCheck", 2)
                        .AllowManualUpdate = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "OCP.AllowManualUpdate", False)
                    End With

                    With _SegueEditor
                        .NormaliseNewLinks = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "SegueEditor.NormaliseNewLinks", True)
                        .AutoDetectVoiceLinkExtro = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "SegueEditor.AutoDetectVoiceLinkExtro", True)
                        .SetNewLinksToBeKilled = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "SegueEditor.SetNewLinksToBeKilled", False)
                        .SetNewLinksToBeKilledAfterDays = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "SegueEditor.SetNewLinksToBeKilledAfterDays", 30)
                    End With

                    ' If the older table gives no path, each log set falls back to a relative
                    ' default folder, so both always end up with a file path.
                    ReadLogsLocationFromLegacyDatatable(SettingsDatatable, MainLogs)
                    If Not MainLogs.HasFilePath Then MainLogs.FirstFilePath = "Logs\Main"
                    ReadLogsLocationFromLegacyDatatable(SettingsDatatable, AdvertLogs)
                    If Not AdvertLogs.HasFilePath Then AdvertLogs.FirstFilePath = "Logs\Adverts"

                    ' The media ids and counts belong to the nested Defaults object, while the
                    ' include flags below are set on the outer hook settings.
                    With _AutoHooks
                        With .Defaults
                            ' A missing media id falls back to 0.
                            .StartMediaId = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "AutoHooks.StartMediaId", 0)
                            .SeparatorMediaId = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "AutoHooks.SeparatorMediaId", 0)
                            .EndMediaId = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "AutoHooks.EndMediaId", 0)
                            .AlternateMediaId = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "AutoHooks.AlternateMediaId", 0)
                            .NumberItems = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "AutoHooks.NumberItems", 3)
                            .NumberHours = ReadSettingFromDataTable(Of Integer)(SettingsDatatable, "AutoHooks.NumberHours", 1)
                            .SelectionMode = ReadSettingFromDataTable(Of AutoHookParams.SelectionModeEnum)(SettingsDatatable, "AutoHooks.SelectionMode", AutoHookParams.SelectionModeEnum.Next)
                            .StopAtNextHook = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "AutoHooks.StopAtNextHook", True)
                        End With

                        .IncludeSongs = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "AutoHooks.IncludeSongs", True)
                        .IncludeLinks = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "AutoHooks.IncludeLinks", False)
                        .IncludeAdverts = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "AutoHooks.IncludeAdverts", False)
                        .IncludeMediaItems = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "AutoHooks.IncludeMediaItems", False)
                        .IncludeNews = ReadSettingFromDataTable(Of Boolean)(SettingsDatatable, "AutoHooks.IncludeNews", False)
                    End With

                    ' Location coordinates are read as Decimal, with fixed fallback values.
                    With _InternetServices
                        .LocationLatitude = ReadSettingFromDataTable(Of Decimal)(SettingsDatatable, "InternetServices.LocationLatitude", 53.718212D)
                        .LocationLongitude = ReadSettingFromDataTable(Of Decimal)(SettingsDatatable, "InternetServices.LocationLongitude", -0.428109D)
                    End With

                    ' Traffic provider details were stored as JSON text. An absent key passes an
                    ' empty string to the deserialiser.
                    With _Traffic
                        .Provider = ReadSettingFromDataTable(Of TrafficProviderEnum)(SettingsDatatable, "Traffic.Provider", TrafficProviderEnum.Disabled)

                        Dim OldInrixSettings As TrafficSettings.InrixSettingsClass = Nothing
                        ' Each provider block is parsed in its own Try, so bad JSON for one
                        ' provider leaves that provider's current settings in place and does not
                        ' stop the others. A Nothing result also leaves the current object as it
                        ' is.
                        Try
                            OldInrixSettings = JsonConvert.DeserializeObject(Of TrafficSettings.InrixSettingsClass)(ReadSettingFromDataTable(SettingsDatatable, "Traffic.InrixUkSettings", ""))
                            If OldInrixSettings IsNot Nothing Then
                                .InrixUkSettings = OldInrixSettings
                            End If
                        Catch ExError As Exception
                        End Try

                        Try
                            Dim OldHighwaysEnglandSettings As TrafficSettings.HighwaysEnglandSettingsClass = JsonConvert.DeserializeObject(Of TrafficSettings.HighwaysEnglandSettingsClass)(ReadSettingFromDataTable(SettingsDatatable, "Traffic.HighwaysEnglandSettings", ""))
                            If OldHighwaysEnglandSettings IsNot Nothing Then
                                ' For this provider only the incident radius is carried over into
                                ' the newer settings object. The old object is not assigned as a
                                ' whole.
                                .NationalHighwaysSettings.IncidentRadiusKm = OldHighwaysEnglandSettings.IncidentRadiusKm
                            End If
                        Catch ExError As Exception
                        End Try

                        Try
                            Dim OldTrafficWalesSettings As TrafficSettings.TrafficWalesSettingsClass = JsonConvert.DeserializeObject(Of TrafficSettings.TrafficWalesSettingsClass)(ReadSettingFromDataTable(SettingsDatatable, "Traffic.TrafficWalesSettings", ""))
                            If OldTrafficWalesSettings IsNot Nothing Then
                                .TrafficWalesSettings = OldTrafficWalesSettings
                            End If
                        Catch ExError As Exception
                        End Try

                        Try
                            Dim OldTrafficGenericSettings As TrafficSettings.TrafficGenericSettingsClass = JsonConvert.DeserializeObject(Of TrafficSettings.TrafficGenericSettingsClass)(ReadSettingFromDataTable(SettingsDatatable, "Traffic.TrafficGenericSettings", ""))
                            If OldTrafficGenericSettings IsNot Nothing Then
                                .TrafficGenericSettings = OldTrafficGenericSettings
                            End If
                        Catch ExError As Exception
                        End Try
                    End With
                End Using
            End Using

            ' This point is reached only when the table had enough rows and no exception escaped.
            ' Exceptions caught inside the traffic blocks do not prevent it.
            Return True

        Catch ExError As SqlException
            ' Database errors and all other errors are reported with different message texts. In
            ' both cases silentMode is passed through and the method returns False.
            ReportError(DatabaseResources.ReadingLegacyDatabaseSettingsFromConnectionSqlexceptionText, ExError, silentMode)

            Return False

        Catch ExError As Exception
            ReportError(DatabaseResources.ReadingLegacyDatabaseSettingsFromConnectionExceptionText, ExError, silentMode)

            Return False

        End Try
    End Function

    ''' <summary>
    ''' Reads one item type from the older key layout, which had a single colour pair and no light
    ''' or dark distinction.
    ''' </summary>
    Private Sub ReadMyriadItemTypeDetailsFromLegacyDatatable(settingsDatatable As DataTable, myriadItemDetails As MyriadItemTypeDetailsClass)
        If settingsDatatable Is Nothing OrElse myriadItemDetails Is Nothing Then Exit Sub

        With myriadItemDetails
            Dim ItemNameString As String = "MyriadItemType." & .ItemType.EnumName

            ' Imported types always start with custom light colours off, so the light theme
            ' mirrors these colours.
            .CustomLightColors = False

            Try
                ' In the older layout ".Color" and ".TextColor" are read into the dark colours
                ' with dark defaults. ReadMyriadItemTypeDetailsFromDatatable reads the same keys
                ' into the light colours.
                .BackColorDark = ColorConverter.ConvertFromString(ReadSettingFromDataTable(settingsDatatable, ItemNameString & ".Color", .DefaultBackColorDark.ToString))
            Catch ExError As Exception
                .BackColorDark = .DefaultBackColorDark
            End Try

            Try
                .TextColorDark = ColorConverter.ConvertFromString(ReadSettingFromDataTable(settingsDatatable, ItemNameString & ".TextColor", .DefaultTextColorDark.ToString))
            Catch ExError As Exception
                .TextColorDark = .DefaultTextColorDark
            End Try

            ' The light colours are copied from the dark ones, which matches what the current
            ' reader and writer do when CustomLightColors is False.
            .BackColorLight = .BackColorDark
            .TextColorLight = .TextColorDark

            ' As in the current reader, this flag is read only for auto-trim-capable types, with
            ' True as the default only for Weather.
            If .IsAutoTrimCapable Then
                Dim DefaultValue As Boolean = (.ItemType = MyriadItemTypes.Weather)
                .AutoTrimmable = ReadSettingFromDataTable(Of Boolean)(settingsDatatable, ItemNameString & ".AutoTrimmable", DefaultValue)
            End If

            ' The two send flags are read only for types that can be sent, each falling back to
            ' that type's own default.
            If .CanSendToOcp Then
                .OcpSendIfCurrent = ReadSettingFromDataTable(Of Boolean)(settingsDatatable, ItemNameString & ".OcpSendIfCurrent", .OcpSendIfCurrentDefault)
                .OcpSendIfNext = ReadSettingFromDataTable(Of Boolean)(settingsDatatable, ItemNameString & ".OcpSendIfNext", .OcpSendIfNextDefault)
            End If
        End With
    End Sub
End Class
