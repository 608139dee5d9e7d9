' Holds, persists and validates the settings for the EncoDAD file export, which all sit in one
' LogFilesLocation. GetSettingsString and SetFromSettingsString round-trip that location as JSON
' under the key "loc". Credentials are encrypted just before serialization and decrypted again
' afterwards and after loading, so the JSON text holds the encrypted form. GetSettingsErrors
' returns the first problem it finds as a resource message, or Nothing when the location can be
' used.
Imports GaldeLio.Common6
Imports Newtonsoft.Json

Namespace StationExports.EncoDAD
Public Class EncoDADStationExportSettings
	Inherits StationExportSettingsBase

	''' <summary>
	''' This is the JSON shape. If "loc" is absent, the constructor default is kept; if "loc" is
	''' null, FilesLocation becomes Nothing, the DecryptCredentials call throws, and the Catch
	''' returns a failed result.
	''' </summary>
	Private Class InternalSettings
		<JsonProperty("loc")>
		Public FilesLocation As LogFilesLocation

		Public Sub New()
			FilesLocation = New LogFilesLocation With {
					.Suffix = ".log",
					.MediaFieldIsExternalReference = True
			}
		End Sub
	End Class


	Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.EncoDADFile
	''' <summary>
	''' Advertises file-location export and UTC filename support to callers of SupportedFeatures.
	''' </summary>
	Private _SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations Or StationExportSupportedFeaturesFlags.LogExportSupportsUtc

	Private _ImageKey As String = "EncoDadImage"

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

	Public Overrides ReadOnly Property HelpUrl As String
		Get
			Return "https://vendor.example/MSProEnco"
		End Get
	End Property

	Public Overrides ReadOnly Property Summary As String
		Get
			' The first name generated for the current time is shown. A Nothing list gives
			' Nothing, and an empty list also gives Nothing through FirstOrDefault.
			Dim filenames As List(Of String) = Me.LogFilesLocation.GetLogFilenames(Date.Now, False)
			If filenames Is Nothing Then
				Return Nothing
			Else
				Return filenames.FirstOrDefault()
			End If
		End Get
	End Property

	Public Overrides Function GetSettingsString() As String
		' Encrypting first means the serialized text never carries the plain credentials.
		' Decrypting straight afterwards leaves this object usable for the export itself.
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

			' This replaces the whole location, so constructor defaults survive only where the
			' JSON carries them.
			Me.LogFilesLocation = internalSettings.FilesLocation
			Me.LogFilesLocation.DecryptCredentials()

			' Summary is derived from LogFilesLocation, so bound views are told to re-read it
			' after a load.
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

		' With prefix, date format and suffix all blank, no filename could be formed.
		If String.IsNullOrWhiteSpace(Me.LogFilesLocation.Prefix) AndAlso String.IsNullOrWhiteSpace(Me.LogFilesLocation.FilenameFormat) AndAlso String.IsNullOrWhiteSpace(Me.LogFilesLocation.Suffix) Then
			Return My.Resources.DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText
		End If

		' If no name comes back, filename is Nothing. VB compares Nothing as an empty string, so
		' the length check is skipped.
		Dim filename As String = Me.LogFilesLocation.GetLogFilenames(Date.Now, False)?.FirstOrDefault()
		If filename > "" Then
			'Especially for this software - 8 char filename, 3 char ext, but we can't add the ext to the new beginning filename, as it'll require a prefix
			Dim filenameToCheck As String = System.IO.Path.GetFileNameWithoutExtension(filename)

			' GetFileNameWithoutExtension strips only the last extension, so "ABCDEFGHI.log" (9
			' characters) is rejected and "ABCDEFGH.log" passes.
			If filenameToCheck.Length > 8 Then
				Return My.Resources.DatabaseResources.EncoDadOnlyAllowsFilesUpTo8CharactersLongFollowedByFileExtensionText
			End If
		End If

		' Each location type needs its own fields. Any other type yields the unsupported-type
		' message naming that type.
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
			Case LogFilesLocation.LocationTypeEnum.Dropbox
				' The Dropbox login is checked before the folder, so a missing login is reported
				' first.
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

		' Unlike the InternalSettings default, a new instance also sets the location type to
		' Files.
		Me.LogFilesLocation = New LogFilesLocation With {
			.Suffix = ".log",
			.LocationType = LogFilesLocation.LocationTypeEnum.Files,
			.MediaFieldIsExternalReference = True
		}
	End Sub

End Class
End Namespace
