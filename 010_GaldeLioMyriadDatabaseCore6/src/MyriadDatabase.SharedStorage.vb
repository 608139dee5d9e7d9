' Keeps shared, per-station state for the database front end and opens SQL Server connections to
' read and write it. Every query opens its own connection through GetNewDbConnection and disposes
' it when done. Station settings and playout logs are cached in dictionaries keyed by station id,
' created on first request under a lock and then shared. GetStationSettings may fill the station
' list first, and creating a playout log goes through the settings cache. Other methods read and
' write the on-air controller columns of the Stations table, add missing default custom field
' types, and raise LogActionEvent for history entries; the parameterless constructor runs the
' license check that the other constructor chains to.
Imports System.Text
Imports System.ComponentModel
Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Data.Common
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6.LogFunctions
Imports System.Data.SqlClient
Imports System.Windows
Imports GaldeLio.MyriadDatabaseCore6.Playlist
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngineResources
Imports DbCoreShared

''' <summary>
''' MyriadDatabase class holds the objects shared by front end components such as Media, Stations, Locations ... 
''' </summary>
Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

    Friend ReadOnly MetricsWatcher As New ObjectWatcher(Me)

    ''' <summary>
    ''' Base connection string used by GetNewDbConnection, which appends
    ''' "MultipleActiveResultSets=True;" straight onto it, so a non-empty value must end with ';'
    ''' for that option to parse. ReadOnAirController returns Nothing while this is blank or
    ''' whitespace.
    ''' </summary>
    Private _DatabaseConnectionString As String = ""
    Private _ServerConnectionString As String = ""
    Private _UseSqlDependency As Boolean = True

    ''' <summary>
    ''' Makes sure every value of MediaFieldDefaultTypesEnum has a row in MediaCustomFieldTypes.
    ''' Existing rows are read on a separate connection by ReadMediaCustomFieldTypes, and missing
    ''' ones are inserted on the supplied connection. That connection must already be open, because
    ''' ExecuteNonQuery does not open it.
    ''' </summary>
    Private Function CheckMediaCustomFieldTypesTable(connection As SqlConnection, silentMode As Boolean) As Boolean
        EnterMethod()
        If connection Is Nothing Then
            ExitMethod("No Connection supplied")
            Return False
        End If
        Try
            Dim customFieldTypes As List(Of MediaCustomFieldType) = ReadMediaCustomFieldTypes()
            ' One command is reused for every insert. Its parameters are created once with
            ' placeholder values and are given new values on each pass of the loop.
            Using dbCommand As New SqlCommand("INSERT INTO [MediaCustomFieldTypes] ([FieldType], [Description]) VALUES(@FieldType,@Description)", connection)
                dbCommand.Parameters.Add("@FieldType", SqlDbType.Int).Value = 0
                dbCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = ""
                ' Each enum value is checked against the FieldType values already read. For
                ' example, if the table holds types 0 and 2 and the enum defines 0, 1 and 2, only
                ' type 1 is inserted, with GetEnumDescription supplying its description text.
                For Each defaultType As MediaFieldDefaultTypesEnum In [Enum].GetValues(GetType(MediaFieldDefaultTypesEnum))
                    If Not customFieldTypes.Any(Function(customFieldType) customFieldType.FieldType = defaultType) Then
                        dbCommand.Parameters("@FieldType").Value = defaultType
                        dbCommand.Parameters("@Description").Value = EnumFunctions.GetEnumDescription(defaultType)
                        Try
                            dbCommand.ExecuteNonQuery()
                        Catch ex As Exception
                            ' A failed insert is reported and the loop moves on to the next
                            ' default type, so one bad row does not stop the others.
                            ReportError(String.Format(My.Resources.DatabaseResources.AddingMediacustomfieldType0ToDatabaseText, EnumFunctions.GetEnumDescription(defaultType)), ex, silentMode)
                        End Try
                    End If
                Next
            End Using
            ' Reached even when some inserts failed, so True means the check ran, not that every
            ' default row now exists.
            ExitMethod("Success")
            Return True
        Catch ex As Exception
            ' Covers failures before the loop. This includes ReadMediaCustomFieldTypes returning
            ' Nothing, because calling Any on Nothing throws and lands here, giving False.
            ReportError(My.Resources.DatabaseResources.CreatingQueryToReadMediacustomfieldtypesFromDatabaseText, ex, silentMode)
            ExitMethod("Failed To read")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ReadMediaCustomFieldTypes on a worker thread.
    ''' </summary>
    Public Function ReadMediaCustomFieldTypesAsync() As Task(Of List(Of MediaCustomFieldType))
        ' Runs the same read on a thread-pool thread, so the task's result is also Nothing on any
        ' failure.
        Return Task.Run(Function() ReadMediaCustomFieldTypes())
    End Function

    ''' <summary>
    ''' Returns every row ordered by FieldType ascending. An empty list means the query succeeded
    ''' but found no rows, while Nothing means something failed, so callers must test for Nothing
    ''' before using the list.
    ''' </summary>
    Public Function ReadMediaCustomFieldTypes() As List(Of MediaCustomFieldType)
        Try
            Using dbConnection As SqlConnection = GetNewDbConnection()
                Try
                    Dim customFieldTypes As New List(Of MediaCustomFieldType)
                    ' The ORDER BY column is a fixed literal, so the formatted SQL contains no
                    ' outside input.
                    Dim safeSql As String = String.Format("SELECT * FROM [MediaCustomFieldTypes] ORDER BY {0} ASC", "FieldType")
                    Using dbCommand As New SqlCommand(safeSql.ToString, dbConnection)
                        ' Reader errors return Nothing, so the caller never gets a partial list.
                        ' Nothing is also returned when the connection or command cannot be
                        ' created.
                        Try
                            Using dbReader As SqlDataReader = dbCommand.ExecuteReader()
                                While dbReader.Read
                                    ' Missing or NULL columns fall back to defaults: FieldType 0,
                                    ' an empty description, and Nothing for FieldValueType, which
                                    ' for an enum becomes its zero value.
                                    Dim customFieldType As New MediaCustomFieldType(DatabaseMethods.SafeItem(Of Integer)(dbReader, "FieldType", 0), DatabaseMethods.SafeItem(dbReader, "Description", ""), DatabaseMethods.SafeItem(Of MediaFieldValueTypeEnum)(dbReader, "FieldValueType", Nothing))
                                    customFieldTypes.Add(customFieldType)
                                End While
                            End Using
                        Catch ex As Exception
                            Return Nothing
                        End Try
                    End Using
                    Return customFieldTypes
                Catch ex As Exception
                    Return Nothing
                End Try
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Open a new connection to the Myriad database
    ''' </summary>
    ''' <param name="allowMultipleActiveResultsSets">True when the connection will be doing multiple reads from the database that need to be open at the same time</param>
    Public Function GetNewDbConnection(Optional allowMultipleActiveResultsSets As Boolean = False) As SqlConnection
        ' IIf returns an Object, and the & operator turns it back into text. For example,
        ' "...;Integrated Security=True;" becomes "...;Integrated
        ' Security=True;MultipleActiveResultSets=True;". The connection is returned already open,
        ' and the caller owns it and must dispose it, as every caller here does with Using.
        Dim dbConnection As New SqlConnection(_DatabaseConnectionString & IIf(allowMultipleActiveResultsSets, "MultipleActiveResultSets=True;", ""))
        Try
            dbConnection.Open()
            Return dbConnection
        Catch ex As Exception
            ' Opening failures are rethrown to the caller with their stack intact, unlike the read
            ' methods in this class, which catch and report errors themselves.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stays empty (no value) until the first successful read of the server version, then caches
    ''' the answer for the life of this instance.
    ''' </summary>
    Private _IsSqlServerSql14OrHigher As Boolean?

    ''' <summary>
    ''' True when the database server is SQL Server 2017 (version 14) or later, so queries may use
    ''' STRING_AGG. Read from the server once and then remembered.
    ''' </summary>
    Public ReadOnly Property IsSqlServerSql14OrHigher As Boolean
        Get
            ' The check is not locked, so two threads arriving together may both query the server.
            ' Both would store the same result. If the connection fails, the exception leaves the
            ' getter and the value stays unset, so the next call tries again.
            If Not _IsSqlServerSql14OrHigher.HasValue Then
                Using dbConnection = GetNewDbConnection()
                    ' ServerVersion is a dotted string that Version can parse. For example,
                    ' "14.00.3015" gives Major 14 and so True, while "13.00.5026" gives 13 and so
                    ' False.
                    _IsSqlServerSql14OrHigher = New Version(dbConnection.ServerVersion).Major >= 14
                End Using
            End If
            Return _IsSqlServerSql14OrHigher.Value
        End Get
    End Property

#Region "Stations - storage for Stations collection (index=stationId)"
    ''' <summary>
    ''' Collection of all the Stations in the Myriad Database 
    ''' Note: Accessed by multiple threads
    ''' </summary>
    Private _Stations As New Dictionary(Of Integer, StationInfo)
#End Region

    ''' <summary>
    ''' Dictionary of Enabler IDs for each Station.
    ''' Key is Station.StationID
    ''' Value is the enabler code info
    ''' Description: only use this cache for reading. If any enabler codes are changed, then the program should be closed and restarted to clear the cache.
    ''' Note: Accessed by multiple threads
    ''' </summary>
    Private ReadOnly _StationEnablerCodeCache As New ConcurrentDictionary(Of Integer, Stations.StationEnablerCodeInfo)

    ''' <summary>
    ''' Defines the types of media that a station is broadcasting or is to broadcast
    ''' </summary>
    Private ReadOnly _StationCharacteristicStats As New Dictionary(Of Integer, StationAttributeStats)


    ''' <summary>
    ''' Hides the base Media member. The setter links the new media object back to this database and
    ''' raises a change notification on every assignment, even when the same object is assigned
    ''' again.
    ''' </summary>
    Public Shadows Property Media As MyriadMedia
        Get
            Return _MyriadMedia
        End Get
        Set(value As MyriadMedia)
            _MyriadMedia = value

            If _MyriadMedia IsNot Nothing Then
                _MyriadMedia.MyriadDatabase = Me
            End If

            NotifyPropertyChanged("Media")
        End Set
    End Property
    Private _MyriadMedia As MyriadMedia
    ''' <summary>
    ''' The suite's public data service, as this database uses it (artist group collections).
    ''' </summary>
    Public ReadOnly Property PublicData As MyriadPublicData
        Get
            ' The public data object is created on first access and kept. This is not locked, so
            ' concurrent first reads could each create one.
            If _PublicData Is Nothing Then _PublicData = New MyriadPublicData(Me)
            Return _PublicData
        End Get
    End Property
    Private _PublicData As MyriadPublicData
    ''' <summary>
    ''' Returns the same backing field as Media, so assigning Media also changes what base-class
    ''' code sees here.
    ''' </summary>
    Public Overrides ReadOnly Property MediaBasic As Media.IMedia
        Get
            Return _MyriadMedia
        End Get
    End Property


#Region "SharedStationSettings - storage for StationSettings collection (index=stationId)"
    ''' <summary>
    ''' Collection of the StationSettings for all the Stations accessed by multiple threads
    ''' wrap reads and writes in a Synclock(_SharedStationSettingsLock) statement
    ''' </summary>
    Private ReadOnly _SharedStationSettingsLock As New Object
    ''' <summary>
    ''' Collection of the StationSettings for all the Stations
    ''' wrap access in a Synclock(_SharedStationSettingsLock) statement
    ''' </summary>
    Private ReadOnly _SharedStationSettingsDictionary As New Dictionary(Of Integer, StationSettings)
#End Region

    ''' <summary>
    ''' Get the StationSettings belonging to this station
    ''' Do not overwrite the stationSettings.PlayoutLog as it is shared by other notification accessors (such as log tabs also use the StationSettings)
    ''' </summary>
    Public Overrides Function GetStationSettings(stationId As Integer, silentMode As Boolean) As StationSettings
        ' The whole lookup-or-create runs under the settings lock, so concurrent first requests
        ' for a station create only one shared instance. Negative ids are never cached and return
        ' Nothing.
        SyncLock _SharedStationSettingsLock
            If _SharedStationSettingsDictionary.ContainsKey(stationId) = True Then : Return _SharedStationSettingsDictionary.Item(stationId)
            Else
                If stationId < 0 Then Return Nothing 'if we do not know the station
                Dim stationInfo As StationInfo = Nothing
                If Not Stations.TryGetValue(stationId, stationInfo) Then
                    ' An unknown station id triggers one reload of the station list. Settings are
                    ' then created whether or not the reload found the station.
                    FillStations(silentMode)                'stations must be filled before settings can be initialized
                    Stations.TryGetValue(stationId, stationInfo)
                End If
                ' Runs while this thread still holds _SharedStationSettingsLock.
                ' InitialiseStationSettings takes the same lock again, which SyncLock allows for
                ' the thread that already owns it.
                Return InitialiseStationSettings(stationId, silentMode)
            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' A known station reads its values from its FamilySettingsStationId, so stations in one family
    ''' share a source row, but each station id still gets its own cached instance. If the read
    ''' fails, the error is reported and the instance is still cached and returned without database
    ''' values.
    ''' </summary>
    Private Function InitialiseStationSettings(stationId As Integer, silentMode As Boolean) As StationSettings
        EnterMethod2(Debug5, "")
        Dim settingsStationId = stationId    'by default the settings station is the one we want
        Dim stationInfo As StationInfo = Nothing
        If Stations.TryGetValue(stationId, stationInfo) Then
            settingsStationId = stationInfo.FamilySettingsStationId
        End If
        Dim newStationSettings As New StationSettings(Me, stationId)     'Note that each database may have different site specific settings
        Try
            Using dbConnection As SqlConnection = GetNewDbConnection()
                If dbConnection IsNot Nothing Then
                    newStationSettings.ReadSettings(dbConnection, settingsStationId, silentMode)
                End If
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToReadStationSettingsForStationIdFromDatabaseText, stationId), ex, silentMode)
        End Try
        SyncLock _SharedStationSettingsLock
            Try
                ' Dictionary.Add throws on a duplicate key. In that case the failure is reported,
                ' and the new instance is returned to the caller but not stored. Calls from
                ' GetStationSettings hold the lock across the check and the add, so they do not
                ' reach this case.
                _SharedStationSettingsDictionary.Add(stationId, newStationSettings)
            Catch ex As Exception
                ReportError(String.Format(My.Resources.DatabaseResources.StoringStationSettingsForStationIdInMemoryText, stationId), ex, silentMode)
            End Try
        End SyncLock
        ExitMethod2(Debug5, "")
        Return newStationSettings
    End Function
    ''' <summary>
    ''' Builds a fresh StationSettings that is neither cached nor shared, so changing it does not
    ''' affect other users. Errors are reported silently and come back inside the ObjectResult as a
    ''' message plus the exception, instead of being thrown.
    ''' </summary>
    Public Function ReadStationSettings(stationId As Integer) As ObjectResult(Of StationSettings)
        EnterMethod2(Debug5, "")
        Dim settingsStationId = stationId    'by default the settings station is the one we want
        Dim stationInfo As StationInfo = Nothing
        If Stations.TryGetValue(stationId, stationInfo) Then
            settingsStationId = stationInfo.FamilySettingsStationId
        End If
        Try
            Dim newStationSettings As New StationSettings(Me, stationId)     'Note that each database may have different site specific settings
            Using dbConnection As SqlConnection = GetNewDbConnection()
                If dbConnection IsNot Nothing Then
                    newStationSettings.ReadSettings(dbConnection, settingsStationId, True)
                End If
            End Using
            Return New ObjectResult(Of StationSettings)(newStationSettings)
        Catch ex As Exception
            Dim errorMessage As String = ReportError(String.Format("getting a connection to read the Station Settings for Station ID {0} from the database", stationId), ex, True)
            Return New ObjectResult(Of StationSettings)(errorMessage, ex)
        Finally
            ExitMethod2(Debug5, "")
        End Try
    End Function
    ''' <summary>
    ''' Rereads an already cached instance in place, so every holder of that shared object sees the
    ''' new values. It returns True when the station has nothing cached, the result of ReadSettings
    ''' otherwise, and False when the connection fails.
    ''' </summary>
    Public Function RefreshStationSettings(stationId As Integer, silentMode As Boolean) As Boolean
        Dim newStationSettings As StationSettings = Nothing       '_MyriadPlayLog, MediaEngineSettings, Media_StationSettings.StationSettings
        SyncLock _SharedStationSettingsLock
            If Not _SharedStationSettingsDictionary.TryGetValue(stationId, newStationSettings) Then
                Return True     'if it doesnt exist, we do not need to refresh settings
            End If
        End SyncLock
        Try
            Using dbConnection As SqlConnection = GetNewDbConnection
                If dbConnection IsNot Nothing Then
                    ' The read runs outside the lock and uses the instance's own
                    ' SettingsStationId, so a station keeps reading from the settings station it
                    ' was first created with.
                    Return newStationSettings.ReadSettings(dbConnection, newStationSettings.SettingsStationId, silentMode)
                End If
            End Using
            newStationSettings = Nothing
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.RefreshingStationSettingsFromDatabaseForStationText, stationId), ex, silentMode)
        End Try
        Return False
    End Function

#Region "SharedPlayoutLog - storage for PlayoutLog collection (index=stationId)"
    ''' <summary>
    ''' - Collection of the PlayoutLog or notifications for all the Stations accessed by multiple threads
    ''' - index is stationId
    ''' </summary>
    Private ReadOnly _SharedPlayoutLogDictionary As New Dictionary(Of Integer, MyriadLog)
#End Region

    ''' <summary>
    ''' Locks on the dictionary object itself, not on the settings lock. Unlike GetStationSettings,
    ''' a station missing from Stations returns Nothing here instead of triggering a reload.
    ''' </summary>
    Public Overrides Function GetSharedPlayoutLog(stationId As Integer, silentMode As Boolean) As MyriadLog
        SyncLock _SharedPlayoutLogDictionary
            If _SharedPlayoutLogDictionary.ContainsKey(stationId) = True Then : Return _SharedPlayoutLogDictionary.Item(stationId)
            Else
                If stationId < 0 Then Return Nothing 'if we do not know the station
                Dim stationInfo As StationInfo = Nothing
                If Not Stations.TryGetValue(stationId, stationInfo) Then Return Nothing
                ' The log is created and started while the dictionary lock is held, so a slow
                ' Startup makes callers for every station wait.
                Return InitialisePlayoutLog(stationId, silentMode)
            End If
        End SyncLock
    End Function
    Private Function InitialisePlayoutLog(stationId As Integer, silentMode As Boolean) As MyriadLog
        ' Takes the settings lock while the playout-log lock is already held. Code elsewhere must
        ' not take these two locks in the opposite order, or two threads could each wait on the
        ' other.
        Dim thisStationSettings = GetStationSettings(stationId, silentMode)

        Dim stationInfo As StationInfo = Nothing
        If Not Stations.TryGetValue(stationId, stationInfo) Then
            stationInfo = New StationInfo With {.StationId = stationId}
        End If
        Dim playoutLog As New MyriadLog(Me, stationInfo, thisStationSettings, MediaEngineSettings)
        ' The database's LocationId is copied onto the on-air control before Startup runs, so the
        ' startup code already sees the right location.
        If playoutLog.OnAirControl IsNot Nothing Then playoutLog.OnAirControl.LocationId = LocationId
        playoutLog.Startup(silentMode)
        ' The log is stored only after Startup returns. If Startup throws, nothing is cached and
        ' the exception reaches the caller.
        _SharedPlayoutLogDictionary.Add(stationId, playoutLog)
        Return playoutLog
    End Function
    ''' <summary>
    ''' Builds a new, unshared log on every call, without caching it. Unlike GetSharedPlayoutLog, an
    ''' id missing from Stations still works, using a StationInfo that holds only the id.
    ''' </summary>
    Public Function GetPlayoutLog(stationId As Integer, silentMode As Boolean) As MyriadLog
        Dim thisStationSettings = GetStationSettings(stationId, silentMode)

        Dim stationInfo As StationInfo = Nothing
        If Not Stations.TryGetValue(stationId, stationInfo) Then
            stationInfo = New StationInfo With {.StationId = stationId}
        End If
        Dim newPlayoutLog As New MyriadLog(Me, stationInfo, thisStationSettings, MediaEngineSettings)
        If newPlayoutLog.OnAirControl IsNot Nothing Then
            newPlayoutLog.OnAirControl.LocationId = LocationId
        End If
        newPlayoutLog.Startup(silentMode)
        Return newPlayoutLog
    End Function
#Region "PlayLog - property and storage for MyriadPlayLog (no index required)"
    Public Property PlayLog() As MyriadPlayLog
        Get
            Return _MyriadPlayLog
        End Get
        Private Set(value As MyriadPlayLog)
            ' The setter acts only when no log is held yet or the new value differs by Equals. It
            ' links the log back to this database and then raises PlayLog.
            If _MyriadPlayLog Is Nothing OrElse Not _MyriadPlayLog.Equals(value) Then
                _MyriadPlayLog = value
                If _MyriadPlayLog IsNot Nothing Then
                    _MyriadPlayLog.MyriadDatabase = Me
                End If
                NotifyPropertyChanged("PlayLog")
            End If
        End Set
    End Property
    Private _MyriadPlayLog As MyriadPlayLog
#End Region
#Region "NotificationManager - property and storage for NotificationManager (no index required)"
    Public Property NotificationManager() As Notifications.Manager
        Get
            Return _NotificationManager
        End Get
        Private Set(value As Notifications.Manager)
            ' Same change test as PlayLog: the notification is raised only when no manager is held
            ' yet or the new value differs.
            If _NotificationManager Is Nothing OrElse Not _NotificationManager.Equals(value) Then
                _NotificationManager = value
                NotifyPropertyChanged("NotificationManager")
            End If
        End Set
    End Property
    Private _NotificationManager As Notifications.Manager
#End Region

    ''' <summary>
    ''' Product name passed to both the evaluation dialog and the license install form.
    ''' </summary>
    Private Const PRODUCT_NAME As String = "BR.MyriadDatabaseCore6"
    ''' <summary>
    ''' Shared across all instances, so design-time users are prompted at most once for each license
    ''' context, not once per instance.
    ''' </summary>
    Private Shared _lastDesignContext As LicenseContext
    Private _WritingSplitGroupsInProgress As Boolean = False
    ''' <summary>
    ''' Set to True at the end of every construction, so only the first instance created in the
    ''' process runs the runtime license check.
    ''' </summary>
    Private Shared _licenseChecked As Boolean

    Public Sub New()
        'designer started
        If ComponentModel.LicenseManager.CurrentContext.UsageMode = LicenseUsageMode.Designtime Then
            If Not ComponentModel.LicenseManager.IsLicensed(GetType(MyriadDatabase)) Then
                'only prompt once for each design context (so if it is the same context, do not ask again)
                If ComponentModel.LicenseManager.CurrentContext IsNot _lastDesignContext Then
                    Dim license As EncryptedLicense = Nothing
                    ' Loops until one of three things happens. A license is installed, the user
                    ' chooses Exit (which throws LicenseException so construction fails), or the
                    ' user chooses ShowTool (which leaves the loop without a license). Closing the
                    ' install form without a license shows the evaluation dialog again.
                    While license Is Nothing
                        Dim monitor As EvaluationMonitor = New RegistryEvaluationMonitor("MDB6CoreEvaluationPassword")
                        Dim result As EvaluationDialogResult = New EvaluationDialog(monitor, PRODUCT_NAME).ShowDialog()
                        If result = EvaluationDialogResult.Exit Then Throw New LicenseException(GetType(MyriadDatabase), Me, "GaldeLio DB Component Not Licensed")
                        If result = EvaluationDialogResult.ShowTool Then Exit While
                        If result = EvaluationDialogResult.InstallLicense Then
                            Dim installForm As EncryptedLicenseInstallForm = New EncryptedLicenseInstallForm()
                            license = installForm.ShowDialog(New DBCoreLicenseProvider(), license, PRODUCT_NAME)
                        End If
                    End While
                    ' The context is recorded only when the loop ends without throwing, so an Exit
                    ' leaves the next construction free to prompt again.
                    _lastDesignContext = ComponentModel.LicenseManager.CurrentContext
                End If
            End If
        Else 'runtime
            If Not _licenseChecked AndAlso Not ComponentModel.LicenseManager.IsLicensed(GetType(MyriadDatabase)) Then
                ' At run time an unlicensed component only shows this message, and construction
                ' still continues.
                MessageBox.Show(My.Resources.GeneralResources.UnlicensedApplicationText, My.Resources.DatabaseResources.UnlicensedMyriadDatabaseComponentErrorText, MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        End If
        _licenseChecked = True
    End Sub

    Public Sub New(mediaEngineSettings As MediaEngineSettings, fileLocations As SharedSettings.FileLocationsClass, directoryDatabase As DirectoryDatabase)
        ' Chaining to the parameterless constructor runs the license check before any settings are
        ' stored.
        Me.New() 'do licensing;
        EnterMethod2(Debug5, "")
        Me.MediaEngineSettings = mediaEngineSettings
        Me.FileLocations = fileLocations
        Me.DirectoryDatabase = directoryDatabase
        ExitMethod2(Debug5, "")
    End Sub

    ''' <summary>
    ''' Returns Nothing on any error, a populated object when the station row exists, and an empty
    ''' OnAirControllerInformation when no Stations row matches the id.
    ''' </summary>
    Public Function ReadOnAirController(stationId As Integer, silentMode As Boolean) As OnAirControllerInformation
        If String.IsNullOrWhiteSpace(_DatabaseConnectionString) Then Return Nothing
        EnterMethod(Debug5, String.Format("stationId: {0}", stationId))
        Try
            Using dbConnection As SqlConnection = GetNewDbConnection()
                Dim safeSql As New StringBuilder("SELECT Stations.OnAirControllerLocationId, Stations.OnAirControllerQaeMode, Stations.OnAirControllerLockLevel, Stations.OnAirControllerLastUpdatedUtc, Locations.LocationName, " & _
                                                "Locations.NetworkName as LocationNetworkName,Locations.SoftwareType as LocationSoftwareType")
                ' A LEFT OUTER JOIN keeps the station row when its controller location has no
                ' Locations row. In that case LocationName and LocationNetworkName read as
                ' Nothing, and LocationSoftwareType falls back to Playout.
                safeSql.AppendLine(" FROM Stations LEFT OUTER JOIN Locations ON Stations.OnAirControllerLocationId = Locations.LocationID")
                safeSql.AppendLine(" WHERE StationId=@stationId")
                Using dbCommand As New SqlCommand(safeSql.ToString, dbConnection)
                    dbCommand.Parameters.AddWithValue("@stationId", stationId)
                    Try
                        Dim onAirControllerInfo As New OnAirControllerInformation
                        ' The read goes through the shared retry helper instead of calling
                        ' ExecuteReader directly.
                        Using dbReader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(dbCommand, 5, 250)
                            If dbReader.Read Then
                                onAirControllerInfo = New OnAirControllerInformation With {
                                    .OnAirControllerLocationId = DatabaseMethods.SafeItem(Of Integer)(dbReader, "OnAirControllerLocationId", 0),
                                    .OnAirControllerQaeMode = DatabaseMethods.SafeItem(Of QaeModeEnum)(dbReader, "OnAirControllerQaeMode", QaeModeEnum.Standby),
                                    .LocationName = DatabaseMethods.SafeItem(dbReader, "LocationName", CType(Nothing, String)),
                                    .LocationNetworkName = DatabaseMethods.SafeItem(dbReader, "LocationNetworkName", CType(Nothing, String)),
                                    .LocationSoftwareType = DatabaseMethods.SafeItem(Of LocationInfo.SoftwareTypeEnum)(dbReader, "LocationSoftwareType", LocationInfo.SoftwareTypeEnum.Playout),
                                    .OnAirControllerLockLevel = DatabaseMethods.SafeItem(Of LockLevelEnum)(dbReader, "OnAirControllerLockLevel", LockLevelEnum.ReleaseImmediately),
                                    .OnAirControllerLastUpdatedUtc = DatabaseMethods.SafeItem(Of DateTime)(dbReader, "OnAirControllerLastUpdatedUtc", DateTime.MinValue)
                                }
                                Append(String.Format("Found controller id: '{0}'", onAirControllerInfo.OnAirControllerLocationId), Debug5, DebugIndent.None)
                            End If
                        End Using
                        ExitMethod("Success")
                        Return onAirControllerInfo
                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.ReadingOnAirControllerForStationIdFromDatabaseText, stationId), ex, silentMode)
                        ExitMethod("Failed to open connection")
                        Return Nothing
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ' Covers failures while opening the connection or building the SQL, and is reported
            ' with an extra False argument that the reader-failure path does not pass.
            ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadOnAirControllerForStationIdText, stationId), ex, silentMode, False)
            ExitMethod("Failed to open connection")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the UPDATE changes at least one row. An unknown station id changes
    ''' none, which is reported as not written and gives False.
    ''' </summary>
    Public Function WriteOnAirController(stationId As Integer, locationId As Integer, controllerQaeMode As QaeModeEnum, lockLevel As LockLevelEnum, silentMode As Boolean) As Boolean
        Try
            Using dbConnection As SqlConnection = GetNewDbConnection()
                Try
                    Using dbCommand As New SqlCommand("UPDATE Stations SET OnAirControllerLocationId=@OnAirControllerLocationId," & _
                                                      "OnAirControllerQaeMode=@OnAirControllerQaeMode," & _
                                                      "OnAirControllerLockLevel=@OnAirControllerLockLevel, " & _
                                                      " OnAirControllerLastUpdatedUtc=GETUTCDATE() WHERE StationId=@StationId", dbConnection)
                        dbCommand.Parameters.AddWithValue("@StationId", stationId)
                        dbCommand.Parameters.AddWithValue("@OnAirControllerLocationId", locationId)
                        dbCommand.Parameters.AddWithValue("@OnAirControllerQaeMode", controllerQaeMode)
                        dbCommand.Parameters.AddWithValue("@OnAirControllerLockLevel", lockLevel)
                        Try
                            If DatabaseMethods.ExecuteNonQueryRetry(dbCommand, 5, 250) > 0 Then     'when on air, all systems are notified from the NotifyNowPlaying
                                Return True
                            End If
                            ReportError(My.Resources.DatabaseResources.TakingOnAirControlText, My.Resources.DatabaseResources.OnAirControlInfoWasNotWrittenToDatabaseText, silentMode)
                        Catch ex As Exception
                            ReportError(String.Format(My.Resources.DatabaseResources.UpdatingOnAirControllerInfoInDatabaseForStationIdText, stationId), ex, silentMode, False)
                        End Try
                    End Using
                Catch ex As Exception
                    ReportError(String.Format(My.Resources.DatabaseResources.CreatingInstructionToUpdateOnAirControllerForStationIdToDatabaseText, stationId), ex, silentMode, True)
                End Try
            End Using
        Catch ex As Exception
            ReportError(Nothing, String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToWriteNewOnAirControllerForStationIdText, stationId), ex, silentMode, False)
        End Try
        Return False
    End Function

    Public Function GetDirectoryEventDatabaseStation(stationId As Integer) As String
        ' Builds the directory key as the database name, a colon, and the station id in invariant
        ' format. For example, database "Main" and id 12 give "Main:12", while a negative id gives
        ' "Main:".
        Return DatabaseName & ":" & If(stationId >= 0, ModGeneral.ToInvariantString(stationId), "")
    End Function
    ''' <summary>
    ''' Fills in the missing event time and DatabaseStation on the caller's event object itself,
    ''' then raises LogActionEvent. A Nothing event is ignored.
    ''' </summary>
    Public Overloads Sub LogActionToHistory(newEvent As Directory6.EventItem, stationId As Integer)
        If newEvent Is Nothing Then Return
        ' An unset DateTime equals Nothing, that is DateTime.MinValue, so only events without a
        ' time get the current UTC time.
        If newEvent.EventDateUtc = Nothing Then newEvent.EventDateUtc = DateTime.UtcNow
        If String.IsNullOrWhiteSpace(newEvent.DatabaseStation) Then
            newEvent.DatabaseStation = GetDirectoryEventDatabaseStation(stationId)
        End If
        RaiseEvent LogActionEvent(Me, newEvent)
    End Sub
    ''' <summary>
    ''' The Obsolete attribute is marked as an error, so any code that calls this overload fails to
    ''' compile. It trims notes, treating Nothing as empty, and stamps the current UTC time, but
    ''' sets no DatabaseStation.
    ''' </summary>
    <Obsolete("Use a different overload instead", True)>
    Public Overloads Sub LogActionToHistory(appAreaId As SecurityLogging.AppAreaIdsEnum, eventId As Integer, stationName As String, ByRef dateTime1Utc As DateTime, ByRef dateTime2Utc As DateTime, notes As String, isSystemEvent As Boolean, status As Directory6.DirectoryEventStatusEnum)
        Dim newEvent = New Directory6.EventItem(appAreaId, eventId, stationName, dateTime1Utc, dateTime2Utc, (If(notes, "")).Trim, status)
        newEvent.EventDateUtc = DateTime.UtcNow
        newEvent.IsSystemEvent = isSystemEvent
        RaiseEvent LogActionEvent(Me, newEvent)
    End Sub
    ''' <summary>
    ''' Also marked obsolete as an error. It differs from the overload above only in leaving
    ''' IsSystemEvent at its default.
    ''' </summary>
    <Obsolete("Use a different overload including stationId", True)>
    Public Overloads Sub LogActionToHistory(appAreaId As SecurityLogging.AppAreaIdsEnum, eventId As Integer, stationName As String, ByRef dateTime1Utc As DateTime, ByRef dateTime2Utc As DateTime, notes As String, status As Directory6.DirectoryEventStatusEnum)
        Dim newEvent = New Directory6.EventItem(appAreaId, eventId, stationName, dateTime1Utc, dateTime2Utc, (If(notes, "")).Trim, status)
        newEvent.EventDateUtc = DateTime.UtcNow
        RaiseEvent LogActionEvent(Me, newEvent)
    End Sub
End Class
