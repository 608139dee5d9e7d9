' Holds one media database's settings in memory and reads or writes single values in its
' SettingsV5 name/value table. The Setting indexer is the direct path: each get or set opens its
' own connection and runs one query, and the timestamp helpers are built on it. LoadSettings
' instead reads the whole table once and copies values, with defaults, into the nested category
' objects that the front-end properties expose. The database-taking constructor attaches the
' database before loading, since both paths need its connection. Category objects raise
' PropertyChanged for binding, and SendDatabaseSettingsMetricsAsync reports their current values
' as metrics events.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Text.RegularExpressions
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports Newtonsoft.Json
''' <summary>
''' Only DataMember members take part in DataContract serialisation. The timestamp getters query the
''' database on every read rather than caching a value.
''' </summary>
<DataContract()>
Public Class DatabaseSettings
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Upper bound that LoadSettings applies to the stored last media id, so a loaded MaxMediaId
    ''' has at most 8 digits.
    ''' </summary>
    Public Shared ReadOnly Property MaximumPossibleMediaId As Integer = 99999999
    ''' <summary>
    ''' Same value as MaximumPossibleMediaId, typed as Double.
    ''' </summary>
    Public Shared ReadOnly Property MaximumPossibleMediaIdAsDouble As Double = 99999999

#Region "Command Properties"
    '''<summary>
    ''' Gets when the Database Reference Settings summary was last updated, cloud only.
    '''</summary>
    Public ReadOnly Property LastSettingsSummarisedUtc As DateTime
        Get
            ' Reads the raw text through the Setting indexer. That indexer yields an empty string
            ' when there is no database, no connection string or no row, so all of those end as
            ' Nothing below.
            Dim dtStr As String = Setting("LastSettingsSummarisedUtc")
            ' Nothing for a DateTime is its default value, DateTime.MinValue, so "never set"
            ' reaches callers as MinValue rather than as null.
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            ' TryParse without style flags turns a round-trip string ending in Z or an offset into
            ' local time (Kind Local), hence the ToUniversalTime below. A bare time with no zone
            ' comes back Unspecified and is taken as already UTC.
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastSettingsSummarisedDate()
        ' Stored in round-trip "o" format so the getter can parse it back to the same UTC instant.
        ' The write goes through the Setting setter, which updates the row or inserts it.
        Setting("LastSettingsSummarisedUtc") = DateTime.UtcNow.ToString("o")
    End Sub


    '''<summary>
    ''' Gets when the Station Reference Settings summary was last updated
    '''</summary>
    Public ReadOnly Property LastStationSettingsSummarisedUtc As DateTime
        Get
            ' Same parsing rules as LastSettingsSummarisedUtc, applied to the station summary key.
            Dim dtStr As String = Setting("LastStationSettingsSummarisedUtc")
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastStationSettingsSummarisedDate()
        Setting("LastStationSettingsSummarisedUtc") = DateTime.UtcNow.ToString("o")
    End Sub


#End Region

    ' wrap the settings exterior class with the config interface
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The setters call this only when a value actually changes. Each nested category object has
    ''' its own event, so a change inside Media is not reported through this one.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Identifies this database. A new value is created and stored when the database has none.
    ''' </summary>
    <DataMember()>
    Public Property Guid As Guid
        Get
            Return _Guid
        End Get
        Set(value As Guid)
            ' Guid is a value type, so Equals compares the ids themselves and reassigning the same
            ' id raises no event. LoadSettings sets this either from the table or from a newly
            ' created id.
            If Not _Guid.Equals(value) Then
                _Guid = value
                NotifyPropertyChanged("Guid")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Metrics tracker bound to this instance; SendDatabaseSettingsMetricsAsync and
    ''' SetLastSettingsWrittenDate send their events through it.
    ''' </summary>
    Private ReadOnly _Metrics As New Common6.Metrics.ObjectWatcher(Me)
    Private _Guid As Guid
    ''' <summary>
    ''' Each category object is created here, so the front-end properties return a usable object
    ''' even when no database is loaded. LoadSettings fills these instances in place rather than
    ''' replacing them.
    ''' </summary>
    Private _Remote As New RemoteSettings
    Private _News As New NewsSettings
    Private _Scheduling As New SchedulingSettings
    Private _Security As New SecuritySettings
    Private _Commands As New CommandsSettings
    Private _PlayerVolumes As New PlayerVolumesSettings
    Private _Media As New MediaWallSettings
    Private Const METOFFICE_DEFAULTSITEID As Integer = 509
    Private _InternetServices As New InternetServicesSettings
    Private _SmartInfo As New SmartInfoSettings

    ''' <summary>
    ''' Get or set a setting of any type as a String (with an optional specified default value when the setting is not defined)
    ''' </summary>
    ''' <returns>
    ''' A String containing the value of the named setting in the database. If the setting is not
    ''' defined, the default value is returned (an empty string when no default value is given).
    ''' </returns>
    ''' <remarks>Setting a value equal to the default value removes the setting from the database,
    ''' so the database only stores non-default values.
    ''' </remarks>
    Default Public Property Setting(ByVal settingName As String, Optional ByVal defaultValue As String = Nothing) As String
        Get
            ' Without a database there is nothing to query. This returns an empty string, not
            ' defaultValue.
            If _MyriadDatabase Is Nothing Then Return ""

            ' Normalised so that every later path can return it; with no default given, a missing
            ' setting reads as an empty string.
            If defaultValue Is Nothing Then defaultValue = ""

            ' Null-conditional chain: a missing FileLocations or SqlConnectionSettings gives
            ' Nothing, which counts as blank and again returns an empty string rather than the
            ' default.
            Dim connstring As String = _MyriadDatabase?.FileLocations?.SqlConnectionSettings?.ConnectionString
            If String.IsNullOrWhiteSpace(connstring) Then Return ""

            Try
                ' Each read takes a fresh connection from the database object and disposes it at
                ' the end. Reading many settings this way costs one connection and one query
                ' apiece, which LoadSettings avoids by reading the whole table.
                Using dbConn As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                    Dim selectSQL As String
                    Dim dbValue As Object

                    ' The setting name travels as an NVarChar parameter, so its characters are
                    ' sent as data rather than as part of the SQL text.
                    selectSQL = "SELECT [Value] FROM [SettingsV5] WHERE [Item]=@settingName"

                    Using selectCommand As New SqlCommand(selectSQL, dbConn)
                        selectCommand.Parameters.Add("@settingName", SqlDbType.NVarChar).Value = settingName

                        Try
                            ' ExecuteScalar returns the first column of the first row, or Nothing
                            ' when no row matches. DBNull means a row exists but its Value is
                            ' NULL; both cases give the default.
                            dbValue = selectCommand.ExecuteScalar
                            If dbValue Is Nothing OrElse IsDBNull(dbValue) Then
                                Return defaultValue
                            End If
                            Dim dbStr As String
                            ' Any value that is not a String falls back to the default instead of
                            ' being converted.
                            dbStr = TryCast(dbValue, String)
                            If dbStr Is Nothing Then
                                Return defaultValue
                            End If
                            Return dbStr
                        Catch ex As Exception
                            ' Query failures surface to the caller only as the default value, so a
                            ' read error and an absent setting look the same from outside.
                            Return defaultValue
                        Finally
                            ' Runs before the Using disposes the connection, and both happen even
                            ' when a Return inside the Try has already been reached.
                            dbConn.Close()
                        End Try
                    End Using
                End Using
            Catch ex As Exception
                Return defaultValue
            End Try
        End Get
        Set(value As String)
            ' With no database attached, writes are dropped without any report.
            If _MyriadDatabase Is Nothing Then Exit Property

            If value Is Nothing Then value = ""
            If defaultValue Is Nothing Then defaultValue = ""

            Try
                ' Opens its own connection as the getter does. The UPDATE, the INSERT and the
                ' DELETE all share this one connection.
                Using dbConn As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                    Dim strSQL As String
                    Dim recordCount As Integer

                    ' The comparison is ordinal and case-sensitive: with default "True", assigning
                    ' "true" stores a row while "True" deletes it. Without a default, assigning an
                    ' empty string or Nothing deletes the row, so only non-empty values are ever
                    ' stored.
                    If value.Equals(defaultValue) Then
                        ' If the value being set is the same as the default value, just get
                        ' rid of it so the database only stores non-default values   
                        strSQL = "DELETE FROM [SettingsV5] WHERE [Item]=@settingName"
                        Using sqlCmd = New SqlCommand(strSQL, dbConn)
                            sqlCmd.Parameters.Add("@settingName", SqlDbType.NVarChar).Value = settingName
                            Try
                                ' Deleting a name that has no row affects nothing and is not an
                                ' error. Other failures of the delete are ignored here.
                                sqlCmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        End Using
                    Else
                        ' Update first; the returned row count tells whether the name already had
                        ' a row.
                        strSQL = "UPDATE [SettingsV5] SET [Value]=@value WHERE [Item]=@settingName"
                        Using sqlCmd = New SqlCommand(strSQL, dbConn)
                            sqlCmd.Parameters.Add("@value", SqlDbType.NVarChar).Value = value
                            sqlCmd.Parameters.Add("@settingName", SqlDbType.NVarChar).Value = settingName
                            recordCount = sqlCmd.ExecuteNonQuery()
                            ' Example: the first write of a new setting updates 0 rows, so this
                            ' insert creates it. A second write updates 1 row and skips the
                            ' insert.
                            If recordCount = 0 Then ' No record was updated, so create it
                                Using sqlInsertCmd = New SqlCommand("INSERT INTO [SettingsV5] ([Item],[Value]) VALUES (@settingName,@value)", dbConn)
                                    sqlInsertCmd.Parameters.Add("@value", SqlDbType.NVarChar).Value = value
                                    sqlInsertCmd.Parameters.Add("@settingName", SqlDbType.NVarChar).Value = settingName
                                    Try
                                        sqlInsertCmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        ' Insert failures are passed to AppendException2. An error
                                        ' from the UPDATE above escapes to the outer Catch, which
                                        ' discards it.
                                        AppendException2(ex)
                                    End Try
                                End Using
                            End If
                        End Using
                    End If
                    dbConn.Close()
                End Using
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Adjusts only the in-memory category objects for a cloud-hosted database. Nothing here calls
    ''' the Setting indexer, so the changes are not written to SettingsV5 by this method.
    ''' </summary>
    Public Sub EnforceCloudSettingRequirements(forceDefaults As Boolean)
        ' some settings require enforcement, including commands and media
        Commands.ExternalCommandsEnabled = False

        With Me.Media
            ' Default items
            .PermanentlyProcessMediaDuringImport = False

            ' Set the audio format based on the Azure storage type
            If AzureMethods.AzureStorage.IsConnected AndAlso AzureMethods.AzureStorage.CurrentSettings IsNot Nothing Then
                ' Only the Standard storage type forces a format; any other type, or no storage
                ' connection, leaves PrimaryAudioFormat as loaded. This checks the storage
                ' connection, whereas LoadSettings checks IsDatabaseInAzure.
                Select Case AzureMethods.AzureStorage.CurrentSettings.StorageType
                    Case AzureMethods.AzureStorage.AzureSettings.StorageTypeEnum.Standard
                        ' Assigns a new AudioFormat object rather than changing
                        ' LegacySerialisation on the current one, so anything holding the previous
                        ' instance keeps the old format.
                        .PrimaryAudioFormat = New AudioFormat(AudioFormat.FormatTypeEnum.OPUS, AudioFormat.SamplerateEnum.SR48000, AudioFormat.ChannelsEnum.Stereo, AudioFormat.BitRateEnum.Standard)
                End Select
            End If


            ' Has to be false on cloud
            .PeakFilesEnabled = False
            .PeakFilesCreateWhileRecording = False
            .PeakFilesCreateOnImport = False
            ' Without forceDefaults the stored recycling choices are left alone. With it,
            ' recycling is turned on with a seven-day purge and deletion of expired media,
            ' overriding whatever was loaded.
            If forceDefaults Then
                .RecycleDeletedMedia = True
                .UseDeleteRecycledItemsAfterDays = True
                .DeleteRecycledItemsAfterDays = 7
                .AutomaticallyDeleteExpiredMedia = True
            End If
        End With

    End Sub


