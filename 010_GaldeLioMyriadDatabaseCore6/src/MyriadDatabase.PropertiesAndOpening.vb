Imports System.Data.SqlClient
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadDatabase
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

#Region "Where the database is and who uses it"

    Public Property MediaEngineSettings As MediaEngineSettings
    Public Overrides Property FileLocations As SharedSettings.FileLocationsClass

    Private _MyriadTasksStorage As MyriadTasks.MyriadTaskStorage
    Public ReadOnly Property MyriadTasksStorage As MyriadTasks.MyriadTaskStorage
        Get
            If _MyriadTasksStorage Is Nothing Then _MyriadTasksStorage = New MyriadTasks.MyriadTaskStorage(Me)
            Return _MyriadTasksStorage
        End Get
    End Property

    Private _ImporterGroupStorage As ImporterGroups.ImporterGroupStorage
    Public ReadOnly Property ImporterGroupStorage As ImporterGroups.ImporterGroupStorage
        Get
            If _ImporterGroupStorage Is Nothing Then _ImporterGroupStorage = New ImporterGroups.ImporterGroupStorage(Me)
            Return _ImporterGroupStorage
        End Get
    End Property

    ''' <summary>
    ''' True when media is copied to a local cache: the cache is switched on and has a folder.
    ''' </summary>
    Public ReadOnly Property IsLocalCacheActive As Boolean
        Get
            Return FileLocations IsNot Nothing AndAlso FileLocations.IsLocalCacheEnabled AndAlso Not String.IsNullOrWhiteSpace(FileLocations.LocalCache)
        End Get
    End Property
    Public Property DirectoryDatabase As DirectoryDatabase
    Public Property CurrentUser As MyriadUser
        Get
            Return TryCast(DirectoryDatabase?.CurrentUser, MyriadUser)
        End Get
        Set(value As MyriadUser)
            If DirectoryDatabase IsNot Nothing Then DirectoryDatabase.CurrentUser = value
        End Set
    End Property

    ''' <summary>
    ''' The name of the open database; empty until OpenDatabaseAsync succeeds.
    ''' </summary>
    Public ReadOnly Property DatabaseName As String = ""

    Public Overrides ReadOnly Property DatabaseDescription As New DatabaseDescription With {.DatabaseType = DatabaseDescription.DatabaseTypeEnum.MyriadDB5}

    ''' <summary>
    ''' True when the server is an Azure SQL server (its address ends database.windows.net).
    ''' </summary>
    Public ReadOnly Property IsDatabaseInAzure As Boolean

    Public ReadOnly Property IsDatabaseOpen As Boolean

    ''' <summary>
    ''' The connection string of the open database, with its catalogue set.
    ''' </summary>
    Public Function GetDatabaseConnectionString() As String
        Return _DatabaseConnectionString
    End Function

    ''' <summary>
    ''' A command on the connection (and transaction) with the given timeout in seconds; 0 keeps
    ''' the default.
    ''' </summary>
    Public Function CreateDatabaseCommand(sql As String, connection As SqlConnection, transaction As SqlTransaction, timeoutSeconds As Integer) As SqlCommand
        Dim command As New SqlCommand(sql, connection, transaction)
        If timeoutSeconds > 0 Then command.CommandTimeout = timeoutSeconds
        Return command
    End Function

#End Region

#Region "Column names"

    ''' <summary>
    ''' The Stations columns read into a StationInfo; each name is the column's.
    ''' </summary>
    Public Enum StationInfoProperties
        StationId
        StationName
        CallSign
        Tagline
        BRApiKey
        StationType
        StationReference
        IsEnabled
        IsVisible
        IsTrainingStation
        ParentStationId
        UseParentStationSettings
    End Enum

    ''' <summary>
    ''' The StationAttributes columns read into a StationAttribute; each name is the column's.
    ''' </summary>
    Public Enum StationAttributeProperties
        StationId
        ItemType
        AttributeType
        AttributeNumber
        Description
        Aliases
        BackColor
    End Enum

#End Region

#Region "Attribute lists"

    ''' <summary>
    ''' Sort key of an attribute in a list: its description without leading spaces and punctuation,
    ''' ignoring case, so "(Gold)" sorts with "Gold".
    ''' </summary>
    Public Shared Function CleanOrderBy(attribute As StationAttribute) As String
        Dim description = If(attribute?.Description, "")
        Return New String(description.SkipWhile(Function(c) Not Char.IsLetterOrDigit(c)).ToArray).ToLowerInvariant
    End Function

#End Region

