Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Namespace StationExports.Myriad

    ''' <summary>
    ''' Settings for exporting logs over a direct database connection rather than to files. They
    ''' hold a connect-by-profile switch, a profile name, a database name and a destination station
    ''' id, and persist them as JSON through GetSettingsString and SetFromSettingsString.
    ''' </summary>
    Public Class MyriadDatabaseStationExportSettings
        Inherits StationExportSettingsBase

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.MyriadDatabaseStation
        Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportDirectConnection
        Public Overrides ReadOnly Property ImageKey As String = "LogoGreen300Image"

        ''' <summary>
        ''' Builds a one-line description for display. The database and station parts appear only
        ''' when a database name is set. The profile part appears only when the profile differs from
        ''' the default "Profile1". For example, database "Main", station 3 and profile "Profile1"
        ''' give just the database and station texts. The result is trimmed so leading or trailing
        ''' spaces from the resource formats are dropped.
        ''' </summary>
        Public Overrides ReadOnly Property Summary As String
            Get
                Dim result As String = ""
                ' In Visual Basic, Nothing compares equal to "", so this is true only for a
                ' non-empty name.
                If DatabaseName > "" Then
                    result &= String.Format(My.Resources.DatabaseResources.Database0Text, DatabaseName)
                    result &= String.Format(My.Resources.DatabaseResources.StationColon0Text, DestinationStationId)
                End If
                ' A Nothing profile does not equal "Profile1", so it still adds a profile part,
                ' formatted with Nothing.
                If Not String.Equals(ProfileName, "Profile1") Then
                    result &= String.Format(My.Resources.DatabaseResources.Profile0Text, ProfileName)
                End If
                Return result.Trim()
            End Get
        End Property

        Private _ConnectByProfile As Boolean = True
        Public Property ConnectByProfile As Boolean
            Get
                Return _ConnectByProfile
            End Get
            Set(value As Boolean)
                ' Raises a change only when the value really changes. Summary is not notified here
                ' because Summary does not read this flag.
                If Not _ConnectByProfile.Equals(value) Then _ConnectByProfile = value : NotifyPropertyChanged("ConnectByProfile")
            End Set
        End Property
        Private _ProfileName As String = "Profile1"
        Public Property ProfileName As String
            Get
                Return _ProfileName
            End Get
            Set(value As String)
                ' Summary is notified as well because the Summary text depends on the profile
                ' name. When the stored value is Nothing, the assignment and notifications always
                ' run, even if the new value is also Nothing.
                If _ProfileName Is Nothing OrElse Not _ProfileName.Equals(value) Then _ProfileName = value : NotifyPropertyChanged("ProfileName") : NotifyPropertyChanged("Summary")
            End Set
        End Property
        Private _DatabaseName As String
        Public Property DatabaseName As String
            Get
                Return _DatabaseName
            End Get
            Set(value As String)
                If _DatabaseName Is Nothing OrElse Not _DatabaseName.Equals(value) Then _DatabaseName = value : NotifyPropertyChanged("DatabaseName") : NotifyPropertyChanged("Summary")
            End Set
        End Property
        Private _DestinationStationId As Integer = 0
        Public Property DestinationStationId As Integer
            Get
                Return _DestinationStationId
            End Get
            Set(value As Integer)
                ' Summary is notified because the station id appears in the Summary text.
                If Not _DestinationStationId.Equals(value) Then _DestinationStationId = value : NotifyPropertyChanged("DestinationStationId") : NotifyPropertyChanged("Summary")
            End Set
        End Property

        ''' <summary>
        ''' Serializes the backing fields rather than the properties, so no change notifications
        ''' fire. The JSON keys are the short names declared on InternalSettings.
        ''' </summary>
        Public Overrides Function GetSettingsString() As String
            Return JsonConvert.SerializeObject(New InternalSettings() With {
                              .ConnectByProfile = _ConnectByProfile,
                              .ProfileName = _ProfileName,
                              .DatabaseName = _DatabaseName,
                              .DestinationStationId = _DestinationStationId
                              })
        End Function

        ''' <summary>
        ''' Any deserialization or assignment error is caught and returned as a failed result
        ''' instead of being thrown. Keys missing from the JSON keep InternalSettings' defaults
        ''' ("Profile1", True, 0). A JSON "null" yields Nothing, and reading from it fails and is
        ''' reported the same way.
        ''' </summary>
        Public Overrides Function SetFromSettingsString(ByVal settings As String) As BooleanResult
            Try
                Dim s As InternalSettings = JsonConvert.DeserializeObject(Of InternalSettings)(settings)
                ' Going through the public setters raises a change for each value that differs.
                ' Summary is raised once more afterwards, so listeners refresh even when nothing
                ' changed.
                ConnectByProfile = s.ConnectByProfile
                ProfileName = s.ProfileName
                DatabaseName = s.DatabaseName
                DestinationStationId = s.DestinationStationId
                NotifyPropertyChanged("Summary")
                Return BooleanResult.TrueResult
            Catch ex As Exception
                Return New BooleanResult(ex)
            End Try
        End Function

        ''' <summary>
        ''' These settings are never reported as invalid; the empty string means no errors.
        ''' </summary>
        Public Overrides Function GetSettingsErrors() As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' The JSON shape used for persistence. Its property initialisers supply the defaults for
        ''' keys absent from stored settings.
        ''' </summary>
        Private Class InternalSettings
            <JsonProperty(PropertyName:="conProfile")> Public Property ConnectByProfile As Boolean = True
            <JsonProperty(PropertyName:="profile")> Public Property ProfileName As String = "Profile1"
            <JsonProperty(PropertyName:="database")> Public Property DatabaseName As String
            <JsonProperty(PropertyName:="sId")> Public Property DestinationStationId As Integer = 0
        End Class


    End Class

    ''' <summary>
    ''' Turns grouped log items into advert-log text. Only advert items whose status is Good are
    ''' written, using one reusable ScheduledLogFile that is guarded by a lock.
    ''' </summary>
    Public Class MyriadAdvertLogFileStationExport
        Inherits StationExportBase

        Private ReadOnly _ExportSettings As MyriadAdvertLogFileStationExportSettings
        Public Overrides ReadOnly Property Settings As IStationExportSettings
            Get
                Return _ExportSettings
            End Get
        End Property

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.MyriadAdvertLogFile

        ''' <summary>
        ''' Created lazily on first use and reused for later calls. Because several calls may share
        ''' it, every use happens inside the lock, and it is emptied both before and after writing.
        ''' </summary>
        Private _ScheduledLogFile As ScheduledLogFile
        Private ReadOnly _ScheduledLogFileLock As New Object

        ''' <summary>
        ''' In a Boolean function, Return Nothing yields False, so a missing location means
        ''' local-time filenames.
        ''' </summary>
        Public Overrides Function ExportAsUtc() As Boolean
            If _ExportSettings.LogFilesLocation Is Nothing Then Return Nothing
            Return _ExportSettings.LogFilesLocation.UseUTCForFilenames
        End Function

        ''' <summary>
        ''' The Finally block clears the shared ScheduledLogFile even after a Return, so no items
        ''' carry over into the next call. A Nothing result from the writer becomes an empty
        ''' StringResult. A thrown exception is reported and wrapped in the returned result.
        ''' </summary>
        Protected Overrides Function GenerateTextContentsForGroupedItems(ByVal logItems As List(Of LogItem)) As StringResult
            SyncLock _ScheduledLogFileLock
                ' The external-reference flag is read only when the instance is first created, so
                ' later changes to that setting do not reach the cached instance.
                If _ScheduledLogFile Is Nothing Then _ScheduledLogFile = New ScheduledLogFile(Nothing, Nothing, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference)
                _ScheduledLogFile.ClearItems()
                ' Set on every call so that a change to the UTC option takes effect on the next
                ' export.
                _ScheduledLogFile.TreatLogFileTimesAsUtc = ExportAsUtc()
                For Each li In logItems
                    ' Items of any other type, or with any other status, are skipped silently.
                    If li.ItemType = MyriadItemTypes.AdvertLogItem AndAlso li.ItemStatus = LogItemStatusEnum.Good Then
                        _ScheduledLogFile.AddLogItem(li, False, False, True)
                    End If
                Next

                Try
                    Dim advertResults As StringResult = _ScheduledLogFile.WriteLogItemsToString(False, ScheduledLogFile.SaveLogFileTypeEnum.MyriadAdvertLog)
                    If advertResults Is Nothing Then
                        Return New StringResult()
                    Else
                        Return advertResults
                    End If
                Catch ex As Exception
                    Return New StringResult(___BRDebug.ReportError("writing the log items to a string", ex, True, False), ex)
                Finally
                    _ScheduledLogFile.ClearItems()

                End Try

            End SyncLock
        End Function

        ''' <summary>
        ''' Chooses how exported items are split into files, based on the filename date pattern.
        ''' "yyyyMMddHH" contains "H", so it gives Hours. "yyyyMMdd" gives Days. An empty pattern
        ''' gives AllInOne. The test is a plain substring check, so any "h" in the pattern counts.
        ''' </summary>
        Protected Overrides Function GetSplitBy() As SplitByEnum
            Dim format = _ExportSettings?.LogFilesLocation?.FilenameFormat
            If String.IsNullOrWhiteSpace(format) Then Return SplitByEnum.AllInOne
            If format.Contains("h") OrElse format.Contains("H") Then Return SplitByEnum.Hours
            Return SplitByEnum.Days
        End Function

        Public Sub New(ByVal database As MyriadDatabase, ByVal settings As MyriadAdvertLogFileStationExportSettings, ByVal progress As ProgressItem)
            MyBase.New(database, progress)
            _ExportSettings = settings
        End Sub

    End Class

    ''' <summary>
    ''' Turns grouped log items into main-log text. Unlike the advert export, every item is written.
    ''' The output format is chosen from the filename the settings would produce for the current
    ''' time.
    ''' </summary>
    Public Class MyriadMainLogFileStationExport
        Inherits StationExportBase

        Private ReadOnly _ExportSettings As MyriadMainLogFileStationExportSettings
        Public Overrides ReadOnly Property Settings As IStationExportSettings
            Get
                Return _ExportSettings
            End Get
        End Property

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.MyriadMainLogFile

        Private _ScheduledLogFile As ScheduledLogFile
        Private ReadOnly _ScheduledLogFileLock As New Object

        ''' <summary>
        ''' An empty suffix needs no extra item data. A suffix whose extension is ".mmlj", in any
        ''' case, is checked before the external-reference flag and so takes precedence over it.
        ''' Path.GetExtension(".mmlj") is ".mmlj", so a bare suffix matches too.
        ''' </summary>
        Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
            If String.IsNullOrWhiteSpace(_ExportSettings?.LogFilesLocation?.Suffix) Then
                Return Nothing
            ElseIf Path.GetExtension(_ExportSettings.LogFilesLocation.Suffix).ToLower() = ".mmlj" Then
                Return &HFFFF&
            ElseIf _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference Then
                Return LogItemAdditionalInfoEnum.CartNumber
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function ExportAsUtc() As Boolean
            If _ExportSettings.LogFilesLocation Is Nothing Then Return Nothing
            Return _ExportSettings.LogFilesLocation.UseUTCForFilenames
        End Function

        Protected Overrides Function GenerateTextContentsForGroupedItems(ByVal logItems As List(Of LogItem)) As StringResult
            SyncLock _ScheduledLogFileLock
                ' As in the advert export, the external-reference flag is fixed when the shared
                ' instance is first created.
                If _ScheduledLogFile Is Nothing Then _ScheduledLogFile = New ScheduledLogFile(Nothing, Nothing, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference)
                _ScheduledLogFile.ClearItems()
                _ScheduledLogFile.TreatLogFileTimesAsUtc = ExportAsUtc()
                For Each li In logItems
                    _ScheduledLogFile.AddLogItem(li, False, False, True)
                Next
                ' This filename is used only to pick the log file type from its name. It is
                ' Nothing when GetFilenames returns Nothing.
                Dim firstFilename As String = _ExportSettings.LogFilesLocation.GetFilenames(Date.UtcNow)?.FirstOrDefault()

                Try
                    Dim results As StringResult = _ScheduledLogFile.WriteLogItemsToString(False, _ScheduledLogFile.GetLogFileType(firstFilename))
                    If results Is Nothing Then
                        Return New StringResult()
                    Else
                        Return results
                    End If
                Catch ex As Exception
                    Return New StringResult(___BRDebug.ReportError("writing the log items to a string", ex, True), ex)
                Finally
                    ' Clears the shared instance on every path out of the Try, including the
                    ' Return statements.
                    _ScheduledLogFile.ClearItems()

                End Try

            End SyncLock
        End Function

        Protected Overrides Function GetSplitBy() As SplitByEnum
            Dim format = _ExportSettings?.LogFilesLocation?.FilenameFormat
            If String.IsNullOrWhiteSpace(format) Then Return SplitByEnum.AllInOne
            If format.Contains("h") OrElse format.Contains("H") Then Return SplitByEnum.Hours
            Return SplitByEnum.Days
        End Function

        Public Sub New(ByVal database As MyriadDatabase, ByVal settings As MyriadMainLogFileStationExportSettings, ByVal progress As ProgressItem)
            MyBase.New(database, progress)
            _ExportSettings = settings
        End Sub

    End Class

    ''' <summary>
    ''' File-based settings for the advert log export. They wrap a single LogFilesLocation, which is
    ''' persisted as JSON with its credentials encrypted.
    ''' </summary>
    Public Class MyriadAdvertLogFileStationExportSettings
        Inherits StationExportSettingsBase

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.MyriadAdvertLogFile
        Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations Or StationExportSupportedFeaturesFlags.LogExportSupportsUtc

        ''' <summary>
        ''' Shows the first filename that would be produced now, followed by markers for the
        ''' external-reference and UTC options, for example "adverts.log / Media Ext Reference /
        ''' UTC".
        ''' </summary>
        Public Overrides ReadOnly Property Summary As String
            Get
                Dim result = LogFilesLocation.GetLogFilenames(Date.Now, False)?.FirstOrDefault()
                If LogFilesLocation.MediaFieldIsExternalReference Then result &= " / Media Ext Reference"
                If LogFilesLocation.UseUTCForFilenames Then result &= " / UTC"
                Return result
            End Get
        End Property

