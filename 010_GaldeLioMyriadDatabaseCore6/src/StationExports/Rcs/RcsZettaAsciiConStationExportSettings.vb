' Stores and checks where and how the fixed-width log files are written, built around one
' LogFilesLocation object held by the base settings class. Settings go to and from JSON by
' wrapping the location in a private InternalSettings object under the key 'loc'. Credentials are
' encrypted only while the string is built and are decrypted again after loading.
' GetSettingsErrors checks the location before use and returns the first problem found, and
' Summary shows the first filename for today.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Namespace StationExports.Rcs
''' <summary>
''' This class holds the settings for exporting logs as fixed-width ASCII files.
''' </summary>
Public Class RcsZettaAsciiConStationExportSettings
    Inherits StationExportSettingsBase

    ''' <summary>
    ''' Its constructor supplies defaults, so JSON without a 'loc' key still yields a location with
    ''' the '.log' suffix, the 'yyMMdd' format and media as external reference.
    ''' </summary>
    Private Class InternalSettings
        <JsonPropertyAttribute(PropertyName:="loc")>
        Public FilesLocation As LogFilesLocation
        Public Sub New()
            FilesLocation = New LogFilesLocation With {.Suffix = ".log", .FilenameFormat = "yyMMdd", .MediaFieldIsExternalReference = True}
        End Sub
    End Class

    ''' <summary>
    ''' JSON-serialized data to save settings.
    ''' </summary>
    Public Overrides Function GetSettingsString() As String
        ' Credentials are encrypted on the live object just for serialization and decrypted right
        ' after, so the saved string holds encrypted values while the object in memory stays
        ' usable.
        LogFilesLocation.EncryptCredentials()
        Dim saved As String = Newtonsoft.Json.JsonConvert.SerializeObject(New InternalSettings With {
                                                                          .FilesLocation = LogFilesLocation})
        LogFilesLocation.DecryptCredentials()
        Return saved
    End Function

    Public Overrides Function SetFromSettingsString(settings As String) As BooleanResult
        Try
            ' Any failure, including malformed JSON or a null result, is caught and returned as a
            ' failed BooleanResult rather than thrown.
            Dim loaded As InternalSettings = Newtonsoft.Json.JsonConvert.DeserializeObject(Of InternalSettings)(settings)
            LogFilesLocation = loaded.FilesLocation
            ' Decryption reverses what saving did. Summary is then announced as changed because
            ' the filenames it shows come from the new location.
            LogFilesLocation.DecryptCredentials()
            NotifyPropertyChanged(NameOf(Summary))

            Return BooleanResult.TrueResult
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the settings are usable; otherwise it returns the message for the first
    ''' failing check. The checks run in order: missing location, no filename parts at all, then the
    ''' fields the chosen location type needs.
    ''' </summary>
    Public Overrides Function GetSettingsErrors() As String
        If LogFilesLocation Is Nothing Then Return My.Resources.DatabaseResources.NoFileLocationsHaveBeenSetForExportText
        LogFilesLocation.ValidateSettings()
        ' A filename needs at least one of prefix, date format or suffix; e.g. an empty prefix and
        ' format with the suffix '.log' passes.
        If String.IsNullOrWhiteSpace(LogFilesLocation.Prefix) AndAlso
                String.IsNullOrWhiteSpace(LogFilesLocation.FilenameFormat) AndAlso
                String.IsNullOrWhiteSpace(LogFilesLocation.Suffix) Then
            Return My.Resources.DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText
        End If
        Select Case LogFilesLocation.LocationType
            Case LogFilesLocation.LocationTypeEnum.Files
                If String.IsNullOrWhiteSpace(LogFilesLocation.FirstFilePath) Then
                    Return My.Resources.DatabaseResources.YouMustEnterPathToExportLogFilesToText
                End If
            Case LogFilesLocation.LocationTypeEnum.FTP
                If String.IsNullOrWhiteSpace(LogFilesLocation.FtpHost) OrElse String.IsNullOrWhiteSpace(LogFilesLocation.FtpUsername) Then
                    Return My.Resources.DatabaseResources.YouMustEnterFtpHostUsernameToExportLogFilesToText
                End If
            Case LogFilesLocation.LocationTypeEnum.Dropbox
                If String.IsNullOrWhiteSpace(LogFilesLocation.AccountEmail) Then
                    Return My.Resources.DatabaseResources.YouMustLoginToDropboxToExportLogFilesToDropboxText
                End If
                If String.IsNullOrWhiteSpace(LogFilesLocation.DropboxPath) Then
                    Return My.Resources.DatabaseResources.YouMustSelectDropboxFolderToExportLogFilesToText
                End If
            ' Location types other than Files, FTP and Dropbox are reported as unsupported, with
            ' the type's name in the message.
            Case Else
                Return String.Format(My.Resources.DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, LogFilesLocation.LocationType.ToString)
        End Select
        Return Nothing
    End Function

    Public Overrides ReadOnly Property Summary As String
        Get
            ' Builds the filenames for the current local date and shows only the first, or Nothing
            ' when the list is missing or empty.
            Dim files = LogFilesLocation.GetLogFilenames(Date.Now, False)
            If files Is Nothing Then Return Nothing
            Return files.FirstOrDefault() 'Return first file in list
        End Get
    End Property

    Public Overrides ReadOnly Property HelpUrl As String
        Get
            Return "https://help.example/MSProZetta"
        End Get
    End Property

    Public Sub New()
        ' Unlike the InternalSettings defaults, this also sets the location type to Files, so a
        ' new object only needs a path to pass the type check.
        LogFilesLocation = New LogFilesLocation With {.Suffix = ".log", .FilenameFormat = "yyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files,
                                                      .MediaFieldIsExternalReference = True}
    End Sub

    Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.RcsZettaAsciiConLogFile
    Public Overrides ReadOnly Property ExportType As StationExportTypeEnum
        Get
            Return _ExportType
        End Get
    End Property

    ''' <summary>
    ''' Declares support for file locations and UTC export as one flag value combined with Or.
    ''' </summary>
    Private _SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations Or StationExportSupportedFeaturesFlags.LogExportSupportsUtc
    Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags
        Get
            Return _SupportedFeatures
        End Get
    End Property

    Private _ImageKey As String = "RcsZettaImage"
    Public Overrides ReadOnly Property ImageKey As String
        Get
            Return _ImageKey
        End Get
    End Property

End Class
End Namespace