#Region "Storage"

    Private _AdvertsStorage As Adverts.Storage
    Public ReadOnly Property AdvertsStorage As Adverts.Storage
        Get
            ' Created on first read, so a non-Nothing value is always returned.
            If _AdvertsStorage Is Nothing Then _AdvertsStorage = New Adverts.Storage(Me)
            Return _AdvertsStorage
        End Get
    End Property

    ''' <summary>
    ''' Adds rejected items to ScheduledRejectedItems inside the caller's connection and transaction.
    ''' With logItem, the rows belong to that log item (its reference, and its sequence base where an
    ''' item has none); an item without a station takes defaultStationId.
    ''' </summary>
    Friend Function WriteRejectedItems(items As List(Of Schedule.RejectedItem), connection As SqlConnection, transaction As SqlTransaction, Optional logItem As LogItem = Nothing, Optional defaultStationId As Integer = 0) As BooleanResult
        Try
            Using cmd As New SqlCommand("INSERT INTO [ScheduledRejectedItems] (StationId,LogReference,LogSequenceBase,ReferenceDateUtc,RuleNumber,RuleReason,PassNumber,MediaId,ItemType,RelatedItemId1,RelatedItemId2,RelatedDateUtc) " &
                                        "VALUES(@StationId,@LogReference,@LogSequenceBase,@ReferenceDateUtc,@RuleNumber,@RuleReason,@PassNumber,@MediaId,@ItemType,@RelatedItemId1,@RelatedItemId2,@RelatedDateUtc)", connection, transaction)
                For Each item In items
                    cmd.Parameters.Clear()
                    cmd.Parameters.Add("@StationId", SqlDbType.Int).Value = If(item.StationId <> 0, item.StationId, defaultStationId)
                    cmd.Parameters.Add("@LogReference", SqlDbType.Int).Value = If(logItem IsNot Nothing, logItem.Reference, item.LogReference)
                    cmd.Parameters.Add("@LogSequenceBase", SqlDbType.Int).Value = If(item.LogSequenceBase <> 0 OrElse logItem Is Nothing, item.LogSequenceBase, logItem.SequenceBase)
                    cmd.Parameters.Add("@ReferenceDateUtc", SqlDbType.DateTime).Value = If(item.ReferenceDateUtc.HasValue, CObj(item.ReferenceDateUtc.Value), DBNull.Value)
                    cmd.Parameters.Add("@RuleNumber", SqlDbType.Int).Value = CInt(item.RuleNumber)
                    cmd.Parameters.Add("@RuleReason", SqlDbType.Int).Value = If(item.RuleReason.HasValue, CObj(item.RuleReason.Value), DBNull.Value)
                    cmd.Parameters.Add("@PassNumber", SqlDbType.Int).Value = item.PassNumber
                    cmd.Parameters.Add("@MediaId", SqlDbType.Int).Value = item.MediaId
                    cmd.Parameters.Add("@ItemType", SqlDbType.Int).Value = CInt(item.ItemType)
                    cmd.Parameters.Add("@RelatedItemId1", SqlDbType.Int).Value = If(item.RelatedItemId1.HasValue, CObj(item.RelatedItemId1.Value), DBNull.Value)
                    cmd.Parameters.Add("@RelatedItemId2", SqlDbType.Int).Value = If(item.RelatedItemId2.HasValue, CObj(item.RelatedItemId2.Value), DBNull.Value)
                    cmd.Parameters.Add("@RelatedDateUtc", SqlDbType.DateTime).Value = If(item.RelatedDateUtc.HasValue, CObj(item.RelatedDateUtc.Value), DBNull.Value)
                    DatabaseMethods.ExecuteNonQueryRetry(cmd, 5, 250)
                Next
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function

    Private _AdvertBreaksStorage As AdvertBreaks.Storage
    Public ReadOnly Property AdvertBreaksStorage As AdvertBreaks.Storage
        Get
            If _AdvertBreaksStorage Is Nothing Then _AdvertBreaksStorage = New AdvertBreaks.Storage(Me)
            Return _AdvertBreaksStorage
        End Get
    End Property

    Private _OcpStorage As OCP.Storage
    Public ReadOnly Property OcpStorage As OCP.Storage
        Get
            If _OcpStorage Is Nothing Then _OcpStorage = New OCP.Storage(Me)
            Return _OcpStorage
        End Get
    End Property

#End Region

#Region "Opening and closing"

    ''' <summary>
    ''' Opens databaseName on the server: checks the connection, brings the lookup tables up to
    ''' date, reads the database settings and the stations, and makes the media library and the
    ''' play log. A full open also checks the item guids and starts housekeeping. False (after
    ''' reporting the error unless silent) when the database can't be opened.
    ''' </summary>
    Public Async Function OpenDatabaseAsync(databaseName As String, serverConnectionString As String, params As OpenDatabaseParams) As Task(Of Boolean)
        If params Is Nothing Then params = New OpenDatabaseParams(True, False)
        Dim silentMode = params.SilentMode
        EnterMethod2(Debug5, databaseName)

        If String.IsNullOrWhiteSpace(databaseName) OrElse String.IsNullOrWhiteSpace(serverConnectionString) Then
            ExitMethod2(Debug5, "No database or server")
            Return False
        End If

        Try
            Dim builder As New SqlConnectionStringBuilder(serverConnectionString) With {.InitialCatalog = databaseName}
            _ServerConnectionString = serverConnectionString
            ' GetNewDbConnection appends further keywords, so the string ends with ";".
            _DatabaseConnectionString = builder.ConnectionString.TrimEnd(";"c) & ";"
            _IsDatabaseInAzure = If(builder.DataSource, "").ToLowerInvariant.Contains("database.windows.net")

            Using connection = Await GetNewDbConnectionAsync(False)
                CheckExternalInfoTypesTable(connection, silentMode)
                CheckNoteTypesTable(connection, silentMode)
                CheckAttributeTypesTable(connection, silentMode)
                CheckMediaCustomFieldTypesTable(connection, silentMode)
                Await CheckStationsTableAsync(connection, silentMode)
                If params.FullOpen Then Await CheckTableGuidsAsync(connection, silentMode)

                Me.DatabaseSettings = New DatabaseSettings(Me)
                Me.DatabaseSettings.LoadSettings(connection)
            End Using
        Catch ex As Exception
            ReportError($"opening the database {databaseName}", ex, silentMode)
            _DatabaseConnectionString = ""
            ExitMethod2(Debug5, "Failed")
            Return False
        End Try

        _DatabaseName = databaseName
        DatabaseDescription.DBName = databaseName
        DatabaseDescription.DBConnect = _ServerConnectionString

        FillStations(silentMode)
        If Me.Media Is Nothing Then Me.Media = New MyriadMedia(Me)
        If Me.PlayLog Is Nothing Then Me.PlayLog = New MyriadPlayLog

        If params.FullOpen Then
            Await CheckMediaIdGuidsAsync(silentMode)
            StartHousekeepingTimer()
        End If

        _IsDatabaseOpen = True
        ExitMethod2(Debug5, "Success")
        Return True
    End Function

    ''' <summary>
    ''' Reads the database settings again from the open database, after they were written.
    ''' </summary>
    Public Async Function ReloadSettingsAsync(silentMode As Boolean) As Task(Of Boolean)
        Try
            Using connection = Await GetNewDbConnectionAsync(False)
                If Me.DatabaseSettings Is Nothing Then Me.DatabaseSettings = New DatabaseSettings(Me)
                Return Me.DatabaseSettings.LoadSettings(connection)
            End Using
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.CouldntOpenConnectionToDatabaseToReloadSettingsText, ex, silentMode)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stops housekeeping and forgets the connection; what was read stays until the next open.
    ''' </summary>
    Public Sub CloseDatabase()
        _HousekeepingTimer?.Dispose()
        _HousekeepingTimer = Nothing
        _IsDatabaseOpen = False
        _DatabaseConnectionString = ""
    End Sub

    Private _HousekeepingTimer As Timer

    ''' <summary>
    ''' Every hour, clears each station's rejected scheduling items older than the station keeps
    ''' its log entries (Scheduling.RemoveLogEntriesAfterDays).
    ''' </summary>
    Public Sub StartHousekeepingTimer()
        If _HousekeepingTimer IsNot Nothing Then Return
        _HousekeepingTimer = New Timer(Async Sub(state)
                                           Try
                                               For Each stationId In Stations.Keys.ToList
                                                   Dim settings = GetStationSettings(stationId, True)
                                                   If settings?.Scheduling Is Nothing OrElse Not settings.Scheduling.RemoveLogEntriesIsEnabled Then Continue For
                                                   Await PurgeRejectedItemsAsync(stationId, settings.Scheduling.RemoveLogEntriesAfterDays, Nothing)
                                               Next
                                           Catch ex As Exception
                                               ReportError("clearing old rejected items from the database", ex, True)
                                           End Try
                                       End Sub, Nothing, TimeSpan.FromMinutes(5), TimeSpan.FromHours(1))
    End Sub

#End Region

#Region "Station features"

    ''' <summary>
    ''' True when the station's enabler code has all the features; a station whose code can't be
    ''' read has none.
    ''' </summary>
    Public Async Function IsStationFeatureEnabledAsync(stationId As Integer, features As EnablerCodeFeaturesFlags) As Task(Of Boolean)
        Dim info = Await ReadStationEnablerCodeAsync(stationId, False, False, True)
        Return info IsNot Nothing AndAlso Not info.HasExpired AndAlso info.HasAllFeaturesEnabled(features)
    End Function

#End Region

End Class

''' <summary>
''' The station attribute types of the media library by the names the library screens use; each
''' has the number of its attribute type.
''' </summary>
Public Class StationAttributesDB
    Public Enum AttributeTypesEnum
        LibraryCategory = AttributeTypeInfo.AttributesTypeEnum.Category
        LibraryType = AttributeTypeInfo.AttributesTypeEnum.Type
        LibraryGender = AttributeTypeInfo.AttributesTypeEnum.Gender
        LibraryEra = AttributeTypeInfo.AttributesTypeEnum.Era
        LibraryEnergy = AttributeTypeInfo.AttributesTypeEnum.Energy
        LibraryTempo = AttributeTypeInfo.AttributesTypeEnum.Tempo
        LibraryTexture = AttributeTypeInfo.AttributesTypeEnum.Texture
        LibraryMood = AttributeTypeInfo.AttributesTypeEnum.Mood
        LibraryBurnout = AttributeTypeInfo.AttributesTypeEnum.Burnout
        LibraryTags = AttributeTypeInfo.AttributesTypeEnum.Tag
    End Enum
End Class