#Region "Direct Direct Setting Access"

    ' ACCESS SETTINGS DIRECTLY IN THE DATABASE WITHOUT LOADING INTO THE INTERFACE

    Public Function LoadSettings(connection As SqlConnection) As Boolean
        ' Loads all the settings from the specified database connection
        ' Assumes the connection is already open

        If connection Is Nothing Then Return False

        Try
            ' SELECT * pulls every row of the name/value table in one round trip. Each key below
            ' is then looked up in this DataTable rather than through the Setting indexer.
            Using loadSettingsSqlCommand = New SqlCommand("SELECT * From SettingsV5", connection)
                Using adapter As New SqlDataAdapter(loadSettingsSqlCommand)
                    ' AddWithKey brings any primary key of SettingsV5 into the DataTable schema,
                    ' making keyed lookups on the filled table possible.
                    adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim dtSettings As New DataTable
                    ' Fill opens the connection if it is closed and returns it to its earlier
                    ' state afterwards, so a connection the caller opened stays open.
                    adapter.Fill(dtSettings)

                    ' Get or create the guid for this database
                    Dim dbGuid As Guid = ReadSettingFromDataTable(Of Guid)(dtSettings, "Guid", Guid.Empty)
                    ' A table with no Guid row, or one holding Guid.Empty, gets a fresh id that is
                    ' written back at once through the Setting indexer. Because that call passes
                    ' an empty default, a non-empty id is stored rather than deleted. The indexer
                    ' uses its own connection, not this one.
                    If dbGuid = Guid.Empty Then
                        Me.Guid = Guid.NewGuid
                        Me.Setting("Guid", "") = _Guid.ToString
                    Else
                        ' An existing id is kept; the Guid setter raises PropertyChanged only if
                        ' it differs from the id already held.
                        Me.Guid = dbGuid
                    End If

                    With _Media
                        ' The stored last media id (default 999999) is capped at
                        ' MaximumPossibleMediaId. A stored 123456789 loads as 99999999, while
                        ' 500000 loads unchanged.
                        .MaxMediaId = CInt(Math.Min(MaximumPossibleMediaId, ReadNumericSettingFromDataTable(dtSettings, "Media.LastMediaId", 999999)))
                        .EnablePerStationAttributes = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.EnablePerStationAttributes", False)
                        .EnablePerStationAdvertLines = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.EnablePerStationAdvertLines", False)
                        .SortAttributesAlphabetically = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.SortAttributesAlphabetically", False)
                        .AlwaysShowExternalReferenceOptions = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.AlwaysShowExternalReferenceOptions", False)
                        .ExternalReferencesMustBeUnique = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.ExternalReferencesMustBeUnique", False)
                        .ImportSetExtRefToFileTitle = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.ImportSetExtRefToFileTitle", False)
                        ' Enum-typed reads. These defaults match the MediaWallSettings field
                        ' initialisers, so a database with no row and a freshly constructed object
                        ' agree.
                        .DatabasePlayoutMode = ReadSettingFromDataTable(Of DatabasePlayoutModeEnum)(dtSettings, "Media.DatabasePlayoutMode", DatabasePlayoutModeEnum.MyriadPlayout)
                        .ExternalLinkedFilesLocation = ReadSettingFromDataTable(Of ExternalLinkedFilesLocationEnum)(dtSettings, "Media.ExternalLinkedFilesLocation", ExternalLinkedFilesLocationEnum.LocalDatabaseMediaFolder)
                        .EnhanceAlbumTitleVisibility = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.EnhanceAlbumTitleVisibility", False)
                        .NewItemsAutoSetExtRef = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.NewItemsAutoSetExtRef", False)
                        .NewVoiceLinksPromptForExtRef = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.NewVoiceLinksPromptForExtRef", False)
                        .ImportSplitFilenameTitleFirst = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.ImportSplitFilenameTitleFirst", True)

                        ' The legacy percent key (default 20) is converted to decibels and rounded
                        ' to one decimal place. That figure is only the default for the dB key on
                        ' the next line, so a stored dB row wins and the percent row matters only
                        ' when no dB row exists.
                        Dim defaultAutoExtroThresholdPercent As Double = Math.Round(MultimediaApi.ConvertPercentageToDecibels(ReadNumericSettingFromDataTable(dtSettings, "Media.AutoExtroThresholdPercent", 20)), 1)
                        .AutoExtroThresholddB = CSng(Math.Round(ReadNumericSettingFromDataTable(dtSettings, "Media.AutoExtroThresholddB", defaultAutoExtroThresholdPercent), 1))

                        ' Both auto-extro flags default to on when no row exists.
                        .AlwaysAutoExtroOnImport = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.AlwaysAutoExtroOnImport", True)
                        .AutoExtroRecordings = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.AutoExtroRecordings", True)
                        For i = 1 To .CopyrightCustomCaptions.Count
                            Dim newCopyrightCustomCaption As String
                            newCopyrightCustomCaption = ReadSettingFromDataTable(dtSettings, "Media.CopyrightCustomCaptions." & i.ToInvariantString, .CopyrightCustomCaptions(i - 1))
                            ' Because Custom 4 has been renamed
                            If i = 4 AndAlso String.Equals(newCopyrightCustomCaption, "Custom 4") Then newCopyrightCustomCaption = "Nationality"
                            .CopyrightCustomCaptions(i - 1) = newCopyrightCustomCaption
                        Next
                        .ExportFilenameDefaultFormat = ReadSettingFromDataTable(dtSettings, "Media.ExportFilenameDefaultFormat", .DEF_EXPORTFILENAMEFORMAT)
                        .UseExportTransportFileFormat = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.UseExportTransportFileFormat", False)
                        Dim trExFileAudioFormat As String = ReadSettingFromDataTable(dtSettings, "Media.ExportTransportFileAudioFormat", "")
                        ' A non-empty string test: only a stored value replaces the format
                        ' object's serialisation. An empty or missing row keeps the AudioFormat
                        ' created by the property initialiser.
                        If trExFileAudioFormat > "" Then .ExportTransportFileAudioFormat.LegacySerialisation = trExFileAudioFormat
                        .ExportCueSheetInformation = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.ExportCueSheetInformation", True)
                        .ExportCueSheetFileFormat = ReadSettingFromDataTable(Of CueSheetFormatEnum)(dtSettings, "Media.ExportCueSheetFileFormat", CueSheetFormatEnum.CSV)
                        ' The key here is "Media.PermanentlyProcessDuringImport", which differs
                        ' from the property name. The value is overridden again after loading when
                        ' playout mode is External.
                        .PermanentlyProcessMediaDuringImport = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.PermanentlyProcessDuringImport", False)
                        .ImportAudioAutoTop = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.ImportAudioAutoTop", True)
                        ' Numeric read with a -46 dB default, assigned to a Double property.
                        .ImportAudioAutoTopThresholddB = ReadNumericSettingFromDataTable(dtSettings, "Media.ImportAudioAutoTopThresholddB", -46)
                        .SetNewItemsToAllowedToSchedule = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.SetNewItemsToAllowedToSchedule", True)
                        ' The three peak-file options default to on when no row exists, although
                        ' the PeakFilesEnabled field itself starts False on a fresh object.
                        .PeakFilesEnabled = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.PeakFilesEnabled", True)
                        .PeakFilesCreateOnImport = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.PeakFilesCreateOnImport", True)
                        .PeakFilesCreateWhileRecording = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.PeakFilesCreateWhileRecording", True)
                        .WriteMetadataOnMassChange = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.WriteMetadataOnMassChange", True)
                        ' If reading the stored size throws, the Catch leaves the initialiser
                        ' value of 64 by 64 in place instead of ending the whole load through the
                        ' outer handler. The medium size below follows the same rule with 256 by
                        ' 256.
                        Try
                            .SmallImageThumbnailSize = ReadSettingFromDataTable(Of Size)(dtSettings, "Media.SmallImageThumbnailSize", New Size(64, 64))
                        Catch ex As Exception
                        End Try
                        Try
                            .MediumImageThumbnailSize = ReadSettingFromDataTable(Of Size)(dtSettings, "Media.MediumImageThumbnailSize", New Size(256, 256))
                        Catch ex As Exception
                        End Try
                        .DefaultImageFileExtension = ReadSettingFromDataTable(dtSettings, "Media.DefaultImageFileExtension", "jpg")
                        .RecycleDeletedMedia = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.RecycleDeletedMedia", True)
                        .UseDeleteRecycledItemsAfterDays = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.UseDeleteRecycledItemsAfterDays", True)
                        ' Recycling defaults: recycle on, purge enabled, 30 days, and expired
                        ' media kept. EnforceCloudSettingRequirements can override these later.
                        .DeleteRecycledItemsAfterDays = ReadSettingFromDataTable(Of Integer)(dtSettings, "Media.DeleteRecycledItemsAfterDays", 30)
                        .AutomaticallyDeleteExpiredMedia = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.AutomaticallyDeleteExpiredMedia", False)

                        'Set the default audio formats
                        Dim primaryAudioFormat = New AudioFormat(AudioFormat.FormatTypeEnum.OPUS_WEB, AudioFormat.SamplerateEnum.SR44100, AudioFormat.ChannelsEnum.Stereo)
                        ' Three sources, applied in order. First the built-in OPUS_WEB 44.1 kHz
                        ' stereo format. Next, for an Azure-hosted database, the storage type
                        ' decides (Standard switches to OPUS 48 kHz, Premium keeps the built-in
                        ' format); otherwise the legacy "Media.NewAudioFormat" row decides.
                        ' Finally, any "Media.PrimaryAudioFormat" row overrides the result.
                        If Me.MyriadDatabase.IsDatabaseInAzure AndAlso AzureMethods.AzureStorage.CurrentSettings IsNot Nothing Then
                            Select Case AzureMethods.AzureStorage.CurrentSettings.StorageType
                                Case AzureMethods.AzureStorage.AzureSettings.StorageTypeEnum.Premium

                                Case AzureMethods.AzureStorage.AzureSettings.StorageTypeEnum.Standard
                                    primaryAudioFormat = New AudioFormat(AudioFormat.FormatTypeEnum.OPUS, AudioFormat.SamplerateEnum.SR48000, AudioFormat.ChannelsEnum.Stereo, AudioFormat.BitRateEnum.Standard)

                            End Select
                        Else
                            primaryAudioFormat.LegacySerialisation = ReadSettingFromDataTable(dtSettings, "Media.NewAudioFormat", primaryAudioFormat.LegacySerialisation)
                        End If
                        ' Writes through LegacySerialisation into the existing PrimaryAudioFormat
                        ' object instead of assigning a new one. That is why the property-changed
                        ' notice on the next line is raised by hand.
                        .PrimaryAudioFormat.LegacySerialisation = ReadSettingFromDataTable(dtSettings, "Media.PrimaryAudioFormat", primaryAudioFormat.LegacySerialisation)
                        .NotifyPropertyChanged("PrimaryAudioFormatIsOpus")

                        ' Azure forces preview files off. Outside Azure, an OPUS primary uses the
                        ' stored choice (default on). Any other primary format, OPUS_WEB included,
                        ' always uses the preview format, matching the rule in
                        ' OnDeserializedMethod.
                        If Me.MyriadDatabase.IsDatabaseInAzure = True Then
                            .UsePreviewAudioFormat = False
                        ElseIf .PrimaryAudioFormat.FormatType = AudioFormat.FormatTypeEnum.OPUS Then
                            .UsePreviewAudioFormat = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Media.UsePreviewAudioFormat", True)
                        Else
                            .UsePreviewAudioFormat = True
                        End If
                        ' The preview and remote high-quality formats start from their property
                        ' initialisers (OPUS 48 kHz stereo at low and at standard bit rate) and
                        ' are replaced only when a row exists.
                        .PreviewAudioFormat.LegacySerialisation = ReadSettingFromDataTable(dtSettings, "Media.PreviewAudioFormat", .PreviewAudioFormat.LegacySerialisation)
                        .RemoteHighQualityAudioFormat.LegacySerialisation = ReadSettingFromDataTable(dtSettings, "Media.RemoteHighQualityAudioFormat", .RemoteHighQualityAudioFormat.LegacySerialisation)
                        ' Both preview lead times default to 20 seconds.
                        .PreviewIntroLeadOut = ReadSettingFromDataTable(Of TimeSpan)(dtSettings, "Media.PreviewIntroLeadOut", TimeSpan.FromSeconds(20))

                        .PreviewExtroLeadIn = ReadSettingFromDataTable(Of TimeSpan)(dtSettings, "Media.PreviewExtroLeadIn", TimeSpan.FromSeconds(20))

                        ' Each key is "Media.SearchUrls." plus the enum's EnumName. The entry's
                        ' DefaultUrl is the fallback, so a missing row restores the built-in URL
                        ' rather than keeping an earlier value.
                        For Each searchurl In .SearchUrls
                            searchurl.Value.Url = ReadSettingFromDataTable(dtSettings, "Media.SearchUrls." & searchurl.Key.EnumName, searchurl.Value.DefaultUrl)
                        Next
                        ' These two flags live on the Media object but are stored under
                        ' "InternetServices." keys.
                        .IsPoolImportEnabled = ReadSettingFromDataTable(Of Boolean)(dtSettings, "InternetServices.IsPoolImportEnabled", False)
                        .IsIlmImportEnabled = ReadSettingFromDataTable(Of Boolean)(dtSettings, "InternetServices.IsIlmImportEnabled", False)
                    End With

                    With _Remote
                        .StoreReplicationInformation = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Remote.StoreReplicationInformation", False)
                        .ConnectToRemotePlayout = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Remote.ConnectToRemotePlayout", False)
                        ' A default of 1000 matches the RemoteSettings field initialiser.
                        .LimitSearchResultsCount = ReadSettingFromDataTable(Of Integer)(dtSettings, "Remote.LimitSearchResultsCount", 1000)
                    End With

                    With _News
                        ' The empty-string default gives a database without a news row an empty
                        ' name.
                        .NewsDatabaseName = ReadSettingFromDataTable(dtSettings, "News.DatabaseName", "")
                    End With

                    With _Scheduling
                        ' EnhancedMode is marked Obsolete but is still loaded, so its value stays
                        ' on the object.
                        .EnhancedMode = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Scheduling.EnhancedMode", False)
                    End With
                    With _Security
                        .LogRemoveLogItemInUserHistory = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Security.LogRemoveLogItemInUserHistory", False)
                    End With
                    With _Commands
                        ' Loaded from the table here; EnforceCloudSettingRequirements turns it off
                        ' again for cloud use.
                        .ExternalCommandsEnabled = ReadSettingFromDataTable(Of Boolean)(dtSettings, "Commands.ExternalCommandsEnabled", False)
                    End With


                    With _PlayerVolumes
                        ' The general volume is stored directly in dB (default 0). Assigning it
                        ' recomputes the cached percent in PlayerVolumesSettings.
                        .GeneralVolumedB = ReadNumericSettingFromDataTable(dtSettings, "PlayerVolumes.GeneraldB", 0)
                        ' Same percent-to-dB pattern as the auto-extro threshold. The percent row
                        ' (default 75) is converted, rounded to one place, and serves only as the
                        ' default for the "PlayerVolumes.DuckeddB" row.
                        Dim defaultDuckedVolumedB As Double = Math.Round(MultimediaApi.ConvertPercentageToDecibels(ReadNumericSettingFromDataTable(dtSettings, "PlayerVolumes.Ducked", 75)), 1)
                        .DuckedVolumedB = ReadNumericSettingFromDataTable(dtSettings, "PlayerVolumes.DuckeddB", defaultDuckedVolumedB)
                        ' The fade-fire level follows the same pattern, with a percent default of
                        ' 63.
                        Dim defaultFadeFiredB As Double = Math.Round(MultimediaApi.ConvertPercentageToDecibels(ReadNumericSettingFromDataTable(dtSettings, "PlayerVolumes.FadeFirePercent", 63)), 1)
                        .FadeFiredB = ReadNumericSettingFromDataTable(dtSettings, "PlayerVolumes.FadeFiredB", defaultFadeFiredB)

                    End With

                    With _InternetServices
                        For Each url In .Urls
                            ' The key uses the enum's ToString, for example
                            ' "InternetServices.Urls.WikipediaArtistSearch". Reading .Urls runs
                            ' EnsureUrls first, so all five entries exist before the loop starts.
                            url.Value.Url = ReadSettingFromDataTable(dtSettings, "InternetServices.Urls." & url.Key.ToString, url.Value.DefaultUrl)
                        Next
                    End With

                    With _SmartInfo
                        .AutoDownloadImages = ReadSettingFromDataTable(Of Boolean)(dtSettings, "SmartInfo.AutoDownloadImages", True)
                        .AutoUpdateDatabase = ReadSettingFromDataTable(Of Boolean)(dtSettings, "SmartInfo.AutoUpdateDatabase", True)
                        ' The setter rounds to two decimal places, so a stored 0.756 loads as
                        ' 0.76.
                        .SearchMinimumCertainty = CDbl(ReadNumericSettingFromDataTable(dtSettings, "SmartInfo.SearchMinimumCertainty", CDbl(0.7)))

                    End With

                End Using
            End Using

            ' Some settings need to be adjusted
            If Me.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.External Then
                ' Not allowed
                Me.Media.PermanentlyProcessMediaDuringImport = False
            End If
            ' True only when the whole table was read and applied. On a failure below, properties
            ' assigned before the error keep their new values, and the rest keep whatever they
            ' held before.
            Return True

        Catch ex As SqlException
            ' SqlException is caught first so database errors are reported with their own message.
            ' Both handlers pass False to ReportError and return False.
            ReportError(My.Resources.DatabaseResources.ReadingDatabaseSettingsFromConnectionSqlexceptionText, ex, False)
            Return False
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.ReadingDatabaseSettingsFromConnectionExceptionText, ex, False)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Leaves every setting at its field initialiser and MyriadDatabase as Nothing. In that state
    ''' the Setting indexer reads empty strings and ignores writes.
    ''' </summary>
    Public Sub New()
        ' For data serialisation
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor, then attaches the database before loading.
    ''' LoadSettings, and the Setting indexer it calls to store a new Guid, both depend on that
    ''' database.
    ''' </summary>
    Public Sub New(ByVal myriadDatabase As MyriadDatabase)
        Me.New
        ' for initialisation
        Me.MyriadDatabase = myriadDatabase

        If myriadDatabase Is Nothing Then Exit Sub

        Try
            ' A database without a connection string is attached but not loaded, so it keeps all
            ' defaults. The connection is disposed as soon as loading returns.
            If myriadDatabase.GetDatabaseConnectionString > "" Then
                Using connection As SqlConnection = myriadDatabase.GetNewDbConnection(False)
                    LoadSettings(connection)
                End Using
            End If
        Catch ex As Exception
            ' LoadSettings handles its own exceptions, so only failures outside it reach here,
            ' such as an error while creating the connection.
            ReportError("opening a connection to the database to load the database settings", ex, True)
        End Try

    End Sub

#Region "Sub Classes for each settings category"

    ''' <summary>
    ''' Remote-access options. Each setter raises PropertyChanged only when the value differs.
    ''' </summary>
    <DataContract()>
    Public Class RemoteSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        <DataMember()>
        Public Property StoreReplicationInformation As Boolean
            Get
                Return _StoreReplicationInformation
            End Get
            Set(value As Boolean)
                If Not _StoreReplicationInformation.Equals(value) Then
                    _StoreReplicationInformation = value
                    NotifyPropertyChanged("StoreReplicationInformation")
                End If
            End Set
        End Property
        <DataMember()>
        Public Property ConnectToRemotePlayout As Boolean
            Get
                Return _ConnectToRemotePlayout
            End Get
            Set(value As Boolean)
                If Not _ConnectToRemotePlayout.Equals(value) Then
                    _ConnectToRemotePlayout = value
                    NotifyPropertyChanged("ConnectToRemotePlayout")
                End If
            End Set
        End Property
        <DataMember()>
        Public Property LimitSearchResultsCount As Integer
            Get
                Return _LimitSearchResultsCount
            End Get
            Set(value As Integer)
                If Not _LimitSearchResultsCount.Equals(value) Then
                    _LimitSearchResultsCount = value
                    NotifyPropertyChanged("LimitSearchResultsCount")
                End If
            End Set
        End Property
        Private _StoreReplicationInformation As Boolean
        Private _ConnectToRemotePlayout As Boolean
        ''' <summary>
        ''' 1000 matches the default that LoadSettings uses for "Remote.LimitSearchResultsCount".
        ''' </summary>
        Private _LimitSearchResultsCount As Integer = 1000

    End Class

    ''' <summary>
    ''' Holds only the news database name. Its property carries no DataMember, so DataContract
    ''' serialisation does not include it.
    ''' </summary>
    <DataContract()>
    Public Class NewsSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Property NewsDatabaseName As String
            Get
                Return _NewsDatabaseName
            End Get
            Set(value As String)
                ' The Nothing check avoids calling Equals on a null field. As a result the first
                ' assignment, even of Nothing, raises the event.
                If _NewsDatabaseName Is Nothing OrElse Not _NewsDatabaseName.Equals(value) Then
                    _NewsDatabaseName = value
                    NotifyPropertyChanged("NewsDatabaseName")
                End If
            End Set
        End Property
        Private _NewsDatabaseName As String

    End Class

    <DataContract()>
    Public Class SchedulingSettings
        Implements INotifyPropertyChanged
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        <Obsolete("Non-Deck mode scheduled is no longer supported")>
        <DataMember()>
        Public Property EnhancedMode As Boolean
            Get
                Return _EnhancedMode
            End Get
            Set(value As Boolean)
                If Not _EnhancedMode.Equals(value) Then
                    _EnhancedMode = value
                    NotifyPropertyChanged("EnhancedMode")
                End If
            End Set
        End Property
        Private _EnhancedMode As Boolean

    End Class

    ''' <summary>
    ''' A plain holder without change notification. The constructor sets the flag to False, which is
    ''' also its field default, and the setter assigns without comparing.
    ''' </summary>
    <DataContract()>
    Public Class SecuritySettings
        Public Sub New()
            Me.LogRemoveLogItemInUserHistory = False
        End Sub


        <DataMember()>
        Public Property LogRemoveLogItemInUserHistory As Boolean
            Get
                Return Me._LogRemoveLogItemInUserHistory
            End Get
            Set(value As Boolean)
                Me._LogRemoveLogItemInUserHistory = value
            End Set
        End Property
        Private _LogRemoveLogItemInUserHistory As Boolean
    End Class
    ''' <summary>
    ''' Holds the external-command switch without change notification.
    ''' EnforceCloudSettingRequirements forces it off for cloud databases.
    ''' </summary>
    <DataContract()>
    Public Class CommandsSettings
        Public Sub New()
            ' If true, allows the running of executables. DEFAULT = False
            Me.ExternalCommandsEnabled = False
        End Sub

        <DataMember()>
        Public Property ExternalCommandsEnabled As Boolean
            Get
                Return Me._ExternalCommandsEnabled
            End Get
            Set(value As Boolean)
                Me._ExternalCommandsEnabled = value
            End Set
        End Property
        Private _ExternalCommandsEnabled As Boolean
    End Class
    ''' <summary>
    ''' Player volume levels, each stored in decibels with a cached whole-number percentage beside
    ''' it, plus fade timing helpers that work in percentages. This class raises no change
    ''' notifications.
    ''' </summary>
    <DataContract()>
    Public Class PlayerVolumesSettings


