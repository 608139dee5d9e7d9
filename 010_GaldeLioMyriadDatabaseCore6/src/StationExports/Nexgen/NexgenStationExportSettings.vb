Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Namespace StationExports.Nexgen

    Public Class NexgenStationExportSettings
        Inherits StationExportSettingsBase

        Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.NexgenLogFile
        Public Overrides ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags = StationExportSupportedFeaturesFlags.LogExportFileLocations

        Public Overrides ReadOnly Property Summary As String
            Get
                Dim result = LogFilesLocation.GetLogFilenames(Date.Now, False)
                If result Is Nothing Then Return Nothing
                Return result.FirstOrDefault()
            End Get
        End Property

#Region "IStationExportSettings methods"

        Public Overrides Function GetSettingsString() As String
            LogFilesLocation.EncryptCredentials()
            Dim result As String = JsonConvert.SerializeObject(New InternalSettings With {
                              .FilesLocation = LogFilesLocation
                                    })
            LogFilesLocation.DecryptCredentials()
            Return result
        End Function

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

        Public Overrides Function GetSettingsErrors() As String
            If LogFilesLocation Is Nothing Then
                Return My.Resources.DatabaseResources.NoFileLocationsHaveBeenSetForExportText
            Else
                LogFilesLocation.ValidateSettings()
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

                        Case LogFilesLocation.LocationTypeEnum.Dropbox
                            If String.IsNullOrWhiteSpace(LogFilesLocation.AccountEmail) Then
                                Return My.Resources.DatabaseResources.YouMustLoginToDropboxToExportLogFilesToDropboxText
                            ElseIf String.IsNullOrWhiteSpace(LogFilesLocation.DropboxPath) Then
                                Return My.Resources.DatabaseResources.YouMustSelectDropboxFolderToExportLogFilesToText
                            End If

                        Case Else
                            Return String.Format(My.Resources.DatabaseResources.UnsupportedLogFileLocationTypeColon0Text, LogFilesLocation.LocationType.ToString())
                    End Select
                End If
            End If

            Return Nothing
        End Function

#End Region

        Public Sub New()
            LogFilesLocation = New LogFilesLocation With {.Suffix = ".csv", .FilenameFormat = "yyyyMMdd", .LocationType = LogFilesLocation.LocationTypeEnum.Files, .MediaFieldIsExternalReference = True}
        End Sub

        Private Class InternalSettings

            <JsonProperty(PropertyName:="loc")> Public FilesLocation As LogFilesLocation

            Public Sub New()
                FilesLocation = New LogFilesLocation With {.Suffix = ".csv", .FilenameFormat = "yyyyMMdd", .MediaFieldIsExternalReference = True}
            End Sub

        End Class

    End Class

End Namespace
