' Holds and persists the music log export's settings, which are a single LogFilesLocation
' describing where log files go and how they are named. The settings round-trip as JSON under the
' key "loc". Credentials are encrypted only while serializing and are decrypted after loading, so
' this object holds them decrypted between calls. GetSettingsErrors checks the location before
' use. Summary previews the first filename that the location would produce for the current local
' time.
Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports Newtonsoft.Json

Namespace StationExports.PlayoutONE
Public Class PlayoutONEStationExportSettings
	Inherits StationExportSettingsBase


	Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.PlayoutONEMusicLogFile

	Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations

	Public Overrides ReadOnly Property ImageKey As String = "AiirBlueImage"

	Public Overrides ReadOnly Property Summary As String
		Get
			' Returns Nothing when the list is null, and also when it is empty, through
			' FirstOrDefault.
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
		' The order is encrypt, serialize, decrypt. The JSON gets encrypted credentials while this
		' object returns to decrypted values for continued use.
		LogFilesLocation.EncryptCredentials()
		Dim SettingsString As String = JsonConvert.SerializeObject(New InternalSettings() With {.FilesLocation = LogFilesLocation})
		LogFilesLocation.DecryptCredentials()
		Return SettingsString
	End Function

	Public Overrides Function SetFromSettingsString(settings As String) As BooleanResult
		Try
			' A JSON string without "loc" keeps the InternalSettings default location. A parse
			' failure is caught and returned as a failed result before LogFilesLocation is
			' replaced.
			Dim Temp As InternalSettings = JsonConvert.DeserializeObject(Of InternalSettings)(settings)
			LogFilesLocation = Temp.FilesLocation
			LogFilesLocation.DecryptCredentials()
			' Summary is derived from LogFilesLocation, so listeners are told it changed after the
			' swap.
			NotifyPropertyChanged(NameOf(Summary))
			Return BooleanResult.TrueResult
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function

	Public Overrides Function GetSettingsErrors() As String
		If LogFilesLocation Is Nothing Then Return My.Resources.DatabaseResources.NoFileLocationsHaveBeenSetForExportText
		LogFilesLocation.ValidateSettings()

		' A filename needs at least one non-blank part among prefix, date format and suffix.
		If String.IsNullOrWhiteSpace(LogFilesLocation.Prefix) AndAlso String.IsNullOrWhiteSpace(LogFilesLocation.FilenameFormat) AndAlso String.IsNullOrWhiteSpace(LogFilesLocation.Suffix) Then Return My.Resources.DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText

		' Reports the first problem found as message text, and Nothing means valid. Each location
		' type requires its own fields, and any other type is reported as unsupported.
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
		' New settings default to local files with the .dpl suffix and treat the media field as an
		' external reference.
		LogFilesLocation = New GaldeLio.MyriadDatabaseCore6.LogFilesLocation With {
			.Suffix = ".dpl",
		    .LocationType = LogFilesLocation.LocationTypeEnum.Files,
			.MediaFieldIsExternalReference = True
		}
	End Sub

	''' <summary>
	''' The wrapper gives the JSON a single short "loc" property, keeping the stored string
	''' independent of this class's other members.
	''' </summary>
	Private Class InternalSettings
		<JsonProperty(PropertyName:="loc")>
		Public FilesLocation As LogFilesLocation

		Public Sub New()
			FilesLocation = New GaldeLio.MyriadDatabaseCore6.LogFilesLocation With {.Suffix = ".dpl", .MediaFieldIsExternalReference = True}
		End Sub
	End Class
End Class
End Namespace