#Region "dBProperties"

        <DataMember()>
        Public Property GeneralVolumedB As Double
            Get
                Return _GeneralVolumedB
            End Get
            Set(value As Double)
                ' The percent cache is refreshed only when the dB value changes. It is rounded to
                ' a whole number and held as Single, while the dB value itself is not rounded
                ' here.
                If Not _GeneralVolumedB.Equals(value) Then
                    _GeneralVolumedB = value
                    _GeneralVolumePercent = CSng(Math.Round(GaldeLio.Multimedia6.MultimediaApi.ConvertDecibelsToPercentage(_GeneralVolumedB), 0))
                End If
            End Set
        End Property
        ''' <summary>
        ''' Returns the cached percent rather than converting on each call. Before any assignment it
        ''' is the field default of 100, set beside 0 dB.
        ''' </summary>
        Public Function GetGeneralVolumeAsPercent() As Single
            Return _GeneralVolumePercent
        End Function
        Private _GeneralVolumedB As Double = 0
        Private _GeneralVolumePercent As Single = 100

        <DataMember()>
        Public Property DuckedVolumedB As Double
            Get
                Return _DuckedVolumedB
            End Get
            Set(value As Double)
                If Not _DuckedVolumedB.Equals(value) Then
                    _DuckedVolumedB = value
                    _DuckedVolumePercent = CSng(Math.Round(GaldeLio.Multimedia6.MultimediaApi.ConvertDecibelsToPercentage(_DuckedVolumedB), 0))
                End If
            End Set
        End Property
        Public Function GetDuckedVolumeAsPercent() As Single
            Return _DuckedVolumePercent
        End Function
        ''' <summary>
        ''' The initial dB and percent are set as a pair, -2.5 dB with 75; 75 is also the percent
        ''' default LoadSettings uses for the ducked level.
        ''' </summary>
        Private _DuckedVolumedB As Double = -2.5
        Private _DuckedVolumePercent As Single = 75

        <DataMember()>
        Public Property FadeFiredB As Double
            Get
                Return _FadeFiredB
            End Get
            Set(value As Double)
                If Not _FadeFiredB.Equals(value) Then
                    _FadeFiredB = value
                    _FadeFirePercent = CSng(Math.Round(GaldeLio.Multimedia6.MultimediaApi.ConvertDecibelsToPercentage(_FadeFiredB), 0))
                End If
            End Set
        End Property

        Public Function GetFadeFireVolumeAsPercent() As Single
            Return _FadeFirePercent
        End Function
        ''' <summary>
        ''' -4 dB is paired with 63, the fade-fire percent default in LoadSettings.
        ''' </summary>
        Private _FadeFiredB As Double = -4
        Private _FadeFirePercent As Single = 63
#End Region

        ''' <summary>
        ''' Gives the part of a fade spent falling from startVolumePercent to the fire level,
        ''' assuming the level drops linearly in percent over fadeDuration. Example: a 10-second
        ''' fade from 100 to 63 gives 10 × 37 / 100 = 3.7 seconds. A fire level above the start
        ''' volume gives a negative offset.
        ''' </summary>
        Public Function GetFadePreOffset(fadeDuration As TimeSpan, startVolumePercent As Single, volumeFadeFirePercent As Single) As TimeSpan
            Return TimeSpan.FromSeconds(fadeDuration.TotalSeconds * ((startVolumePercent - volumeFadeFirePercent) / 100))
        End Function

        Public Function GetFadePreOffset(fadeDuration As TimeSpan) As TimeSpan
            ' Uses the cached general and fade-fire percentages, not the dB values.
            Return GetFadePreOffset(fadeDuration, Me._GeneralVolumePercent, Me._FadeFirePercent)
        End Function

        ''' <summary>
        ''' The rest of the fade after the fire point; with the example above, 10 - 3.7 = 6.3
        ''' seconds. The offset and this remainder add up exactly to fadeDuration.
        ''' </summary>
        Public Function GetFadePostDuration(fadeDuration As TimeSpan, startVolumePercent As Single, volumeFadeFirePercent As Single) As TimeSpan
            Return fadeDuration - GetFadePreOffset(fadeDuration, startVolumePercent, volumeFadeFirePercent)
        End Function
        Public Function GetFadePostDuration(fadeDuration As TimeSpan) As TimeSpan
            Return GetFadePostDuration(fadeDuration, Me._GeneralVolumePercent, Me._FadeFirePercent)
        End Function


    End Class


    ''' <summary>
    ''' A configurable URL with its built-in default and a list of alternative choices. LoadSettings
    ''' overwrites Url from the table and falls back to DefaultUrl.
    ''' </summary>
    Public Class InternetUrlSelectionClass
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public ReadOnly Property DefaultUrl As String
            Get
                Return Me._DefaultUrl
            End Get
        End Property
        Public Property Url As String
            Get
                Return Me._Url
            End Get
            Set(value As String)
                If Me._Url Is Nothing OrElse Not Me._Url.Equals(value) Then
                    Me._Url = value
                    Me.NotifyPropertyChanged("Url")
                End If
            End Set
        End Property
        Public ReadOnly Property OtherUrls As List(Of String)
            Get
                ' Created on first read, with the default URL as its only entry, when the
                ' parameterless constructor was used. The other constructors fill it directly.
                If Me._OtherUrls Is Nothing Then Me._OtherUrls = New List(Of String) From {Me._DefaultUrl}
                Return Me._OtherUrls
            End Get
        End Property



        ''' <summary>
        ''' Leaves DefaultUrl and Url as empty strings, and OtherUrls unset until first read.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(defaultUrl As String)
            Me._DefaultUrl = defaultUrl
            ' Goes through the Url setter, which raises PropertyChanged even during construction,
            ' before anything can have subscribed.
            Me.Url = defaultUrl
            Me._OtherUrls = New List(Of String) From {defaultUrl}
        End Sub

        Public Sub New(defaultUrl As String, newOtherUrls As String())
            Me._DefaultUrl = defaultUrl
            Me.Url = defaultUrl
            ' The given array becomes the list of alternatives as is. The default is included only
            ' if the caller lists it, as EnsureUrls does by passing it first.
            Me._OtherUrls = New List(Of String)(newOtherUrls)
        End Sub

        Private ReadOnly _DefaultUrl As String = ""
        Private _Url As String = ""
        Private _OtherUrls As List(Of String)
    End Class

    ''' <summary>
    ''' Media library options: id limits, import, audio formats, metering, images, export naming and
    ''' search URLs. Many properties raise PropertyChanged on change, but the auto-properties and
    ''' two peak-file setters do not. Several backing fields rather than properties carry
    ''' DataMember, and two serialised names differ from their property names.
    ''' </summary>
    <DataContract()>
    Public Class MediaWallSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Public here, unlike the other categories, which LoadSettings relies on to raise
        ''' PrimaryAudioFormatIsOpus after changing the format object in place.
        ''' </summary>
        Public Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' ISRCSearch is an alias with the same value as ISRC, so both names select the single ISRC
        ''' entry in SearchUrls. Values 3 and 4 are not used.
        ''' </summary>
        Public Enum SearchUrlsEnum
            Artist = 1
            Title = 2
            ISRC = 5
            ISRCSearch = ISRC
        End Enum

#Region "Generic media settings"
        ''' <summary>
        ''' The highest media id the database allows. Its digit count gives
        ''' MaximumMediaReferenceLength; for example, 999999 gives 6.
        ''' </summary>
        <DataMember()>
        Public Property MaxMediaId As Integer
            Get
                Return _MaxMediaId
            End Get
            Set(value As Integer)
                If Not _MaxMediaId.Equals(value) Then
                    _MaxMediaId = value
                    NotifyPropertyChanged("MaxMediaId")
                End If
            End Set
        End Property
        Private _MaxMediaId As Integer = 999999

        Public Property EnablePerStationAttributes As Boolean
            Get
                Return _EnablePerStationAttributes
            End Get
            Set(value As Boolean)
                If Not _EnablePerStationAttributes.Equals(value) Then
                    _EnablePerStationAttributes = value
                    NotifyPropertyChanged("EnablePerStationAttributes")
                End If
            End Set
        End Property
        ''' <summary>
        ''' DataMember sits on the backing field, so DataContract serialisation reads and writes the
        ''' field directly and skips the change notification. The same holds for
        ''' _ImportSplitFilenameTitleFirst and _UseExportTransportFileFormat.
        ''' </summary>
        <DataMember()>
        Private _EnablePerStationAttributes As Boolean
        <DataMember()>
        Public Property EnablePerStationAdvertLines As Boolean
            Get
                Return _EnablePerStationAdvertLines
            End Get
            Set(value As Boolean)
                If Not _EnablePerStationAdvertLines.Equals(value) Then
                    _EnablePerStationAdvertLines = value
                    NotifyPropertyChanged("EnablePerStationAdvertLines")
                End If
            End Set
        End Property
        Private _EnablePerStationAdvertLines As Boolean

        <DataMember()>
        Public Property SortAttributesAlphabetically As Boolean
            Get
                Return _SortAttributesAlphabetically
            End Get
            Set(value As Boolean)
                If Not _SortAttributesAlphabetically.Equals(value) Then
                    _SortAttributesAlphabetically = value
                    NotifyPropertyChanged("SortAttributesAlphabetically")
                End If
            End Set
        End Property
        Private _SortAttributesAlphabetically As Boolean

        <DataMember()>
        Public Property ExternalReferencesMustBeUnique As Boolean
            Get
                Return _ExternalReferencesMustBeUnique
            End Get
            Set(value As Boolean)

                If Not _ExternalReferencesMustBeUnique.Equals(value) Then
                    _ExternalReferencesMustBeUnique = value
                    NotifyPropertyChanged("ExternalReferencesMustBeUnique")
                End If
            End Set
        End Property
        Private _ExternalReferencesMustBeUnique As Boolean

        <DataMember()>
        Public Property DatabasePlayoutMode As DatabasePlayoutModeEnum
            Get
                Return _DatabasePlayoutMode
            End Get
            Set(value As DatabasePlayoutModeEnum)
                If Not _DatabasePlayoutMode.Equals(value) Then
                    _DatabasePlayoutMode = value
                    ' Updates any data with a shadow property attached
                    NotifyPropertyChanged("DatabasePlayoutMode")
                    ' The two derived flags below depend on this value, so bindings to them are
                    ' told to re-read as well.
                    NotifyPropertyChanged("IsDatabasePlayoutModeMyriadPlayout")
                    NotifyPropertyChanged("IsDatabasePlayoutModeExternal")

                End If
            End Set
        End Property
        ''' <summary>
        ''' Computed from DatabasePlayoutMode and excluded from both DataContract and Json.NET
        ''' output.
        ''' </summary>
        <IgnoreDataMember()>
        <JsonIgnore()>
        Public ReadOnly Property IsDatabasePlayoutModeMyriadPlayout As Boolean
            Get
                Return DatabasePlayoutMode = DatabasePlayoutModeEnum.MyriadPlayout
            End Get
        End Property
        <IgnoreDataMember()>
        <JsonIgnore()>
        Public ReadOnly Property IsDatabasePlayoutModeExternal As Boolean
            Get
                Return DatabasePlayoutMode = DatabasePlayoutModeEnum.External
            End Get
        End Property
        Private _DatabasePlayoutMode As GaldeLio.MyriadCore6.DatabasePlayoutModeEnum = DatabasePlayoutModeEnum.MyriadPlayout
        <DataMember()>
        Public Property AlwaysShowExternalReferenceOptions As Boolean
            Get
                Return _AlwaysShowExternalReferenceOptions
            End Get
            Set(value As Boolean)
                If Not Me._AlwaysShowExternalReferenceOptions.Equals(value) Then
                    Me._AlwaysShowExternalReferenceOptions = value
                    Me.NotifyPropertyChanged("AlwaysShowExternalReferenceOptions")
                End If
            End Set
        End Property
        Private _AlwaysShowExternalReferenceOptions As Boolean
        <DataMember()>
        Public Property EnhanceAlbumTitleVisibility As Boolean
            Get
                Return _EnhanceAlbumTitleVisibility
            End Get
            Set(value As Boolean)
                If Not _EnhanceAlbumTitleVisibility.Equals(value) Then
                    _EnhanceAlbumTitleVisibility = value
                    NotifyPropertyChanged("EnhanceAlbumTitleVisibility")
                End If
            End Set
        End Property
        Private _EnhanceAlbumTitleVisibility As Boolean

