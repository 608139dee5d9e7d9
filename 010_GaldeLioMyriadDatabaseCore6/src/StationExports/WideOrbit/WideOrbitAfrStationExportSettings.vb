' Holds the WideOrbit log export's file-location settings and converts them to and from a JSON
' string. Writing wraps the LogFilesLocation in InternalSettings under the key "loc" and encrypts
' credentials only while serialising. Loading decrypts them again, so the in-memory object holds
' them readable. GetSettingsErrors checks the location before it is used.
Imports Newtonsoft.Json
Imports GaldeLio.Common6

Namespace StationExports.WideOrbit
  Public Class WideOrbitAfrStationExportSettings
    Inherits StationExportSettingsBase

    ''' <summary>
    ''' Fixes the JSON shape; its constructor defaults (.log suffix, yyMMdd format, media field as
    ''' external reference) remain when the JSON has no "loc" property.
    ''' </summary>
    Private Class InternalSettings
      <JsonProperty(PropertyName:="loc")>
      Public FilesLocation As LogFilesLocation

      Public Sub New()
        FilesLocation = New LogFilesLocation With {.Suffix = ".log", .FilenameFormat = "yyMMdd", .MediaFieldIsExternalReference = True}
      End Sub
    End Class

    Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.WideOrbitAfrLogFile
    Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations Or StationExportSupportedFeaturesFlags.LogExportSupportsUtc
    Public Overrides ReadOnly Property ImageKey As String = "WideOrbitImage"

    Public Overrides ReadOnly Property Summary As String
      Get
        ' Shows the first filename the current settings would produce for now, or Nothing when no
        ' names come back.
        Dim filenames As List(Of String) = Me.LogFilesLocation.GetLogFilenames(DateTime.Now, False)
        If (filenames Is Nothing) Then Return Nothing
        Return filenames.FirstOrDefault
      End Get
    End Property

    Public Overrides Function GetSettingsString() As String
      ' Encrypted only for the serialise call, then decrypted, so callers keep working with
      ' readable credentials.
      Me.LogFilesLocation.EncryptCredentials()
      Dim internalSettings As New InternalSettings With {.FilesLocation = Me.LogFilesLocation}
      Dim val As String = JsonConvert.SerializeObject(internalSettings)
      Me.LogFilesLocation.DecryptCredentials()
      Return val
    End Function

    Public Overrides Function SetFromSettingsString(settings As String) As BooleanResult
      Try
        ' A parse failure is returned inside the BooleanResult rather than thrown; Summary is
        ' refreshed because it depends on the newly assigned location.
        Dim internalSettings As InternalSettings = JsonConvert.DeserializeObject(Of InternalSettings)(settings)
        Me.LogFilesLocation = internalSettings.FilesLocation
        Me.LogFilesLocation.DecryptCredentials()
        NotifyPropertyChanged(NameOf(Summary))
        Return BooleanResult.TrueResult
      Catch ex As Exception
        Return New BooleanResult(ex)
      End Try
    End Function

    ''' <summary>
    ''' Returns the first problem found as a message, or Nothing when the settings pass. Checks go
    ''' from general (a location is set, some filename part is given) to the required fields of each
    ''' location type, and unknown location types are rejected.
    ''' </summary>
    Public Overrides Function GetSettingsErrors() As String
      If (Me.LogFilesLocation Is Nothing) Then Return My.Resources.DatabaseResources.NoFileLocationsHaveBeenSetForExportText
      Me.LogFilesLocation.ValidateSettings()
      If String.IsNullOrWhiteSpace(Me.LogFilesLocation.Prefix) AndAlso String.IsNullOrWhiteSpace(Me.LogFilesLocation.FilenameFormat) AndAlso String.IsNullOrWhiteSpace(Me.LogFilesLocation.Suffix) Then
        Return My.Resources.DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText
      End If
      Select Case Me.LogFilesLocation.LocationType
        Case LogFilesLocation.LocationTypeEnum.FTP
          If (String.IsNullOrWhiteSpace(Me.LogFilesLocation.FtpHost) OrElse String.IsNullOrWhiteSpace(Me.LogFilesLocation.FtpUsername)) Then Return My.Resources.DatabaseResources.YouMustEnterFtpHostUsernameToExportLogFilesToText
        Case LogFilesLocation.LocationTypeEnum.Files
          If (String.IsNullOrWhiteSpace(Me.LogFilesLocation.FirstFilePath)) Then Return My.Resources.DatabaseResources.YouMustEnterPathToExportLogFilesToText
        Case LogFilesLocation.LocationTypeEnum.Dropbox
          If (String.IsNullOrWhiteSpace(Me.LogFilesLocation.AccountEmail)) Then Return My.Resources.DatabaseResources.YouMustLoginToDropboxToExportLogFilesToDropboxText
          If (String.IsNullOrWhiteSpace(Me.LogFilesLocation.DropboxPath)) Then Return My.Resources.DatabaseResources.YouMustSelectDropboxFolderToExportLogFilesToText
        Case Else
          Return String.Format(My.Resources.DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, Me.LogFilesLocation.LocationType.ToString)
      End Select
      Return Nothing
    End Function

    Public Overrides ReadOnly Property HelpUrl As String
      Get
        Return "https://docs.example/MSProWoAfr"
      End Get
    End Property

    Public Sub New()
      MyBase.New()
      ' Same defaults as InternalSettings, plus the Files location type, so a new instance exports
      ' to local files.
      Me.LogFilesLocation = New LogFilesLocation() With {.Suffix = ".log", .FilenameFormat = "yyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files, .MediaFieldIsExternalReference = True}
    End Sub
  End Class

End Namespace