#Region "IStationExportSettings methods"

        ''' <summary>
        ''' Credentials are encrypted in place only while serializing, so the stored JSON holds the
        ''' encrypted form. They are then decrypted again so the live object stays usable.
        ''' </summary>
        Public Overrides Function GetSettingsString() As String
            LogFilesLocation.EncryptCredentials()
            Dim result As String = JsonConvert.SerializeObject(New InternalSettings() With {
                              .FilesLocation = LogFilesLocation
                                    })
            LogFilesLocation.DecryptCredentials()
            Return result
        End Function

        ''' <summary>
        ''' Replaces the whole location with the deserialized one. If the "loc" key is missing,
        ''' InternalSettings' default location is used. Decryption reverses the encryption applied
        ''' in GetSettingsString.
        ''' </summary>
        Public Overrides Function SetFromSettingsString(ByVal settings As String) As BooleanResult
            Try
                Dim s As InternalSettings = JsonConvert.DeserializeObject(Of InternalSettings)(settings)
                LogFilesLocation = s.FilesLocation
                LogFilesLocation.DecryptCredentials()
                Me.NotifyPropertyChanged("Summary")
                Return BooleanResult.TrueResult
            Catch ex As Exception
                Return New BooleanResult(ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns the first problem found, or Nothing when the settings are usable. The checks run
        ''' in a fixed order: a missing location, then no filename parts at all, then the fields
        ''' each location type needs.
        ''' </summary>
        Public Overrides Function GetSettingsErrors() As String
            If LogFilesLocation Is Nothing Then
                Return My.Resources.DatabaseResources.NoFileLocationsHaveBeenSetForExportText
            Else
                LogFilesLocation.ValidateSettings()
                ' A filename needs at least one of prefix, date pattern or suffix; an all-blank
                ' set is rejected.
                If String.IsNullOrWhiteSpace(LogFilesLocation.Prefix) AndAlso String.IsNullOrWhiteSpace(LogFilesLocation.FilenameFormat) AndAlso String.IsNullOrWhiteSpace(LogFilesLocation.Suffix) Then
                    Return My.Resources.DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText
                Else
                    Select Case LogFilesLocation.LocationType
                        Case LogFilesLocation.LocationTypeEnum.FTP
                            If String.IsNullOrWhiteSpace(LogFilesLocation.FtpHost) OrElse String.IsNullOrWhiteSpace(LogFilesLocation.FtpUsername) Then
                                Return My.Resources.DatabaseResources.YouMustEnterFtpHostUsernameToExportLogFilesToText
                            End If

                        Case LogFilesLocation.LocationTypeEnum.Files
                            If String.IsNullOrWhiteSpace(LogFilesLocation.FirstFilePath) Then
                                Return My.Resources.DatabaseResources.YouMustEnterPathToExportLogFilesToText
                            End If

                        ' The login check comes before the folder check, so an account with no
                        ' folder gets the folder message.
                        Case LogFilesLocation.LocationTypeEnum.Dropbox
                            If String.IsNullOrWhiteSpace(LogFilesLocation.AccountEmail) Then
                                Return My.Resources.DatabaseResources.YouMustLoginToDropboxToExportLogFilesToDropboxText
                            ElseIf String.IsNullOrWhiteSpace(LogFilesLocation.DropboxPath) Then
                                Return My.Resources.DatabaseResources.YouMustSelectDropboxFolderToExportLogFilesToText
                            End If

                        ' Any location type other than FTP, Files or Dropbox is reported as
                        ' unsupported.
                        Case Else
                            Return String.Format(My.Resources.DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, LogFilesLocation.LocationType.ToString())
                    End Select
                End If
            End If

            Return Nothing
        End Function

#End Region

        Public Sub New()
            ' Defaults to local files with a ".log" suffix and a ".rec" related suffix.
            LogFilesLocation = New LogFilesLocation With {.Suffix = ".log", .RelatedSuffix = ".rec", .LocationType = LogFilesLocation.LocationTypeEnum.Files}
        End Sub

        ''' <summary>
        ''' The JSON shape used for persistence. Its constructor supplies the location used when
        ''' stored settings omit "loc".
        ''' </summary>
        Private Class InternalSettings

            <JsonProperty(PropertyName:="loc")> Public FilesLocation As LogFilesLocation

            Public Sub New()
                FilesLocation = New LogFilesLocation With {.Suffix = ".log", .RelatedSuffix = ".rec"}
            End Sub

        End Class

    End Class

End Namespace