#End Region

#Region "Import settings"
        Public Property ImportSplitFilenameTitleFirst As Boolean
            Get
                Return _ImportSplitFilenameTitleFirst
            End Get
            Set(value As Boolean)
                If Not _ImportSplitFilenameTitleFirst.Equals(value) Then
                    _ImportSplitFilenameTitleFirst = value
                    NotifyPropertyChanged("ImportSplitFilenameTitleFirst")
                End If
            End Set
        End Property
        <DataMember()>
        Private _ImportSplitFilenameTitleFirst As Boolean = True
        ''' <summary>
        ''' Serialised under the name "ExtLinksLocation" rather than the property name, so existing
        ''' serialised data maps through that name.
        ''' </summary>
        <DataMember(Name:="ExtLinksLocation")>
        Public Property ExternalLinkedFilesLocation As ExternalLinkedFilesLocationEnum
            Get
                Return _ExternalLinkedFilesLocation
            End Get
            Set(value As ExternalLinkedFilesLocationEnum)
                If Not _ExternalLinkedFilesLocation.Equals(value) Then
                    _ExternalLinkedFilesLocation = value
                    ' Updates any data with a shadow property attached
                    NotifyPropertyChanged("ExternalLinkedFilesLocation")
                End If
            End Set
        End Property
        Private _ExternalLinkedFilesLocation As ExternalLinkedFilesLocationEnum = ExternalLinkedFilesLocationEnum.LocalDatabaseMediaFolder
        ''' <summary>
        ''' These three auto-properties raise no change notification. LoadSettings fills each from a
        ''' "Media." key with a False default.
        ''' </summary>
        <DataMember()>
        Public Property ImportSetExtRefToFileTitle As Boolean
        <DataMember()>
        Public Property NewItemsAutoSetExtRef As Boolean
        <DataMember()>
        Public Property NewVoiceLinksPromptForExtRef As Boolean

        ''' <summary>
        ''' A serialised mirror of AutoExtroThresholddB, expressed in percent. The dB setter keeps
        ''' it updated, but assigning this property directly does not change the dB value.
        ''' </summary>
        <DataMember()>
        <ObsoleteAttribute("Use _AutoExtroThresholddB instead")>
        Public Property AutoExtroThresholdPercent As Single = 20

        <DataMember()>
        Public Property AutoExtroThresholddB As Single
            Get
                Return Me._AutoExtroThresholddB
            End Get
            Set(value As Single)
                ' The percent mirror is rounded to a whole number. A conversion failure is
                ' ignored, leaving the previous percent in place while the dB value still changes.
                If Not Me._AutoExtroThresholddB.Equals(value) Then
                    Me._AutoExtroThresholddB = value
                    ' keep our obsolete get property up-to get match our new property when they are set.
                    Try
                        Me.AutoExtroThresholdPercent = CSng(Math.Round(MultimediaApi.ConvertDecibelsToPercentage(value), 0))
                    Catch ex As Exception
                    End Try
                    Me.NotifyPropertyChanged("AutoExtroThresholddB")
                End If
            End Set
        End Property
        ''' <summary>
        ''' -14 dB is paired with the 20 percent initialiser of AutoExtroThresholdPercent.
        ''' </summary>
        Private _AutoExtroThresholddB As Single = -14

        <DataMember()>
        Public Property AutoExtroRecordings As Boolean = True
        <DataMember()>
        Public Property AlwaysAutoExtroOnImport As Boolean = True
        ''' <summary>
        ''' Forced to False by LoadSettings in External playout mode and by
        ''' EnforceCloudSettingRequirements.
        ''' </summary>
        <DataMember()>
        Public Property PermanentlyProcessMediaDuringImport As Boolean = False

        <DataMember()>
        Public Property ImportAudioAutoTop As Boolean
            Get
                Return _ImportAudioAutoTop
            End Get
            Set(value As Boolean)
                If Not _ImportAudioAutoTop.Equals(value) Then
                    _ImportAudioAutoTop = value
                    NotifyPropertyChanged("ImportAudioAutoTop")
                End If
            End Set
        End Property
        Private _ImportAudioAutoTop As Boolean = True
        <DataMember()>
        Public Property ImportAudioAutoTopThresholddB As Double = -46
        <DataMember()>
        Public Property SetNewItemsToAllowedToSchedule As Boolean = True
        ''' <summary>
        ''' Initialised as "JPG", whereas LoadSettings uses "jpg" as its default, so a loaded object
        ''' with no row holds the lower-case value.
        ''' </summary>
        <DataMember()>
        Public Property DefaultImageFileExtension As String = "JPG"
        <DataMember()>
        Public Property RecycleDeletedMedia As Boolean
            Get
                Return _RecycleDeletedMedia
            End Get
            Set(value As Boolean)
                If Not _RecycleDeletedMedia.Equals(value) Then
                    _RecycleDeletedMedia = value
                    NotifyPropertyChanged("RecycleDeletedMedia")
                End If
            End Set
        End Property
        Private _RecycleDeletedMedia As Boolean

        <DataMember()>
        Public Property UseDeleteRecycledItemsAfterDays As Boolean
            Get
                Return _UseDeleteRecycledItemsAfterDays
            End Get
            Set(value As Boolean)
                If Not _UseDeleteRecycledItemsAfterDays.Equals(value) Then
                    _UseDeleteRecycledItemsAfterDays = value
                    NotifyPropertyChanged("UseDeleteRecycledItemsAfterDays")
                End If
            End Set
        End Property
        Private _UseDeleteRecycledItemsAfterDays As Boolean = True

        <DataMember()>
        Public Property DeleteRecycledItemsAfterDays As Integer = 30

        <DataMember()>
        Public Property AutomaticallyDeleteExpiredMedia As Boolean
            Get
                Return _AutomaticallyDeleteExpiredMedia
            End Get
            Set(value As Boolean)
                If Not _AutomaticallyDeleteExpiredMedia.Equals(value) Then
                    _AutomaticallyDeleteExpiredMedia = value
                    NotifyPropertyChanged("AutomaticallyDeleteExpiredMedia")
                End If
            End Set
        End Property
        Private _AutomaticallyDeleteExpiredMedia As Boolean = False

        ''' <summary>
        ''' Serialised as "NewAudioFormat", the same name as the legacy table key that LoadSettings
        ''' reads for non-Azure databases.
        ''' </summary>
        <DataMember(Name:="NewAudioFormat")>
        Public Property PrimaryAudioFormat As New AudioFormat()
        ''' <summary>
        ''' Only the OPUS type counts: OPUS_WEB and every other type return False, as does a missing
        ''' format.
        ''' </summary>
        Public ReadOnly Property PrimaryAudioFormatIsOpus As Boolean
            Get
                If Me.PrimaryAudioFormat Is Nothing Then Return False
                Return Me.PrimaryAudioFormat.FormatType = AudioFormat.FormatTypeEnum.OPUS
            End Get
        End Property
        ''' <summary>
        ''' Picks the format for a transfer type. For Preview, an OPUS primary is reused only when
        ''' UsePreviewAudioFormat is off; otherwise PreviewAudioFormat is used. For
        ''' RemoteHighQuality, an OPUS primary is reused; otherwise RemoteHighQualityAudioFormat is
        ''' used. Every other type gets the primary format. Example: an OPUS_WEB primary with
        ''' preview off still returns PreviewAudioFormat, since OPUS_WEB is not OPUS.
        ''' </summary>
        Public Function GetAudioFormat(transferType As MediaTransferFormatEnum) As AudioFormat
            Select Case transferType
                Case MediaTransferFormatEnum.Preview
                    If Me.PrimaryAudioFormatIsOpus = True And Not Me.UsePreviewAudioFormat Then
                        Return Me.PrimaryAudioFormat
                    Else
                        Return Me.PreviewAudioFormat
                    End If

                Case MediaTransferFormatEnum.RemoteHighQuality
                    If Me.PrimaryAudioFormatIsOpus = True Then
                        Return Me.PrimaryAudioFormat
                    Else
                        Return Me.RemoteHighQualityAudioFormat

                    End If
                Case Else
                    Return Me.PrimaryAudioFormat

            End Select
        End Function

        <DataMember()>
        Public Property UsePreviewAudioFormat As Boolean
            Get
                Return _UsePreviewAudioFormat
            End Get
            Set(value As Boolean)
                If Not _UsePreviewAudioFormat.Equals(value) Then
                    _UsePreviewAudioFormat = value
                    NotifyPropertyChanged("UsePreviewAudioFormat")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Defaults to True. LoadSettings forces it True for a non-OPUS primary outside Azure and
        ''' False inside Azure, and OnDeserializedMethod forces it True for a non-OPUS primary.
        ''' </summary>
        Private _UsePreviewAudioFormat As Boolean = True

        <DataMember()>
        Public Property PreviewAudioFormat As New AudioFormat(AudioFormat.FormatTypeEnum.OPUS, AudioFormat.SamplerateEnum.SR48000, AudioFormat.ChannelsEnum.Stereo, AudioFormat.BitRateEnum.Low)

        <DataMember()>
        Public Property RemoteHighQualityAudioFormat As New AudioFormat(AudioFormat.FormatTypeEnum.OPUS, AudioFormat.SamplerateEnum.SR48000, AudioFormat.ChannelsEnum.Stereo, AudioFormat.BitRateEnum.Standard)
        ''' <summary>
        ''' These two have no initialiser, so a fresh object holds TimeSpan.Zero until LoadSettings
        ''' applies its 20-second defaults.
        ''' </summary>
        <DataMember()>
        Public Property PreviewIntroLeadOut As TimeSpan
        <DataMember()>
        Public Property PreviewExtroLeadIn As TimeSpan

        <DataMember()>
        Public Property AllowedImportAudioFormats As List(Of String)
            Get
                ' Filled with ten default extensions on first read, but not while deserialising. A
                ' serializer that reuses an existing list therefore finds Nothing and builds its
                ' own, instead of adding stored entries to the defaults.
                If Me._AllowedImportAudioFormats Is Nothing AndAlso Not Me._DeserializingInProgress Then Me._AllowedImportAudioFormats = {"wav", "mp3", "opus", "ogg", "aac", "m4a", "mp4", "mp2", "flac", "snd"}.ToList
                Return Me._AllowedImportAudioFormats
            End Get
            Set(value As List(Of String))
                ' Lists compare by reference, so assigning a new list with identical entries still
                ' replaces the field and raises the event.
                If Me._AllowedImportAudioFormats Is Nothing OrElse Not Me._AllowedImportAudioFormats.Equals(value) Then
                    Me._AllowedImportAudioFormats = value
                    Me.NotifyPropertyChanged("AllowedImportAudioFormats")
                End If
            End Set
        End Property
        Private _AllowedImportAudioFormats As List(Of String)
        Private _DeserializingInProgress As Boolean

        ''' <summary>
        ''' Runs before any member is read: it flags that deserialisation is in progress and clears
        ''' the list, so the getter's default cannot be merged with incoming data.
        ''' </summary>
        <OnDeserializing>
        Private Sub OnDeserializingMethod(context As StreamingContext)
            Me._DeserializingInProgress = True
            Me._AllowedImportAudioFormats = Nothing
        End Sub

        ''' <summary>
        ''' Ends the deserialisation window; after this the getter may supply default extensions if
        ''' none were read. It then applies the same rule as LoadSettings, where a non-OPUS primary
        ''' format forces preview files on. A missing primary format leaves the flag as
        ''' deserialised.
        ''' </summary>
        <OnDeserialized>
        Friend Sub OnDeserializedMethod(context As StreamingContext)
            Me._DeserializingInProgress = False

            If Me.PrimaryAudioFormat IsNot Nothing Then
                Select Case Me.PrimaryAudioFormat.FormatType
                    Case AudioFormat.FormatTypeEnum.OPUS

                    Case Else
                        Me.UsePreviewAudioFormat = True
                End Select
            End If
        End Sub
