' Holds, persists and validates the settings for the main log file export, kept in one
' LogFilesLocation with a ".mml" suffix by default. The location round-trips as JSON under "loc".
' Credentials are encrypted only around serialization and decrypted after saving and after
' loading. GetSettingsErrors reports the first missing piece for the chosen location type, or
' Nothing. Unlike the EncoDAD settings, it has no filename length limit and does not turn on the
' media external reference flag by default.
Imports GaldeLio.Common6
Imports Newtonsoft.Json

Namespace StationExports.Myriad
Public Class MyriadMainLogFileStationExportSettings
	Inherits StationExportSettingsBase


	''' <summary>
	''' The JSON wrapper's constructor gives a ".mml" suffix, which remains when "loc" is missing
	''' from the text.
	''' </summary>
	Private Class InternalSettings
		<JsonProperty("loc")>
		Public FilesLocation As LogFilesLocation

		Public Sub New()
			FilesLocation = New LogFilesLocation With {
					.Suffix = ".mml"
				}
		End Sub
	End Class

	Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.MyriadMainLogFile
	Private _SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations Or StationExportSupportedFeaturesFlags.LogExportSupportsUtc

	Private _ImageKey As String = "LogoGreen300Image"


	Public Overrides ReadOnly Property ExportType As StationExportTypeEnum
		Get
			Return _ExportType
		End Get
	End Property

	Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags
		Get
			Return _SupportedFeatures
		End Get
	End Property

	Public Overrides ReadOnly Property ImageKey As String
		Get
			Return _ImageKey
		End Get
	End Property

	''' <summary>
	''' Tags are appended in a fixed order, for example "name.mml / Media Ext Reference / UTC". If
	''' no filename is generated, VB concatenation treats Nothing as empty, giving just " / UTC".
	''' </summary>
	Public Overrides ReadOnly Property Summary As String
		Get
			Dim filename As String = Me.LogFilesLocation.GetLogFilenames(Date.Now, False)?.FirstOrDefault()
			If Me.LogFilesLocation.MediaFieldIsExternalReference Then
				filename &= " / Media Ext Reference"
			End If
			If Me.LogFilesLocation.UseUTCForFilenames Then
				filename &= " / UTC"
			End If
			Return filename
		End Get
	End Property

	Public Overrides Function GetSettingsString() As String
		' Serialization sees the encrypted credentials, and decryption afterwards restores plain
		' values for use in this object.
		Me.LogFilesLocation.EncryptCredentials()

		Dim internalSettings As New InternalSettings() With {
			.FilesLocation = Me.LogFilesLocation
		}
		Dim settings As String = JsonConvert.SerializeObject(internalSettings)

		Me.LogFilesLocation.DecryptCredentials()

		Return settings
	End Function

	Public Overrides Function SetFromSettingsString(settings As String) As BooleanResult
		Try
			Dim internalSettings As InternalSettings = JsonConvert.DeserializeObject(Of InternalSettings)(settings)

			' The loaded location replaces the current one completely. A null "loc" makes
			' DecryptCredentials throw, which is returned as a failed BooleanResult.
			Me.LogFilesLocation = internalSettings.FilesLocation
			Me.LogFilesLocation.DecryptCredentials()

			' This tells bound views to refresh Summary, whose text depends on the newly loaded
			' location.
			NotifyPropertyChanged("Summary")

			Return BooleanResult.TrueResult()
		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try
	End Function

	Public Overrides Function GetSettingsErrors() As String
		If Me.LogFilesLocation Is Nothing Then
			Return My.Resources.DatabaseResources.NoFileLocationsHaveBeenSetForExportText
		End If

		Me.LogFilesLocation.ValidateSettings()

		' At least one filename part must be present, or no name could be built.
		If String.IsNullOrWhiteSpace(Me.LogFilesLocation.Prefix) AndAlso String.IsNullOrWhiteSpace(Me.LogFilesLocation.FilenameFormat) AndAlso String.IsNullOrWhiteSpace(Me.LogFilesLocation.Suffix) Then
			Return My.Resources.DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText
		End If
		' Each location type checks only the fields it needs. FTP requires both host and username.
		Select Case Me.LogFilesLocation.LocationType
			Case LogFilesLocation.LocationTypeEnum.FTP
				If String.IsNullOrWhiteSpace(Me.LogFilesLocation.FtpHost) OrElse String.IsNullOrWhiteSpace(Me.LogFilesLocation.FtpUsername) Then
					Return My.Resources.DatabaseResources.YouMustEnterFtpHostUsernameToExportLogFilesToText
				Else
					Return Nothing
				End If
			Case LogFilesLocation.LocationTypeEnum.Files
				If String.IsNullOrWhiteSpace(Me.LogFilesLocation.FirstFilePath) Then
					Return My.Resources.DatabaseResources.YouMustEnterPathToExportLogFilesToText
				Else
					Return Nothing
				End If
			' The Dropbox login is checked before the folder choice, so a missing login is
			' reported first.
			Case LogFilesLocation.LocationTypeEnum.Dropbox
				If String.IsNullOrWhiteSpace(Me.LogFilesLocation.AccountEmail) Then
					Return My.Resources.DatabaseResources.YouMustLoginToDropboxToExportLogFilesToDropboxText
				ElseIf String.IsNullOrWhiteSpace(Me.LogFilesLocation.DropboxPath) Then
					Return My.Resources.DatabaseResources.YouMustSelectDropboxFolderToExportLogFilesToText
				Else
					Return Nothing
				End If
			Case Else
				Return String.Format(My.Resources.DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, Me.LogFilesLocation.LocationType.ToString)
		End Select
	End Function

	Public Sub New()

		' New instances default to local file output with the ".mml" suffix, leaving the media and
		' UTC flags at their defaults.
		Me.LogFilesLocation = New LogFilesLocation With {
			.Suffix = ".mml",
			.LocationType = LogFilesLocation.LocationTypeEnum.Files
		}
	End Sub

End Class

End Namespace
