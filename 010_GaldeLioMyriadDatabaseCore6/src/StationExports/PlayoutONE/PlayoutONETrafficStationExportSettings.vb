' Holds and persists the traffic log export's settings as a single LogFilesLocation that controls
' file destination, naming and media id style. Settings are stored as JSON under "loc", with
' credentials encrypted only during serialization and decrypted on load. GetSettingsErrors must
' return Nothing before the location can be relied on. Summary shows the first filename the
' location gives for the current local time. Defaults differ from the music export only in the
' .tpl suffix.
Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports Newtonsoft.Json

Namespace StationExports.PlayoutONE
Public Class PlayoutONETrafficStationExportSettings
	Inherits StationExportSettingsBase

	Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.PlayoutONETrafficLogFile

	Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations

	Public Overrides ReadOnly Property Summary As String
		Get
			' A null or empty filename list yields Nothing, so the summary stays blank when no
			' name can be built.
			Dim Filenames As List(Of String) = LogFilesLocation.GetLogFilenames(Date.Now, False)
			If Filenames Is Nothing Then Return Nothing
			Return Filenames.FirstOrDefault()
		End Get
	End Property

	Public Overrides ReadOnly Property HelpUrl As String
		Get
			Return "https://help.example/MSProPOO"
		End Get
	End Property

	Public Overrides Function GetSettingsString() As String
		' Encrypts, serializes, then decrypts, so only the stored string carries encrypted
		' credentials and this object keeps working values.
		LogFilesLocation.EncryptCredentials()
		Dim SettingsString As String = JsonConvert.SerializeObject(New InternalSettings() With {.FilesLocation = LogFilesLocation})
		LogFilesLocation.DecryptCredentials()
		Return SettingsString
	End Function

	Public Overrides Function SetFromSettingsString(settings As String) As BooleanResult
		Try
			' A parse error is caught and returned as a failed result before LogFilesLocation is
			' touched. Input without "loc" keeps the InternalSettings default.
			Dim Temp As InternalSettings = JsonConvert.DeserializeObject(Of InternalSettings)(settings)
			LogFilesLocation = Temp.FilesLocation
			LogFilesLocation.DecryptCredentials()
			' Summary is computed from LogFilesLocation, so a change is raised after it is
			' replaced.
			NotifyPropertyChanged(NameOf(Summary))
			Return BooleanResult.TrueResult
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function

	Public Overrides Function GetSettingsErrors() As String
		If LogFilesLocation Is Nothing Then Return My.Resources.DatabaseResources.NoFileLocationsHaveBeenSetForExportText
		LogFilesLocation.ValidateSettings()

		' At least one of prefix, date format or suffix must be non-blank, or no filename could be
		' formed.
		If String.IsNullOrWhiteSpace(LogFilesLocation.Prefix) AndAlso String.IsNullOrWhiteSpace(LogFilesLocation.FilenameFormat) AndAlso String.IsNullOrWhiteSpace(LogFilesLocation.Suffix) Then Return My.Resources.DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText

		' Returns the first missing field for the chosen location type. Any type outside FTP,
		' Files and Dropbox is rejected as unsupported.
		Select Case LogFilesLocation.LocationType
			Case LogFilesLocation.LocationTypeEnum.FTP
				If String.IsNullOrWhiteSpace(LogFilesLocation.FtpHost) OrElse String.IsNullOrWhiteSpace(LogFilesLocation.FtpUsername) Then Return My.Resources.DatabaseResources.YouMustEnterFtpHostUsernameToExportLogFilesToText

			Case LogFilesLocation.LocationTypeEnum.Files
				If String.IsNullOrWhiteSpace(LogFilesLocation.FirstFilePath) Then Return My.Resources.DatabaseResources.YouMustEnterPathToExportLogFilesToText

			Case LogFilesLocation.LocationTypeEnum.Dropbox
				If String.IsNullOrWhiteSpace(LogFilesLocation.AccountEmail) Then Return My.Resources.DatabaseResources.YouMustLoginToDropboxToExportLogFilesToDropboxText
				If String.IsNullOrWhiteSpace(LogFilesLocation.DropboxPath) Then Return My.Resources.DatabaseResources.YouMustSelectDropboxFolderToExportLogFilesToText

			Case Else
				Return String.Format(My.Resources.DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, LogFilesLocation.LocationType.ToString)
		End Select

		Return Nothing
	End Function

	Public Sub New()
		' Defaults are local files, the .tpl suffix and the media field used as an external
		' reference.
		LogFilesLocation = New GaldeLio.MyriadDatabaseCore6.LogFilesLocation With {
			.Suffix = ".tpl",
			.LocationType = LogFilesLocation.LocationTypeEnum.Files,
			.MediaFieldIsExternalReference = True
		}
	End Sub

	''' <summary>
	''' Maps the location to the short JSON key "loc". Its constructor's .tpl default applies when
	''' the stored string lacks that key.
	''' </summary>
	Private Class InternalSettings
		<JsonProperty(PropertyName:="loc")>
		Public FilesLocation As LogFilesLocation

		Public Sub New()
			FilesLocation = New GaldeLio.MyriadDatabaseCore6.LogFilesLocation With {.Suffix = ".tpl", .MediaFieldIsExternalReference = True}
		End Sub
	End Class
End Class
End Namespace