#End Region

#Region "Internet Info"

        ' the media wall has some internet functionality. Include a search URL.

        Private Const ARTISTSEARCH_URL As String = "http://en.wikipedia.org/wiki/<ARTIST>"
        Private Const TITLESEARCH_URL As String = "http://www.last.fm/search?q=<ITEMTITLE>&type=track"

        Private Const CHARTSEARCH_URL As String = "http://www.officialcharts.com/search/artists/<ARTIST>"
        Private Const ISRCSEARCH_URL As String = "https://isrcsearch.ifpi.org/?tab=%22simple%22&artistName=%22<ARTIST>%22&title=%22<ITEMTITLE>%22"
        ''' <summary>
        ''' Keyed by SearchUrlsEnum. The constructor adds the Artist, Title and ISRC entries, and
        ''' LoadSettings overwrites only each entry's Url, keeping DefaultUrl.
        ''' </summary>
        <DataMember()>
        Public Property SearchUrls As Dictionary(Of SearchUrlsEnum, InternetUrlSelectionClass)
            Get
                Return _SearchUrls
            End Get
            Set(value As Dictionary(Of SearchUrlsEnum, InternetUrlSelectionClass))
                If _SearchUrls Is Nothing OrElse Not _SearchUrls.Equals(value) Then
                    _SearchUrls = value
                    NotifyPropertyChanged("SearchUrls")
                End If
            End Set
        End Property
        Private _SearchUrls As Dictionary(Of SearchUrlsEnum, InternetUrlSelectionClass)

