' Defines the settings objects for the text log exports. There is one base class for the
' fixed-width layout and five subclasses that change only the export type, the text layout, the
' image key and the defaults of the file location they build. All of them keep their state in the
' inherited LogFilesLocation, which each constructor replaces with a fresh instance. Settings
' round-trip as JSON that holds just that location under the key "loc". GetSettingsString encrypts
' credentials only while it serializes, and SetFromSettingsString swaps in the parsed location and
' decrypts it, so the live object holds plain credentials between calls.
Namespace StationExports.GenericText

    Public Class GenericTextStationExportSettings
        Inherits StationExportSettingsBase

        ''' <summary>
        ''' FixedWidth, IxdeLinFixedWidth and MediaFieldOnly take 0, 1 and 2. The delimited
        ''' layouts are pinned to 5, 6 and 7, so 3 and 4 have no member.
        ''' </summary>
        Public Enum GenericTextTypeEnum
            FixedWidth
            IxdeLinFixedWidth
            MediaFieldOnly
            Comma = 5
            Tab = 6
            Pipe = 7
        End Enum

        ''' <summary>
        ''' JSON wrapper used only for serializing and parsing. Its constructor supplies a default
        ''' location, so a settings string that lacks "loc" still yields a non-null location.
        ''' </summary>
        Private Class InternalSettings
            <Newtonsoft.Json.JsonProperty(PropertyName:="loc")> Public FilesLocation As LogFilesLocation

            Public Sub New()
                FilesLocation = New LogFilesLocation With {.Suffix = ".log", .FilenameFormat = "yyyyMMdd", .MediaFieldIsExternalReference = False}
            End Sub
        End Class

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.GenericTextFile
        Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations Or StationExportSupportedFeaturesFlags.LogExportSupportsUtc
        Public Overrides ReadOnly Property ImageKey As String = "Log256Image"

        ''' <summary>
        ''' Each subclass overrides this with its own layout, and the base class itself stands for
        ''' the fixed-width layout.
        ''' </summary>
        Public Overridable ReadOnly Property GenericTextType As GenericTextTypeEnum = GenericTextTypeEnum.FixedWidth
        Public Overrides ReadOnly Property Summary As String
            Get
                ' Shows the first filename the location gives for the current local date and time.
                ' An empty list gives Nothing through FirstOrDefault, the same as a null list.
                Dim files As List(Of String) = LogFilesLocation.GetLogFilenames(Date.Now, False)

                If files Is Nothing Then
                    Return vbNullString
                Else
                    Return files.FirstOrDefault()
                End If
            End Get
        End Property

        Public Overrides Function GetSettingsString() As String
            ' Credentials are encrypted in place before serializing and decrypted straight after,
            ' so the JSON carries only the encrypted form while the in-memory location goes back
            ' to plain values.
            LogFilesLocation.EncryptCredentials()

            ' The wrapper holds the same location instance, which is why the encryption above
            ' shows up in the output.
            Dim json As New InternalSettings With {.FilesLocation = LogFilesLocation}
            Dim settingsString As String = Newtonsoft.Json.JsonConvert.SerializeObject(json)

            LogFilesLocation.DecryptCredentials()

            Return settingsString
        End Function

        Public Overrides Function SetFromSettingsString(settings As String) As Common6.BooleanResult
            Try
                ' Any failure, including malformed JSON or the text "null" that leaves json as
                ' Nothing, is caught and returned as a failed result carrying the exception.
                Dim json As InternalSettings = Newtonsoft.Json.JsonConvert.DeserializeObject(Of InternalSettings)(settings)

                LogFilesLocation = json.FilesLocation
                LogFilesLocation.DecryptCredentials()

                ' Summary is computed from the location just replaced, so listeners are told to
                ' read it again.
                NotifyPropertyChanged(NameOf(Summary))

                Return Common6.BooleanResult.TrueResult()
            Catch ex As Exception
                Return New Common6.BooleanResult(ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing when the settings pass. Otherwise it returns one message for the first
        ''' failed check, in this order: missing location, no filename parts at all, then the needs
        ''' of the chosen location type.
        ''' </summary>
        Public Overrides Function GetSettingsErrors() As String
            If LogFilesLocation Is Nothing Then
                Return My.Resources.DatabaseResources.NoFileLocationsHaveBeenSetForExportText
            End If

            LogFilesLocation.ValidateSettings()

            ' A filename needs at least one of prefix, date format or suffix. For example, an
            ' empty prefix with the default "yyyyMMdd" format passes.
            If String.IsNullOrWhiteSpace(LogFilesLocation.Prefix) AndAlso String.IsNullOrWhiteSpace(LogFilesLocation.FilenameFormat) AndAlso String.IsNullOrWhiteSpace(LogFilesLocation.Suffix) Then
                Return My.Resources.DatabaseResources.YouMustEnterAtLeastOneOfFilenamePrefixDateFormatOrFilenameSuffixText
            End If

            Select Case LogFilesLocation.LocationType
                Case LogFilesLocation.LocationTypeEnum.FTP
                    If String.IsNullOrWhiteSpace(LogFilesLocation.FtpHost) OrElse String.IsNullOrWhiteSpace(LogFilesLocation.FtpUsername) Then
                        Return My.Resources.DatabaseResources.YouMustEnterFtpHostUsernameToExportLogFilesToText
                    End If

                Case LogFilesLocation.LocationTypeEnum.Files
                    If String.IsNullOrWhiteSpace(LogFilesLocation.FirstFilePath) Then
                        Return My.Resources.DatabaseResources.YouMustEnterPathToExportLogFilesToText
                    End If

                Case LogFilesLocation.LocationTypeEnum.Dropbox
                    ' The cloud-folder location needs a signed-in account email before its folder
                    ' path is checked.
                    If String.IsNullOrWhiteSpace(LogFilesLocation.AccountEmail) Then
                        Return My.Resources.DatabaseResources.YouMustLoginToDropboxToExportLogFilesToDropboxText
                    ElseIf String.IsNullOrWhiteSpace(LogFilesLocation.DropboxPath) Then
                        Return My.Resources.DatabaseResources.YouMustSelectDropboxFolderToExportLogFilesToText
                    End If

                Case Else
                    ' Any location type other than the three above is reported as unsupported,
                    ' using its enum name.
                    Return String.Format(My.Resources.DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, LogFilesLocation.LocationType.ToString)
            End Select

            Return Nothing
        End Function

        Public Sub New()
            ' Base defaults: daily "yyyyMMdd" names with a ".log" suffix, written to files, with
            ' numeric media IDs in the media field rather than external references.
            LogFilesLocation = New LogFilesLocation With {.Suffix = ".log", .FilenameFormat = "yyyyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files, .MediaFieldIsExternalReference = False}
        End Sub

    End Class


    ''' <summary>
    ''' Matches the base class apart from layout and export type, except that its default location
    ''' puts external references in the media field.
    ''' </summary>
    Public Class GenericTextIxdeLinStationExportSettings
        Inherits GenericTextStationExportSettings

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.GenericTextIxdeLinFile
        Public Overrides ReadOnly Property GenericTextType As GenericTextTypeEnum = GenericTextTypeEnum.IxdeLinFixedWidth

        Public Sub New()
            LogFilesLocation = New LogFilesLocation With {.Suffix = ".log", .FilenameFormat = "yyyyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files, .MediaFieldIsExternalReference = True}
        End Sub

    End Class

    ''' <summary>
    ''' Matches the base class apart from layout and export type, and defaults to ".txt" files.
    ''' </summary>
    Public Class GenericTextMediaFieldOnlyStationExportSettings
        Inherits GenericTextStationExportSettings

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.GenericTextMediaFieldOnlyFile
        Public Overrides ReadOnly Property GenericTextType As GenericTextTypeEnum = GenericTextTypeEnum.MediaFieldOnly

        Public Sub New()
            LogFilesLocation = New LogFilesLocation With {.Suffix = ".txt", .FilenameFormat = "yyyyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files, .MediaFieldIsExternalReference = False}
        End Sub

    End Class

    ''' <summary>
    ''' Comma-delimited variant with its own image key and a ".csv" default suffix.
    ''' </summary>
    Public Class GenericTextCsvStationExportSettings
        Inherits GenericTextStationExportSettings

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.GenericTextCsvFile
        Public Overrides ReadOnly Property GenericTextType As GenericTextTypeEnum = GenericTextTypeEnum.Comma
        Public Overrides ReadOnly Property ImageKey As String = "Csv64Image"

        Public Sub New()
            LogFilesLocation = New LogFilesLocation With {.Suffix = ".csv", .FilenameFormat = "yyyyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files, .MediaFieldIsExternalReference = False}
        End Sub

    End Class

    ''' <summary>
    ''' Tab-delimited variant that keeps the ".log" default suffix.
    ''' </summary>
    Public Class GenericTextTsvStationExportSettings
        Inherits GenericTextStationExportSettings

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.GenericTextTsvFile
        Public Overrides ReadOnly Property GenericTextType As GenericTextTypeEnum = GenericTextTypeEnum.Tab
        Public Overrides ReadOnly Property ImageKey As String = "Tsv256Image"

        Public Sub New()
            LogFilesLocation = New LogFilesLocation With {.Suffix = ".log", .FilenameFormat = "yyyyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files, .MediaFieldIsExternalReference = False}
        End Sub

    End Class

    ''' <summary>
    ''' Pipe-delimited variant that restates the base image key.
    ''' </summary>
    Public Class GenericTextPipeStationExportSettings
        Inherits GenericTextStationExportSettings

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.GenericTextPipeFile
        Public Overrides ReadOnly Property GenericTextType As GenericTextTypeEnum = GenericTextTypeEnum.Pipe
        Public Overrides ReadOnly Property ImageKey As String = "Log256Image"

        Public Sub New()
            LogFilesLocation = New LogFilesLocation With {.Suffix = ".log", .FilenameFormat = "yyyyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files, .MediaFieldIsExternalReference = False}
        End Sub

    End Class
End Namespace
