' Saves a database settings object into the database's settings store as named key/value pairs,
' then brings the in-memory settings and any listeners up to date. The single shared async method
' checks its inputs and opens one SQL connection. It then writes each settings group (media,
' remote, news, scheduling, security, commands, player volumes, internet services, SmartInfo)
' through WriteSettingToDatabase or WriteNumericSettingToDatabase, passing each a dotted key, the
' current value, a default and a shared flag. After the connection is released it stamps the write
' time, reloads settings from the database and raises a settings-changed notification, in that
' order. Failures inside that sequence come back as a BooleanResult carrying a message.
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports CsvHelper
Imports CsvHelper.Configuration

Partial Public Class DbCoreShared

#Region "Settings handling"

    ''' <summary>
    ''' Write essential settings instructions to the settings table
    ''' </summary>
    ''' <param name="database">The database to write to. If none then no action and returns false.</param>
    ''' <param name="settings">Write the specified database valued to the database. If omitted then
    ''' use the ones set on the supplied database object.
    ''' </param>
    ''' <returns>Returns true if successful. A false will include the error message. See 'FailMessage'.</returns>
    Public Shared Async Function WriteDatabaseSettingsAsync(ByVal database As MyriadDatabase, Optional settings As DatabaseSettings = Nothing) As Task(Of BooleanResult)
        ' Held in a constant so the entry trace and every exit trace below log under the same
        ' method name.
        Const methodName As String = NameOf(WriteDatabaseSettingsAsync)
        ' Every return path below calls ExitMethod2 with a status text. Any new early return
        ' should do the same so that entry and exit traces stay paired.
        EnterMethod2(DebugMode.Trace, "", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\DbCoreShared.vb", 87)

        'valididate
        If database Is Nothing Then
            ' A null database leaves nothing to write to, reload or notify, so the method fails
            ' before any connection is opened.
            ExitMethod2(DebugMode.Trace, "No MyriadDatabase object", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\DbCoreShared.vb", 90)
            ' The failure text comes from the resource file rather than a literal, so it follows
            ' the resource strings.
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoMyriaddatabaseObjectText)
        End If
        ' Omitting the optional argument saves the database's own current settings. An explicit
        ' settings object is written instead when one is given, and the reload further down then
        ' refreshes the database object from the stored values.
        If settings Is Nothing Then settings = database.DatabaseSettings
        ' Reached when no settings were passed and the database object carries none either; there
        ' is nothing to write.
        If settings Is Nothing Then
            ExitMethod2(DebugMode.Trace, "No settings object", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\DbCoreShared.vb", 97)
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoSettingsObjectText)
        End If

        ' Everything from opening the connection to notifying listeners sits inside this Try. If
        ' any write, the reload or the notification throws, the remaining steps are skipped and a
        ' failed result is returned instead of the exception propagating.
        Try
            ' One connection is shared by every write in the groups below. The Using disposes it
            ' before the stamp, reload and notify steps run.
            Using Connection As SqlClient.SqlConnection = Await database.GetNewDbConnectionAsync(False)

                ' This flag is passed unchanged to every write helper call in the method. What it
                ' does is decided by those helpers.
                Dim doSaveAllDatabaseSettings As Boolean = True

#Region "Media settings"
                ' Inside this block, members written with a leading dot are read from
                ' settings.Media.
                With settings.Media

                    ' media maxid is used to keep the last id assigned to a piece of media.
                    WriteNumericSettingToDatabase(Connection,
                                                  "Media.LastMediaId",
                                                  .MaxMediaId,
                                                  999999,
                                                  doSaveAllDatabaseSettings)

                    ' Every write follows the same pattern: the dotted key stored in the database,
                    ' the current value, the default value for that key, and the shared flag. The
                    ' stored key text is independent of the property name.
                    WriteSettingToDatabase(Connection,
                                       "Media.EnablePerStationAttributes",
                                       .EnablePerStationAttributes,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.EnablePerStationAdvertLines",
                                       .EnablePerStationAdvertLines,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.SortAttributesAlphabetically",
                                       .SortAttributesAlphabetically,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.AlwaysShowExternalReferenceOptions",
                                       .AlwaysShowExternalReferenceOptions,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.ExternalReferencesMustBeUnique",
                                       .ExternalReferencesMustBeUnique,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.EnhanceAlbumTitleVisibility",
                                       .EnhanceAlbumTitleVisibility,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.ImportSetExtRefToFileTitle",
                                       .ImportSetExtRefToFileTitle,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.NewItemsAutoSetExtRef",
                                       .NewItemsAutoSetExtRef,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.NewVoiceLinksPromptForExtRef",
                                       .NewVoiceLinksPromptForExtRef,
                                       False,
                                       doSaveAllDatabaseSettings)

                    ' Enum settings are passed with an enum member as their default, in the same
                    ' way as the booleans above.
                    WriteSettingToDatabase(Connection,
                                       "Media.DatabasePlayoutMode",
                                       .DatabasePlayoutMode,
                                       DatabasePlayoutModeEnum.VerifyChecksumBeforePlayout,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.ExternalLinkedFilesLocation",
                                       .ExternalLinkedFilesLocation,
                                       ExternalLinkedFilesLocationEnum.Database,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.ImportSplitFilenameTitleFirst",
                                       .ImportSplitFilenameTitleFirst,
                                       True,
                                       doSaveAllDatabaseSettings)

                    ' The numeric helper is used for the decibel thresholds, volumes, the
                    ' certainty value and the media id. The default threshold here is -14.
                    WriteNumericSettingToDatabase(Connection,
                                       "Media.AutoExtroThresholddB",
                                       .AutoExtroThresholddB,
                                       -14,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.AutoExtroRecordings",
                                       .AutoExtroRecordings,
                                       True,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.AlwaysAutoExtroOnImport",
                                       .AlwaysAutoExtroOnImport,
                                       True,
                                       doSaveAllDatabaseSettings)

                    ' Stored keys are numbered from 1 while the list is indexed from 0. For
                    ' example, three captions produce keys ending .1, .2 and .3 from indexes 0, 1
                    ' and 2. An empty list writes no caption keys at all.
                    For i = 1 To settings.Media.CopyrightCustomCaptions.Count
                        ' Each caption key takes an empty string as its default.
                        WriteSettingToDatabase(Connection,
                                           "Media.CopyrightCustomCaptions." & i.ToInvariantString,
                                           settings.Media.CopyrightCustomCaptions(i - 1),
                                           "",
                                           doSaveAllDatabaseSettings)
                    Next

                    ' The default comes from a constant on the media settings object itself, not
                    ' from a literal here.
                    WriteSettingToDatabase(Connection,
                                       "Media.ExportFilenameDefaultFormat",
                                       .ExportFilenameDefaultFormat,
                                       .DEF_EXPORTFILENAMEFORMAT,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.ExportCueSheetInformation",
                                       .ExportCueSheetInformation,
                                       True,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.ExportCueSheetFileFormat",
                                       .ExportCueSheetFileFormat,
                                       CueSheetFormatEnum.ecLog,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.UseExportTransportFileFormat",
                                       .UseExportTransportFileFormat,
                                       False,
                                       doSaveAllDatabaseSettings)

                    ' Audio format objects are stored through their LegacySerialisation text with
                    ' an empty default. The primary, preview and remote high-quality formats below
                    ' are stored the same way.
                    WriteSettingToDatabase(Connection,
                                       "Media.ExportTransportFileAudioFormat",
                                       .ExportTransportFileAudioFormat.LegacySerialisation,
                                       "",
                                       doSaveAllDatabaseSettings)

                    ' The key reads PermanentlyProcessDuringImport while the property is
                    ' PermanentlyProcessMediaDuringImport. Only the key string is stored, so the
                    ' key must stay as it is if the property is renamed.
                    WriteSettingToDatabase(Connection,
                                       "Media.PermanentlyProcessDuringImport",
                                       .PermanentlyProcessMediaDuringImport,
                                       False, doSaveAllDatabaseSettings)

                    ' Auto-top is stored as a boolean here, and its threshold is stored separately
                    ' through the numeric helper a few calls below.
                    WriteSettingToDatabase(Connection,
                                       "Media.ImportAudioAutoTop",
                                       .ImportAudioAutoTop,
                                       True,
                                       doSaveAllDatabaseSettings)

                    WriteNumericSettingToDatabase(Connection,
                                       "Media.ImportAudioAutoTopThresholddB",
                                       .ImportAudioAutoTopThresholddB,
                                       -46,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.SetNewItemsToAllowedToSchedule",
                                       .SetNewItemsToAllowedToSchedule,
                                       True,
                                       doSaveAllDatabaseSettings)

                    ' The three peak-file settings all default to True.
                    WriteSettingToDatabase(Connection,
                                       "Media.PeakFilesEnabled",
                                       .PeakFilesEnabled,
                                       True, doSaveAllDatabaseSettings)
                    WriteSettingToDatabase(Connection,
                                       "Media.PeakFilesCreateOnImport",
                                       .PeakFilesCreateOnImport,
                                       True, doSaveAllDatabaseSettings)
                    WriteSettingToDatabase(Connection,
                                       "Media.PeakFilesCreateWhileRecording",
                                       .PeakFilesCreateWhileRecording,
                                       True, doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.WriteMetadataOnMassChange",
                                       .WriteMetadataOnMassChange,
                                       True,
                                       doSaveAllDatabaseSettings)

                    ' Thumbnail sizes are System.Windows.Size values. The defaults are 64 by 64
                    ' here and 256 by 256 for the medium size.
                    WriteSettingToDatabase(Connection,
                                       "Media.SmallImageThumbnailSize",
                                       .SmallImageThumbnailSize,
                                       New System.Windows.Size(64, 64),
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.MediumImageThumbnailSize",
                                       .MediumImageThumbnailSize,
                                       New System.Windows.Size(256, 256),
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.DefaultImageFileExtension",
                                       .DefaultImageFileExtension,
                                       "jpg",
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.RecycleDeletedMedia",
                                       .RecycleDeletedMedia,
                                       True,
                                       doSaveAllDatabaseSettings)

                    ' The on/off switch and the day count are separate keys. With the defaults,
                    ' the switch is True and the count is 30 days.
                    WriteSettingToDatabase(Connection,
                                       "Media.UseDeleteRecycledItemsAfterDays",
                                       .UseDeleteRecycledItemsAfterDays,
                                       True,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.DeleteRecycledItemsAfterDays",
                                       .DeleteRecycledItemsAfterDays,
                                       30,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.AutomaticallyDeleteExpiredMedia",
                                       .AutomaticallyDeleteExpiredMedia,
                                       False,
                                       doSaveAllDatabaseSettings)

                    ' The primary audio format uses the same LegacySerialisation text form and
                    ' empty default as the transport format above.
                    WriteSettingToDatabase(Connection,
                                       "Media.PrimaryAudioFormat",
                                       .PrimaryAudioFormat.LegacySerialisation,
                                       "",
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.UsePreviewAudioFormat",
                                       .UsePreviewAudioFormat,
                                       True,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.PreviewAudioFormat",
                                       .PreviewAudioFormat.LegacySerialisation,
                                       "",
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.RemoteHighQualityAudioFormat",
                                       .RemoteHighQualityAudioFormat.LegacySerialisation,
                                       "",
                                       doSaveAllDatabaseSettings)

                    ' The preview lead-out and lead-in are TimeSpan values, each defaulting to 20
                    ' seconds.
                    WriteSettingToDatabase(Connection,
                                       "Media.PreviewIntroLeadOut",
                                       .PreviewIntroLeadOut,
                                       TimeSpan.FromSeconds(20),
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Media.PreviewExtroLeadIn",
                                       .PreviewExtroLeadIn,
                                       TimeSpan.FromSeconds(20),
                                       doSaveAllDatabaseSettings)

                    ' One key is written per dictionary entry, and the key suffix comes from the
                    ' entry key's EnumName. Each entry supplies both its current Url and its own
                    ' DefaultUrl, so defaults can differ entry by entry. An empty dictionary
                    ' writes nothing.
                    For Each SearchUrl In .SearchUrls
                        WriteSettingToDatabase(Connection,
                                           "Media.SearchUrls." & SearchUrl.Key.EnumName,
                                           SearchUrl.Value.Url,
                                           SearchUrl.Value.DefaultUrl,
                                           doSaveAllDatabaseSettings)
                    Next

                    ' These two values are read from settings.Media inside the media block, but
                    ' their keys carry the InternetServices prefix. The key text, not the settings
                    ' group, decides where they are stored.
                    WriteSettingToDatabase(Connection,
                                       "InternetServices.IsPoolImportEnabled",
                                       .IsPoolImportEnabled,
                                       False,
                                       doSaveAllDatabaseSettings)
                    WriteSettingToDatabase(Connection,
                                       "InternetServices.IsIlmImportEnabled",
                                       .IsIlmImportEnabled,
                                       False,
                                       doSaveAllDatabaseSettings)


                End With
#End Region

#Region "Remote settings"
                ' Inside this block, dotted members are read from settings.Remote.
                With settings.Remote

                    WriteSettingToDatabase(Connection,
                                       "Remote.StoreReplicationInformation",
                                       .StoreReplicationInformation,
                                       False,
                                       doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                       "Remote.ConnectToRemotePlayout",
                                       .ConnectToRemotePlayout,
                                       False,
                                       doSaveAllDatabaseSettings)

                    ' This count defaults to 1000 and goes through the general helper rather than
                    ' WriteNumericSettingToDatabase, as does DeleteRecycledItemsAfterDays above.
                    WriteSettingToDatabase(Connection,
                                       "Remote.LimitSearchResultsCount",
                                       .LimitSearchResultsCount,
                                       1000,
                                       doSaveAllDatabaseSettings)

                End With

#End Region

#Region "News Settings"
                ' The news group contributes a single key.
                With settings.News

                    ' This is the only write in the method whose default is Nothing rather than a
                    ' concrete value.
                    WriteSettingToDatabase(Connection,
                                           "News.DatabaseName",
                                           .NewsDatabaseName,
                                           Nothing,
                                           doSaveAllDatabaseSettings)

                End With

#End Region

#Region "Schedule settings"

                ' No With block is used here; the value is read directly from settings.Scheduling.
                WriteSettingToDatabase(Connection,
                                       "Scheduling.EnhancedMode",
                                       settings.Scheduling.EnhancedMode,
                                       False,
                                       doSaveAllDatabaseSettings)

#End Region

#Region "Security/Log settings"

                ' The security group writes one boolean key, with a default of False.
                With settings.Security
                    WriteSettingToDatabase(Connection,
                                       "Security.LogRemoveLogItemInUserHistory",
                                       .LogRemoveLogItemInUserHistory,
                                       False,
                                       doSaveAllDatabaseSettings)
                End With

#End Region

#Region "External commands settings"

                ' The commands group writes one boolean key, with a default of False.
                With settings.Commands
                    WriteSettingToDatabase(Connection,
                                       "Commands.ExternalCommandsEnabled",
                                       .ExternalCommandsEnabled,
                                       False,
                                       doSaveAllDatabaseSettings)
                End With

#End Region

#Region "Player Volumes settings"

                ' Volume levels in decibels go through the numeric helper. Their defaults are 0
                ' for general, -2.5 for ducked and -4 for fade-fire.
                With settings.PlayerVolumes

                    WriteNumericSettingToDatabase(Connection,
                                           "PlayerVolumes.GeneraldB",
                                           .GeneralVolumedB,
                                           0,
                                           doSaveAllDatabaseSettings)

                    WriteNumericSettingToDatabase(Connection,
                                           "PlayerVolumes.DuckeddB",
                                           .DuckedVolumedB,
                                           -2.5,
                                           doSaveAllDatabaseSettings)

                    WriteNumericSettingToDatabase(Connection,
                                           "PlayerVolumes.FadeFiredB",
                                           .FadeFiredB,
                                           -4,
                                           doSaveAllDatabaseSettings)

                End With

#End Region

#Region "Internet services settings"

                With settings.InternetServices
                    ' These keys are built with ToString on the dictionary key, whereas the search
                    ' URLs above use EnumName. The two loops can therefore produce different key
                    ' text for similar keys. As with the search URLs, each entry supplies its own
                    ' default.
                    For Each ServiceUrl In .Urls
                        WriteSettingToDatabase(Connection,
                                               "InternetServices.Urls." & ServiceUrl.Key.ToString,
                                               ServiceUrl.Value.Url,
                                               ServiceUrl.Value.DefaultUrl,
                                               doSaveAllDatabaseSettings)
                    Next
                End With
#End Region

#Region "SmartInfo"
                ' Inside this block, dotted members are read from settings.SmartInfo.
                With settings.SmartInfo

                    WriteSettingToDatabase(Connection,
                                               "SmartInfo.AutoDownloadImages",
                                               .AutoDownloadImages,
                                               True,
                                               doSaveAllDatabaseSettings)

                    WriteSettingToDatabase(Connection,
                                               "SmartInfo.AutoUpdateDatabase",
                                               .AutoUpdateDatabase,
                                               True,
                                               doSaveAllDatabaseSettings)

                    ' The certainty goes through the numeric helper with a default of 0.7.
                    WriteNumericSettingToDatabase(Connection,
                                                  "SmartInfo.SearchMinimumCertainty",
                                                  .SearchMinimumCertainty,
                                                  0.7,
                                                  doSaveAllDatabaseSettings)

                End With

#End Region

            End Using 'connection

            ' This runs only after every write has returned and the connection has been disposed.
            ' The date is stamped first, then settings are reloaded from the database, and only
            ' after that are listeners told, so they see the reloaded values.
            settings.SetLastSettingsWrittenDate()

            'tell the database object to refresh its settings from the database.
            Await database.ReloadSettingsAsync(True)

            ' Tell others that settings have changed (all of them)
            database.TriggerSettingsChanged(New MyriadDatabase.DatabaseSettingsChanged)

            ' Reached only after the writes, the reload and the notification have all completed
            ' without throwing.
            ExitMethod2(DebugMode.Trace, "Success", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\DbCoreShared.vb", 294)
            ' The shared success instance is returned; no message is attached.
            Return BooleanResult.TrueResult
        Catch ex As Exception
            ' The context phrase mentions opening a connection, but this handler catches failures
            ' from every step inside the Try, including the individual writes, the reload and the
            ' notification.
            Dim report = ReportError("opening a connection to the database to save the settings", ex, True, False)
            ExitMethod2(DebugMode.Trace, "Failed", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\DbCoreShared.vb", 300)
            ' The report produced above becomes FailMessage, which is how callers read the reason
            ' for the failure.
            Return New BooleanResult With {.FailMessage = report}
        End Try
    End Function


#End Region


End Class