#End Region

#Region "Metering Properties"

        ''' <summary>
        ''' The field starts False, but LoadSettings defaults it to True, and
        ''' EnforceCloudSettingRequirements forces it off for cloud databases.
        ''' </summary>
        <DataMember()>
        Public Property PeakFilesEnabled As Boolean
            Get
                Return _PeakFilesEnabled
            End Get
            Set(value As Boolean)
                If Not _PeakFilesEnabled.Equals(value) Then
                    _PeakFilesEnabled = value
                    NotifyPropertyChanged("PeakFilesEnabled")
                End If
            End Set
        End Property
        Private _PeakFilesEnabled As Boolean


        ''' <summary>
        ''' Unlike PeakFilesEnabled, this setter and the next assign without comparing and without
        ''' raising PropertyChanged.
        ''' </summary>
        <DataMember()>
        Public Property PeakFilesCreateOnImport As Boolean
            Get
                Return _PeakFilesCreateOnImport
            End Get
            Set(value As Boolean)
                _PeakFilesCreateOnImport = value
            End Set
        End Property
        Private _PeakFilesCreateOnImport As Boolean = True


        <DataMember()>
        Public Property PeakFilesCreateWhileRecording As Boolean
            Get
                Return _PeakFilesCreateWhileRecording
            End Get
            Set(value As Boolean)
                _PeakFilesCreateWhileRecording = value
            End Set
        End Property
        Private _PeakFilesCreateWhileRecording As Boolean = True

        <DataMember()>
        Public Property WriteMetadataOnMassChange As Boolean
            Get
                Return _WriteMetadataOnMassChange
            End Get
            Set(value As Boolean)
                If Not _WriteMetadataOnMassChange.Equals(value) Then
                    _WriteMetadataOnMassChange = value
                    NotifyPropertyChanged("WriteMetadataOnMassChange")
                End If
            End Set
        End Property
        Private _WriteMetadataOnMassChange As Boolean = True

#End Region

#Region "Image Handling Properties"

        Public Const DEF_SMALL_IMAGE_THUMB_PIXELS As Short = 64
        ''' <summary>
        ''' A System.Windows.Size, whose dimensions are Double; the Short constants widen to 64 by
        ''' 64.
        ''' </summary>
        <DataMember()>
        Public Property SmallImageThumbnailSize As New Size(DEF_SMALL_IMAGE_THUMB_PIXELS, DEF_SMALL_IMAGE_THUMB_PIXELS)

        Public Const DEF_MEDIUM_IMAGE_THUMB_PIXELS As Short = 256
        <DataMember()>
        Public Property MediumImageThumbnailSize As New Size(DEF_MEDIUM_IMAGE_THUMB_PIXELS, DEF_MEDIUM_IMAGE_THUMB_PIXELS)

#End Region

#Region "Export settings"
        ''' <summary>
        ''' The default export filename pattern: title, subtitle and description separated by
        ''' hyphens, written with the tokens that GetExportFiletitle replaces.
        ''' </summary>
        Public ReadOnly Property DEF_EXPORTFILENAMEFORMAT As String
            Get
                Return "%TI-%AR-%DE"
            End Get
        End Property
        <DataMember>
        Public Property ExportFilenameDefaultFormat As String = Me.DEF_EXPORTFILENAMEFORMAT
        Public Property UseExportTransportFileFormat As Boolean
            Get
                Return Me._UseExportTransportFileFormat
            End Get
            Set(value As Boolean)
                If Not Me._UseExportTransportFileFormat.Equals(value) Then
                    Me._UseExportTransportFileFormat = value
                    Me.NotifyPropertyChanged("UseExportTransportFileFormat")
                End If
            End Set
        End Property
        <DataMember()>
        Private _UseExportTransportFileFormat As Boolean
        <DataMember>
        Public Property ExportTransportFileAudioFormat As New AudioFormat()
        <DataMember>
        Public Property ExportCueSheetInformation As Boolean = True
        <DataMember>
        Public Property ExportCueSheetFileFormat As CueSheetFormatEnum
            Get
                Return Me._ExportCueSheetFileFormat
            End Get
            Set(value As CueSheetFormatEnum)
                If Not Me._ExportCueSheetFileFormat.Equals(value) Then
                    Me._ExportCueSheetFileFormat = value
                    Me.NotifyPropertyChanged("ExportCueSheetFileFormat")
                End If
            End Set
        End Property
        Private _ExportCueSheetFileFormat As CueSheetFormatEnum = CueSheetFormatEnum.CSV

        <DataMember>
        Public ReadOnly Property CopyrightCustomCaptions As New List(Of String) From {My.Resources.GeneralResources.Custom1Text, My.Resources.GeneralResources.Custom2Text, My.Resources.GeneralResources.Custom3Text, My.Resources.GeneralResources.NationalityText}

        ''' <summary>
        ''' Builds a file title from a pattern of percent tokens, then strips characters not allowed
        ''' in file names. An empty or blank exportFilenameFormat uses ExportFilenameDefaultFormat,
        ''' and a Nothing media item yields an empty string.
        ''' </summary>
        Public Function GetExportFiletitle(mediaItem As MediaItem, Optional exportFilenameFormat As String = "") As String
            If mediaItem Is Nothing Then Return ""
            Dim ps As String = ""

            ps = exportFilenameFormat
            If String.IsNullOrWhiteSpace(ps) Then ps = Me.ExportFilenameDefaultFormat

            With mediaItem
                ' Tokens are matched case-insensitively (CompareMethod.Text), so "%ti" works like
                ' "%TI". %ID and %CA both insert the media id, and missing text fields become
                ' empty strings. Example: title "Song", subtitle "Band" and description "Live"
                ' with the default pattern give "Song-Band-Live".
                ps = Replace(ps, "%ID", CStr(.MediaId), , , CompareMethod.Text)
                ps = Replace(ps, "%CA", CStr(.MediaId), , , CompareMethod.Text)
                ps = Replace(ps, "%ER", If(.ExternalReference, ""), , , CompareMethod.Text)
                ps = Replace(ps, "%TI", If(.ItemTitle, ""), , , CompareMethod.Text)
                ps = Replace(ps, "%AR", If(.ItemSubTitle, ""), , , CompareMethod.Text)
                ps = Replace(ps, "%DE", If(.ItemDescription, ""), , , CompareMethod.Text)
                ' The time tokens read the local clock at the moment of the call; only %XG uses
                ' UTC.
                ps = Replace(ps, "%TM", Format(Now, "HH-mm-ss"), , , CompareMethod.Text)
                ps = Replace(ps, "%SD", Format(Now, "ddddd"), , , CompareMethod.Text)
                ps = Replace(ps, "%MD", Format(Now, "yyyy-MM-dd"), , , CompareMethod.Text)
                ps = Replace(ps, "%LD", Format(Now, "dddddd"), , , CompareMethod.Text)
                ps = Replace(ps, "%XD", DateTime.Now.ToString("s"), , , CompareMethod.Text) ' important not to replace XD and XG with TM, SD
                ps = Replace(ps, "%XG", DateTime.UtcNow.ToString("s"), , , CompareMethod.Text) ' Since local time could be used erroneously
            End With

            ' Removes the characters Windows does not allow in file names before the shared
            ' SanitiseFilename pass. This includes the colons that the "s"-format times from %XD
            ' and %XG contain.
            ps = Replace(ps, "?", "")
            ps = Replace(ps, "*", "")
            ps = Replace(ps, "\", "")
            ps = Replace(ps, "/", "")
            ps = Replace(ps, "<", "")
            ps = Replace(ps, ">", "")
            ps = Replace(ps, ":", "")
            ps = Replace(ps, """", "")
            ps = Replace(ps, "|", "")

            ps = SanitiseFilename(ps, "")

            Return ps

        End Function
#End Region

#Region "PoolIntegration - Replace with access to the Pool web application"
        ''' <summary>
        ''' Currently this just mirrors IsPoolImportEnabled.
        ''' </summary>
        Public ReadOnly Property CanUsePool As Boolean
            Get
                If Not Me.IsPoolImportEnabled Then Return False

                Return True
            End Get
        End Property
        ''' <summary>
        ''' Json.NET skips the property on write when it holds False, and fills in False on read
        ''' when it is absent. IsIlmImportEnabled below behaves the same way.
        ''' </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property IsPoolImportEnabled As Boolean
            Get
                Return Me._IsPoolImportEnabled
            End Get
            Set(value As Boolean)
                If Not Me._IsPoolImportEnabled.Equals(value) Then
                    Me._IsPoolImportEnabled = value
                    Me.NotifyPropertyChanged("IsPoolImportEnabled")
                End If
            End Set
        End Property
        Private _IsPoolImportEnabled As Boolean

#End Region

