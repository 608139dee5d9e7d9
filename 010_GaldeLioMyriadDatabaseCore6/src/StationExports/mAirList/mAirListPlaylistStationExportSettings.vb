' Holds the settings for the playlist export as a single LogFilesLocation, stored as JSON under
' the key loc. Credentials are encrypted only while the object is being serialized and are
' decrypted again on both save and load, so the in-memory copy stays usable. GetSettingsErrors
' returns Nothing when the settings are usable, or the first problem found as a message. The
' defaults write daily .txt files to a local path, with media given as external references.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports Newtonsoft.Json

Namespace StationExports.mAirList

  Public Class mAirListPlaylistStationExportSettings
    Inherits StationExportSettingsBase

    Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.mAirListPlaylistFile
    Public Overrides ReadOnly Property ExportType As StationExportTypeEnum
      Get
        Return _ExportType
      End Get
    End Property

    Private _SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations
    Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags
      Get
        Return _SupportedFeatures
      End Get
    End Property

    Private _ImageKey As String = "mAirListImage"
    Public Overrides ReadOnly Property ImageKey As String
      Get
        Return _ImageKey
      End Get
    End Property

    Public Overrides ReadOnly Property Summary As String
      Get
        ' Summary shows the first filename the location would produce for the current local time;
        ' it returns Nothing if no list is returned.
        Dim filenames = LogFilesLocation.GetLogFilenames(Date.Now, False)
        If filenames Is Nothing Then Return Nothing

        Return filenames.FirstOrDefault
      End Get
    End Property

    Public Overrides Function GetSettingsString() As String
      'Some items may not be encrypted. Lets ensure they are before we serialize to the database.
      LogFilesLocation.EncryptCredentials()

      Dim serializedSettings = JsonConvert.SerializeObject(New InternalSettings() With {.FilesLocation = LogFilesLocation})
      LogFilesLocation.DecryptCredentials()
      Return serializedSettings
    End Function

    Public Overrides Function SetFromSettingsString(settings As String) As BooleanResult
      Try
        ' Any failure here, such as malformed JSON or a JSON null that leaves parsedSettings
        ' empty, is caught below and returned as a failed result instead of being thrown.
        Dim parsedSettings As InternalSettings = JsonConvert.DeserializeObject(Of InternalSettings)(settings)
        Me.LogFilesLocation = parsedSettings.FilesLocation
        Me.LogFilesLocation.DecryptCredentials()
        ' Summary depends on LogFilesLocation, so bindings are told it changed after a load.
        NotifyPropertyChanged(NameOf(Summary))
        Return BooleanResult.TrueResult()
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

    Public Overrides Function GetSettingsErrors() As String
      Dim filesLocation As LogFilesLocation = Me.LogFilesLocation
      If filesLocation Is Nothing Then
        Return DatabaseResources.NoFileLocationsHaveBeenSetForExportText
      End If
      ' ValidateSettings runs before the checks below so they see the location in its validated
      ' state.
      filesLocation.ValidateSettings()

      ' A filename needs at least one of prefix, date format or suffix. The defaults set yyyyMMdd
      ' and .txt, so they pass.
      If String.IsNullOrWhiteSpace(filesLocation.Prefix) AndAlso
          String.IsNullOrWhiteSpace(filesLocation.FilenameFormat) AndAlso
          String.IsNullOrWhiteSpace(filesLocation.Suffix) Then
        Return DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText
      End If

      Select Case filesLocation.LocationType
        Case LogFilesLocation.LocationTypeEnum.FTP
          If String.IsNullOrWhiteSpace(filesLocation.FtpHost) OrElse
                        String.IsNullOrWhiteSpace(filesLocation.FtpUsername) Then
            Return DatabaseResources.YouMustEnterFtpHostUsernameToExportLogFilesToText
          End If
          Return Nothing

        Case LogFilesLocation.LocationTypeEnum.Files
          If String.IsNullOrWhiteSpace(filesLocation.FirstFilePath) Then
            Return DatabaseResources.YouMustEnterPathToExportLogFilesToText
          End If
          Return Nothing

        Case LogFilesLocation.LocationTypeEnum.Dropbox
          If String.IsNullOrWhiteSpace(filesLocation.AccountEmail) Then
            Return DatabaseResources.YouMustLoginToDropboxToExportLogFilesToDropboxText
          End If
          If String.IsNullOrWhiteSpace(filesLocation.DropboxPath) Then
            Return DatabaseResources.YouMustSelectDropboxFolderToExportLogFilesToText
          End If
          Return Nothing

        ' Any location type not listed here is reported as unsupported, by name, rather than
        ' accepted.
        Case Else
          Return String.Format(DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, filesLocation.LocationType.ToString)

      End Select

    End Function

    Public Overrides ReadOnly Property HelpUrl As String
      Get
        Return "https://help.example/MSProMa"
      End Get
    End Property

    Public Sub New()
      MyBase.New()
      ' The defaults match InternalSettings except that LocationType is set to Files here. The
      ' yyyyMMdd format leads the export to split output by day.
      LogFilesLocation = New LogFilesLocation() With {.Suffix = ".txt",
        .FilenameFormat = "yyyyMMdd",
        .LocationType = LogFilesLocation.LocationTypeEnum.Files,
        .MediaFieldIsExternalReference = True}
    End Sub

    Private Class InternalSettings
      ''' <summary>
      ''' The short key loc is the stored JSON name, so renaming it would stop earlier saved
      ''' settings from loading.
      ''' </summary>
      <JsonProperty(PropertyName:="loc")>
      Public FilesLocation As LogFilesLocation

      Public Sub New()
        ' Json.NET uses this constructor and then replaces FilesLocation whenever loc is present.
        ' Without loc, these defaults remain, and LocationType keeps whatever LogFilesLocation
        ' itself defaults to.
        FilesLocation = New LogFilesLocation() With {.Suffix = ".txt",
          .FilenameFormat = "yyyyMMdd",
          .MediaFieldIsExternalReference = True}
      End Sub
    End Class

  End Class

End Namespace