#Region "ILM access - this is now redundant"
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property IsIlmImportEnabled As Boolean
            Get
                Return Me._IsIlmImportEnabled
            End Get
            Set(value As Boolean)
                If Not Me._IsIlmImportEnabled.Equals(value) Then
                    Me._IsIlmImportEnabled = value
                    Me.NotifyPropertyChanged("IsIlmImportEnabled")
                End If
            End Set
        End Property
        Private _IsIlmImportEnabled As Boolean

        <JsonIgnore()>
        <IgnoreDataMember()>
        Public ReadOnly Property IsIlmAvailable As Boolean
            Get
                ' A nonzero "IlmAvailable" DWORD means available, and the 0 default makes a
                ' missing value read as unavailable. The value is read from the registry on each
                ' access and is excluded from serialisation.
                Return BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, SharedSettings.SharedHkcuRegistryKeyBase, "IlmAvailable", 0) <> 0
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Seeds three search URLs. In each entry, DefaultUrl and Url start equal and OtherUrls
        ''' holds only the default.
        ''' </summary>
        Public Sub New()
            Me._SearchUrls = New Dictionary(Of SearchUrlsEnum, InternetUrlSelectionClass)
            With Me._SearchUrls
                .Add(SearchUrlsEnum.Artist, New InternetUrlSelectionClass(ARTISTSEARCH_URL))
                .Add(SearchUrlsEnum.Title, New InternetUrlSelectionClass(TITLESEARCH_URL))
                .Add(SearchUrlsEnum.ISRC, New InternetUrlSelectionClass(ISRCSEARCH_URL))
            End With
        End Sub

    End Class

    ''' <summary>
    ''' Per-database URLs for online lookup services, keyed by UrlsEnum. The Description attributes
    ''' give each enum member a readable label.
    ''' </summary>
    <DataContract()>
    Public Class InternetServicesSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Enum UrlsEnum
            <ComponentModel.Description("Wikipedia API Artist Search")>
            WikipediaArtistSearch = 0
            <ComponentModel.Description("Wikipedia API Artist full information")>
            WikipediaArtistInfoFullBase = 1
            <ComponentModel.Description("Wikipedia API Artist full information (HTML)")>
            WikipediaArtistInfoFullBaseHTML = 2
            <ComponentModel.Description("Wikipedia API Artist introduction")>
            WikipediaArtistInfoIntroBase = 3
            <ComponentModel.Description("Wikipedia Article Base URL")>
            WikipediaArticleBaseUrl = 4

        End Enum

#Region "Internet Services URLs"
        Private Const WIKIPEDIA_ARTISTSEARCH_URL As String = "https://en.wikipedia.org/w/api.php?format=xml&action=opensearch&limit=20&namespace=0&search="
        Private Const WIKIPEDIA_ARTISTINFO_FULLBASE_URL As String = "https://en.wikipedia.org/w/api.php?format=xml&action=query&prop=extracts&exlimit=1&explaintext=&titles="
        Private Const WIKIPEDIA_ARTISTINFO_FULLBASE_URL_HTML As String = "https://en.wikipedia.org/w/api.php?format=xml&action=query&prop=extracts&exlimit=1&titles="
        Private Const WIKIPEDIA_ARTISTINFO_INTROBASE_URL As String = "https://en.wikipedia.org/w/api.php?format=xml&action=query&prop=extracts&exintro=&titles="
        Private Const WIKIPEDIA_ARTICLE_BASE_URL As String = "https://en.wikipedia.org/wiki/"
        Public Const METOFFICEWEATHERBASE_URL As String = "http://datapoint.metoffice.gov.uk/public/data/txt/wxfcs/regionalforecast/xml/"
#End Region

        <DataMember()>
        Public Property Urls As Dictionary(Of UrlsEnum, InternetUrlSelectionClass)
            '   IMPORTANT! If you add urls here, reference them in SummariseSettings() known as App 1. Search for App 1. or for {Constants.DatabaseSettingsSummary_App1}
            Get
                ' Deserialisation can replace the dictionary or leave it Nothing, so the getter
                ' recreates it if needed and calls EnsureUrls on every read. Entries already
                ' present, including stored overrides, are kept, and only missing ones are added.
                If Me._Urls Is Nothing Then
                    Me._Urls = New Dictionary(Of UrlsEnum, InternetUrlSelectionClass)
                End If
                EnsureUrls()
                Return Me._Urls
            End Get
            Set(value As Dictionary(Of UrlsEnum, InternetUrlSelectionClass))
                If Me._Urls Is Nothing OrElse Not Me._Urls.Equals(value) Then
                    Me._Urls = value
                    NotifyPropertyChanged("Urls")
                End If
            End Set
        End Property
        Private _Urls As New Dictionary(Of UrlsEnum, InternetUrlSelectionClass)

        ''' <summary>
        ''' Seeds all five entries when the object is constructed.
        ''' </summary>
        Public Sub New()
            EnsureUrls()
        End Sub

        ''' <summary>
        ''' If you add a new url, ensure it is loaded by adding the following code.
        ''' </summary>
        Private Sub EnsureUrls()
            ' Each key is added only if absent, so repeated calls never duplicate or reset
            ' entries. The full-information and introduction entries list each other as
            ' alternatives.
            If Not Me._Urls.ContainsKey(UrlsEnum.WikipediaArtistSearch) Then
                Me._Urls.Add(UrlsEnum.WikipediaArtistSearch, New InternetUrlSelectionClass(WIKIPEDIA_ARTISTSEARCH_URL))
            End If
            If Not Me._Urls.ContainsKey(UrlsEnum.WikipediaArtistInfoFullBase) Then
                Me._Urls.Add(UrlsEnum.WikipediaArtistInfoFullBase, New InternetUrlSelectionClass(WIKIPEDIA_ARTISTINFO_FULLBASE_URL, {WIKIPEDIA_ARTISTINFO_FULLBASE_URL, WIKIPEDIA_ARTISTINFO_INTROBASE_URL}))
            End If

            If Not Me._Urls.ContainsKey(UrlsEnum.WikipediaArtistInfoFullBaseHTML) Then
                Me._Urls.Add(UrlsEnum.WikipediaArtistInfoFullBaseHTML, New InternetUrlSelectionClass(WIKIPEDIA_ARTISTINFO_FULLBASE_URL_HTML))
            End If

            If Not Me._Urls.ContainsKey(UrlsEnum.WikipediaArtistInfoIntroBase) Then
                Me._Urls.Add(UrlsEnum.WikipediaArtistInfoIntroBase, New InternetUrlSelectionClass(WIKIPEDIA_ARTISTINFO_INTROBASE_URL, {WIKIPEDIA_ARTISTINFO_INTROBASE_URL, WIKIPEDIA_ARTISTINFO_FULLBASE_URL}))
            End If
            If Not Me._Urls.ContainsKey(UrlsEnum.WikipediaArticleBaseUrl) Then
                Me._Urls.Add(UrlsEnum.WikipediaArticleBaseUrl, New InternetUrlSelectionClass(WIKIPEDIA_ARTICLE_BASE_URL))
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Options for automatic media information lookup. Unlike the other categories, this class is
    ''' not marked DataContract.
    ''' </summary>
    Public Class SmartInfoSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Const DEFAULTMINCERTAINTY As Double = 0.7

        Public Property AutoDownloadImages As Boolean
            Get
                Return Me._AutoDownloadImages
            End Get
            Set(value As Boolean)
                If Not Me._AutoDownloadImages.Equals(value) Then
                    Me._AutoDownloadImages = value
                    NotifyPropertyChanged("AutoDownloadImages")
                End If
            End Set
        End Property
        Private _AutoDownloadImages As Boolean = True
        Public Property AutoUpdateDatabase As Boolean
            Get
                Return Me._AutoUpdateDatabase
            End Get
            Set(value As Boolean)
                If Not Me._AutoUpdateDatabase.Equals(value) Then
                    Me._AutoUpdateDatabase = value
                    NotifyPropertyChanged("AutoUpdateDatabase")
                End If
            End Set
        End Property
        Private _AutoUpdateDatabase As Boolean = True

        Public Property SearchMinimumCertainty As Double
            Get
                Return Me._SearchMinimumCertainty
            End Get
            Set(value As Double)
                ' Rounded to two decimal places before the comparison, so 0.701 and 0.699 both
                ' become 0.7, and assigning 0.704 after 0.7 raises no event.
                value = Math.Round(value, 2)
                If Not Me._SearchMinimumCertainty.Equals(value) Then
                    Me._SearchMinimumCertainty = value
                    NotifyPropertyChanged("SearchMinimumCertainty")
                End If
            End Set
        End Property
        Private _SearchMinimumCertainty As Double = DEFAULTMINCERTAINTY


    End Class

    ''' <summary>
    ''' Sends selected database settings to the metrics reporting service
    ''' </summary>
    ''' <param name="sharedProps">Dictionary containing the name value pairs of properties shared between all the metrics events</param>
    Friend Async Function SendDatabaseSettingsMetricsAsync(sharedProps As Dictionary(Of String, String)) As Task
        ' Returns without sending anything, and without stamping the summary date, when metrics
        ' are not set up.
        If Not Metrics.IsInitialized Then Return

        With Me.Media
            ' Each event starts from its own copy of sharedProps, so the caller's dictionary is
            ' not modified and one group's keys do not carry into the next.
            Dim props As New Dictionary(Of String, String)(sharedProps)
            Dim values As New Dictionary(Of String, Double)
            ' MaxMediaId is sent twice: as a number in values and as text in props.
            values("MaxMediaId") = .MaxMediaId
            props("MaxMediaId") = CStr(.MaxMediaId)
            props("EnablePerStationAttributes") = CStr(.EnablePerStationAttributes)
            props("EnablePerStationAdvertLines") = CStr(.EnablePerStationAdvertLines)
            props("SortAttributesAlphabetically") = CStr(.SortAttributesAlphabetically)
            props("AlwaysShowExternalReferenceOptions") = CStr(.AlwaysShowExternalReferenceOptions)
            props("ExternalReferencesMustBeUnique") = CStr(.ExternalReferencesMustBeUnique)
            props("EnhanceAlbumTitleVisibility") = CStr(.EnhanceAlbumTitleVisibility)
            props("ImportSetExtRefToFileTitle") = CStr(.ImportSetExtRefToFileTitle)
            props("ImportSplitFilenameTitleFirst") = CStr(.ImportSplitFilenameTitleFirst)
            props("DatabasePlayoutMode") = .DatabasePlayoutMode.ToString
            props("ExternalLinkedFilesLocation") = .ExternalLinkedFilesLocation.ToString
            props("NewItemsAutoSetExtRef") = CStr(.NewItemsAutoSetExtRef)
            props("NewVoiceLinksPromptForExtRef") = CStr(.NewVoiceLinksPromptForExtRef)
            ' Booleans go into the numeric values through CDbl, which in Visual Basic maps True to
            ' -1 and False to 0.
            values("AutoExtroRecordings") = CDbl(.AutoExtroRecordings)
            values("AutoExtroThresholdPercentdB") = .AutoExtroThresholddB
            values("AlwaysAutoExtroOnImport") = CDbl(.AlwaysAutoExtroOnImport)
            props("ExportCueSheetInformation") = .ExportCueSheetInformation.ToString
            props("ExportCueSheetFileFormat") = .ExportCueSheetFileFormat.EnumName
            props("UseExportTransportFileFormat") = CStr(.UseExportTransportFileFormat)
            props("ExportTransportFileAudioFormat") = .ExportTransportFileAudioFormat.ToString
            props("ExportFilenameDefaultFormat") = .ExportFilenameDefaultFormat
            values("PermanentlyProcessMediaDuringImport") = CDbl(.PermanentlyProcessMediaDuringImport)
            values("ImportAudioAutoTop") = CDbl(.ImportAudioAutoTop)
            values("ImportAudioAutoTopThresholddB") = CDbl(.ImportAudioAutoTopThresholddB.ToString)
            values("SetNewItemsToAllowedToSchedule") = CDbl(.SetNewItemsToAllowedToSchedule)
            props("PrimaryAudioFormat") = .PrimaryAudioFormat.ToString
            props("UsePreviewAudioFormat") = .UsePreviewAudioFormat.ToString
            props("PreviewAudioFormat") = .PreviewAudioFormat.ToString
            props("RemoteHighQualityAudioFormat") = .RemoteHighQualityAudioFormat.ToString
            ' The lead times are sent as millisecond counts formatted in the invariant culture.
            props("PreviewIntroLeadOut") = .PreviewIntroLeadOut.TotalMilliseconds.ToInvariantString
            props("PreviewExtroLeadIn") = .PreviewExtroLeadIn.TotalMilliseconds.ToInvariantString
            values("PeakFilesCreateOnImport") = CDbl(.PeakFilesCreateOnImport)
            values("PeakFilesEnabled") = CDbl(.PeakFilesEnabled)
            values("PeakFilesCreateWhileRecording") = CDbl(.PeakFilesCreateWhileRecording)
            values("PeakFilesCreateOnImport") = CDbl(.PeakFilesCreateOnImport)
            values("WriteMetadataOnMassChange") = CDbl(.WriteMetadataOnMassChange)
            values("RecycleDeletedMedia") = CDbl(.RecycleDeletedMedia)
            values("UseDeleteRecycledItemsAfterDays") = CDbl(.UseDeleteRecycledItemsAfterDays)
            values("DeleteRecycledItemsAfterDays") = CDbl(.DeleteRecycledItemsAfterDays)
            values("AutomaticallyDeleteExpiredMedia") = CDbl(.AutomaticallyDeleteExpiredMedia)
            values("IsPoolImportEnabled") = CDbl(.IsPoolImportEnabled)
            values("IsIlmImportEnabled") = CDbl(.IsIlmImportEnabled)
            Me._Metrics.TrackEvent("MediaSettings", props, values)
        End With

        With Me.Remote
            Dim props As New Dictionary(Of String, String)(sharedProps)
            props("StoreReplicationInformation") = CStr(.StoreReplicationInformation)
            props("ConnectToRemotePlayout") = CStr(.ConnectToRemotePlayout)

            ' The only awaited step: it counts remote database connections. A Nothing result, or
            ' one whose Result is Nothing, is reported as "0".
            Dim result = Await Me.MyriadDatabase.ReadDatabaseConnectionsAsync(Of Stations.Settings.Connections.RemoteDatabaseSettings)(MyriadCore6.Connections.ConnectionTypeEnum.RemoteBroadcastManager, True)
            If result?.Result IsNot Nothing Then
                props("NumberOfRemoteDatabaseConnections") = result.Result.Count.ToString
            Else
                props("NumberOfRemoteDatabaseConnections") = "0"
            End If

            props("LimitSearchResultsCount") = CStr(.LimitSearchResultsCount)
            Me._Metrics.TrackEvent("RemoteSettings", props, Nothing)
        End With

        With Me.News
            Dim props As New Dictionary(Of String, String)(sharedProps)
            props("NewsDatabaseName") = If(.NewsDatabaseName, "")
            Me._Metrics.TrackEvent("NewsSettings", props, Nothing)
        End With
        With Me.Security
            Dim props As New Dictionary(Of String, String)(sharedProps)
            props("LogRemoveLogItemInUserHistory") = CStr(.LogRemoveLogItemInUserHistory)
            Me._Metrics.TrackEvent("SecuritySettings", props, Nothing)
        End With
        With Me.Commands
            Dim props As New Dictionary(Of String, String)(sharedProps)
            props("ExternalCommandsEnabled") = CStr(.ExternalCommandsEnabled)
            Me._Metrics.TrackEvent("CommandsSettings", props, Nothing)
        End With
        With Me.PlayerVolumes
            Dim props As New Dictionary(Of String, String)(sharedProps)
            Dim values As New Dictionary(Of String, Double)
            ' Volumes are reported in dB only, not as their cached percentages.
            values("GeneralVolumedB") = .GeneralVolumedB
            values("DuckedVolumedB") = .DuckedVolumedB
            values("FadeFiredB") = .FadeFiredB
            Me._Metrics.TrackEvent("PlayerVolumesSettings", props, values)
        End With
        With Me.SmartInfo
            Dim props As New Dictionary(Of String, String)(sharedProps)
            Dim values As New Dictionary(Of String, Double)
            ' These keys carry a "smartInfo." prefix, unlike those in the other groups.
            values("smartInfo.AutoDownloadImages") = CDbl(.AutoDownloadImages)
            values("smartInfo.AutoUpdateDatabase") = CDbl(.AutoUpdateDatabase)
            values("smartInfo.SearchMinimumCertainty") = .SearchMinimumCertainty
            Me._Metrics.TrackEvent("SmartInfoSettings", props, values)
        End With

        ' Stamps LastSettingsSummarisedUtc only after every group has been tracked; an exception
        ' earlier in the method leaves the previous timestamp in place.
        SetLastSettingsSummarisedDate()
    End Function

#End Region


#Region "Delcarations for each settings category"

    ' the following delcare each setting type as public front-end objects

#Region "Deprecated"

    Public ReadOnly Property LastSettingsWrittenUtc As DateTime
        Get
            Dim dtStr As String = Setting("LastSettingsWrittenUtc")
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastSettingsWrittenDate()
        ' Tracks the event before writing, so the event is sent even if the Setting setter then
        ' drops or discards the write.
        Me._Metrics.TrackEvent("LastSettingsWrittenUpdated")
        Setting("LastSettingsWrittenUtc") = DateTime.UtcNow.ToString("o")
    End Sub


    Public ReadOnly Property LastMediaRecycleCleanupStartedUtc As DateTime
        Get
            Dim dtStr As String = Setting("LastMediaRecycleCleanupStartedUtc")
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastMediaRecycleCleanupStartedDate()
        Setting("LastMediaRecycleCleanupStartedUtc") = DateTime.UtcNow.ToString("o")
    End Sub

#End Region

    Public ReadOnly Property LastDeleteExpiredMediaStartedUtc As DateTime
        Get
            ' Read and written through the Setting indexer with the same rules as
            ' LastSettingsSummarisedUtc. An unset or unparsable value gives DateTime.MinValue.
            Dim dtStr As String = Setting("LastDeleteExpiredMediaStartedUtc")
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastDeleteExpiredMediaStartedDate()
        Setting("LastDeleteExpiredMediaStartedUtc") = DateTime.UtcNow.ToString("o")
    End Sub

    Public ReadOnly Property LastArtistGroupsModifiedUtc As DateTime
        Get
            Dim dtStr As String = Setting("LastArtistGroupsModifiedUtc")
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastArtistGroupsModifiedDate()
        Setting("LastArtistGroupsModifiedUtc") = DateTime.UtcNow.ToString("o")
    End Sub

    Public ReadOnly Property LastArtistGroupsUploadedToMpdUtc As DateTime
        Get
            Dim dtStr As String = Setting("LastArtistGroupsUploadedToMpdUtc")
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastArtistGroupsUploadedToMpdDate()
        Setting("LastArtistGroupsUploadedToMpdUtc") = DateTime.UtcNow.ToString("o")
    End Sub

    ''' <summary>
    ''' Replaces the category object only when a different instance is given. The nested classes do
    ''' not override Equals, so this is a reference check; the same applies to the other category
    ''' properties below.
    ''' </summary>
    <DataMember()>
    Public Property Remote As RemoteSettings
        Get
            Return _Remote
        End Get
        Set(value As RemoteSettings)
            If _Remote Is Nothing OrElse Not _Remote.Equals(value) Then
                _Remote = value
                NotifyPropertyChanged("Remote")
            End If
        End Set
    End Property

    <DataMember()>
    Public ReadOnly Property LastReplicationConnectUtc As DateTime
        Get
            Dim dtStr As String = Setting("LastReplicationConnectUtc")
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastReplicationConnectDate(dt As DateTime)
        ' The caller's time is converted to UTC first; an Unspecified value is treated as local
        ' time by ToUniversalTime. SetLastMediaReplicationDate below does the same.
        Setting("LastReplicationConnectUtc") = dt.ToUniversalTime.ToString("o")
    End Sub

    <DataMember()>
    Public ReadOnly Property LastMediaReplicationUtc As DateTime
        Get
            Dim dtStr As String = Setting("LastMediaReplicationUtc")
            If String.IsNullOrWhiteSpace(dtStr) Then Return Nothing
            Dim dt As DateTime
            If DateTime.TryParse(dtStr, dt) Then
                If dt.Kind = DateTimeKind.Unspecified Then
                    Return DateTime.SpecifyKind(dt, DateTimeKind.Utc)
                Else
                    Return dt.ToUniversalTime
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub SetLastMediaReplicationDate(dt As DateTime)
        Setting("LastMediaReplicationUtc") = dt.ToUniversalTime.ToString("o")
    End Sub


    ' News Settings sub class
    <DataMember()>
    Public Property News As NewsSettings
        Get
            Return Me._News
        End Get
        Set(value As NewsSettings)
            If Me._News Is Nothing OrElse Not Me._News.Equals(value) Then
                Me._News = value
                Me.NotifyPropertyChanged("News")
            End If
        End Set
    End Property

    ' Scheduling Settings sub class
    <DataMember()>
    Public Property Scheduling As SchedulingSettings
        Get
            Return Me._Scheduling
        End Get
        Set(value As SchedulingSettings)
            If Me._Scheduling Is Nothing OrElse Not Me._Scheduling.Equals(value) Then
                Me._Scheduling = value
                Me.NotifyPropertyChanged("Scheduling")
            End If
        End Set
    End Property
    ' Security Settings sub class
    <DataMember()>
    Public Property Security As SecuritySettings
        Get
            Return Me._Security
        End Get
        Set(value As SecuritySettings)
            If Me._Security Is Nothing OrElse Not Me._Security.Equals(value) Then
                Me._Security = value
                Me.NotifyPropertyChanged("Security")
            End If
        End Set
    End Property
    ' Commands Settings sub class
    <DataMember()>
    Public Property Commands As CommandsSettings
        Get
            Return Me._Commands
        End Get
        Set(value As CommandsSettings)
            If Me._Commands Is Nothing OrElse Not Me._Commands.Equals(value) Then
                Me._Commands = value
                Me.NotifyPropertyChanged("Commands")
            End If
        End Set
    End Property
    ' PlayerVolumes Settings sub class
    <DataMember()>
    Public Property PlayerVolumes As PlayerVolumesSettings
        Get
            Return Me._PlayerVolumes
        End Get
        Set(value As PlayerVolumesSettings)
            If Me._PlayerVolumes Is Nothing OrElse Not Me._PlayerVolumes.Equals(value) Then
                Me._PlayerVolumes = value
                Me.NotifyPropertyChanged("PlayerVolumes")
            End If
        End Set
    End Property

    ' Media Settings sub class
    <DataMember()>
    Public Property Media As MediaWallSettings
        Get
            Return Me._Media
        End Get
        Set(value As MediaWallSettings)
            ' Replacing Media swaps out the object that LoadSettings and
            ' EnforceCloudSettingRequirements write into, so handlers attached to the old instance
            ' stop seeing those changes.
            If Me._Media Is Nothing OrElse Not Me._Media.Equals(value) Then
                Me._Media = value
                Me.NotifyPropertyChanged("Media")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property InternetServices As InternetServicesSettings
        Get
            Return Me._InternetServices
        End Get
        Set(value As InternetServicesSettings)
            If Me._InternetServices Is Nothing OrElse Not Me._InternetServices.Equals(value) Then
                Me._InternetServices = value
                Me.NotifyPropertyChanged("InternetServices")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property SmartInfo As SmartInfoSettings
        Get
            Return Me._SmartInfo
        End Get
        Set(value As SmartInfoSettings)
            If Me._SmartInfo Is Nothing OrElse Not Me._SmartInfo.Equals(value) Then
                Me._SmartInfo = value
                Me.NotifyPropertyChanged("SmartInfo")
            End If
        End Set
    End Property

#End Region

#Region "General Settings"

    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' Set only from the constructor. The Setting indexer and LoadSettings depend on it; while it
    ''' is Nothing, reads give empty strings and writes do nothing.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return Me._MyriadDatabase
        End Get
        Private Set(value As MyriadDatabase)
            If Me._MyriadDatabase Is Nothing OrElse Not Me._MyriadDatabase.Equals(value) Then
                Me._MyriadDatabase = value
                Me.NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property
    Public ReadOnly Property MaximumMediaReferenceLength As Short
        Get
            ' Returns five digits when there is no database or its Media is Nothing. Otherwise it
            ' returns the digit count of MaxMediaId: 999999 gives 6, and the cap of 99999999 gives
            ' 8.
            If _MyriadDatabase Is Nothing OrElse _MyriadDatabase.Media Is Nothing Then Return 5
            Return CShort(Media.MaxMediaId.ToString.Length)
        End Get
    End Property


#End Region

End Class
