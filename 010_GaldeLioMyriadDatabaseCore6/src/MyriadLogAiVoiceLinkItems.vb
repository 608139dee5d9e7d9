' Turns an AI voice link's script into audio stored as a media item, and writes that script in the
' first place. GenerateAiVoiceLinkScriptAsync builds or reuses the link's sections, fills their
' {tags} from the surrounding log items and can pass the result through a GPT chat model. After it
' fills a script, it moves the link to PendingMediaGeneration. GenerateAiVoiceLinkMediaAsync then
' claims or reuses a media slot, gets audio either by download or from a text-to-speech generator,
' and copies it into the slot's file with levels and timings. Finally it ties the media item back
' to the log item. Two pieces of state are shared across calls: a semaphore that serialises slot
' claims, and the progress action that the copy's event handlers report into.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ErrorHandling.Reporting.ErrorReporting
Imports GaldeLio.Common6.IO
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.AiVoiceLinks
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6

Partial Public Class MyriadLog

    ''' <summary>
    ''' One search at a time for a free AI voice link id, so two links never take the same one.
    ''' </summary>
    Private ReadOnly _FindFirstAvailableAiVoiceMediaIdByItemTypeLock As New Threading.SemaphoreSlim(1, 1)

#Region " AI Voice Link "

    ''' <summary>
    ''' Returns the finished media item, or a result carrying FailMessage when a check fails or an
    ''' exception is raised. Every failure after the input checks also raises an
    ''' AiVoiceLinkGenerateMediaFailed notification, except the disabled voice source, a link with
    ''' no sections, an unreadable length and a caught exception. On success, the log item's
    ''' MediaId, MediaItem and Information(4) are updated in memory only. The link's Status becomes
    ''' Ready.
    ''' </summary>
    Public Async Function GenerateAiVoiceLinkMediaAsync(logItem As LogItem, item As AiVoiceLinkItem, progress As ProgressClass) As Task(Of ObjectResult(Of MediaItem))
        ' Holds the id of a slot this call claimed. The Finally block deletes that slot unless
        ' success has set this back to 0, so any return between the claim and success gives the
        ' slot back.
        Dim foundMediaItemId As Integer

        ' The feature check runs before the Try, so this early return is not covered by the
        ' Finally. That is why it calls ExitMethod2 itself.
        ___BRDebug.EnterMethod2(DebugMode.Log, $"StationId:{StationId}, {logItem}")
        If Not Await _MyriadDatabase.IsStationFeatureEnabledAsync(StationId, Stations.EnablerCodeFeaturesFlags.AIVoiceLinks) Then
            ___BRDebug.ExitMethod2(DebugMode.Log, "AI Voice Links not enabled in Station Enabler Code")
            Return New ObjectResult(Of MediaItem) With {.FailMessage = "AI Voice Links are an optional extra that requires Myriad Playout Pro or higher"}
        End If

        Try
            ' A missing log item or link is reported through a notification as well as through the
            ' result. The null-conditional operators in the message keep it from throwing when
            ' logItem is Nothing.
            If logItem Is Nothing OrElse item Is Nothing Then
                Dim message = "No Log item/AI Voice Link supplied"
                _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId,
                                                                             Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem?.EstimatedStartDateTimeUtc.ToLocalTime} {logItem?.ItemTitle}", message))

                Return New ObjectResult(Of MediaItem) With {.FailMessage = message}
            Else
                ' Status is tested as a bit flag: any link still flagged PendingScriptGeneration
                ' has no usable script yet, even if other flags are set.
                If (item.Status And AiVoiceLinkStatusEnum.PendingScriptGeneration) <> 0 Then
                    Dim message = "There is no script to create an AI Voice Link for"
                    _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId,
                                                                                 Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem.EstimatedStartDateTimeUtc.ToLocalTime} {logItem.ItemTitle}", message))

                    Return New ObjectResult(Of MediaItem) With {.FailMessage = message}
                End If

                Dim aiVoiceLinkSettings = StationSettings.AiVoiceLink
                ' These key/value pairs travel with the metrics event sent at the end. Later steps
                ' add the render time, word and character counts, voices, styles, total duration
                ' and extro position.
                Dim additionalInfo As New Dictionary(Of String, String) From {
                {"voiceSource", aiVoiceLinkSettings?.VoiceSource.EnumName},
                {"estimatedStartDate", logItem.EstimatedStartDateTimeUtc.ToUniversalTime.ToString("o")}}

                Dim additionalMetrics As New Dictionary(Of String, Double)

                ' This stays empty unless the external audio path below is taken. When it is set,
                ' the saved item's artist list is replaced with this one name.
                Dim aiProvider = ""

                ' The external audio path is chosen when UseFuturiAudioAI is on and either the
                ' link's source is Futuri or its script starts with "[GPT]" (in any case). On that
                ' path the Disabled voice source check below is skipped.
                If aiVoiceLinkSettings.UseFuturiAudioAI AndAlso (item.Params.Source = AiVoiceLinkParams.AiVoiceLinkSourceTypeEnum.Futuri OrElse item.GetScriptText.StartsWith("[GPT]", StringComparison.InvariantCultureIgnoreCase)) Then
                    additionalInfo("isFuturiAudioAIMedia") = True
                    aiProvider = "Futuri"

                    ' The external path needs the log item's MediaExternalReference to be a URL
                    ' starting with "http", because that address is what the audio is later
                    ' downloaded from. The empty Then branch means the method simply carries on.
                    If logItem.MediaExternalReference > "" AndAlso logItem.MediaExternalReference.StartsWith("http", StringComparison.InvariantCultureIgnoreCase) Then

                    Else
                        Dim message = "The breaknote has not been submitted to the Futuri service"
                        _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId, Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem.EstimatedStartDateTimeUtc.ToLocalTime} {logItem.ItemTitle}", message))
                        Return New ObjectResult(Of MediaItem) With {.FailMessage = message}
                    End If
                ElseIf aiVoiceLinkSettings.VoiceSource = StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Disabled Then
                    Const message = "VoiceSource is set to Disabled"
                    ___BRDebug.Append(message, DebugMode.Log, DebugIndent.None)
                    Return New ObjectResult(Of MediaItem) With {.FailMessage = "AI Voice Links are not configured in Station Settings"}
                End If

                Dim success = False

                ' Even the download path needs at least one section, so a link with an empty
                ' Sections list stops here with no notification.
                If item?.Sections Is Nothing OrElse Not item.Sections.Any() Then
                    Return New ObjectResult(Of MediaItem) With {.FailMessage = "AI Voice Link does not have a script to turn into audio"}
                End If

                ' A MediaId above zero means the link already owns a slot from an earlier run, and
                ' that slot is reused without a search.
                If item.MediaId <= 0 Then
                    ' The wait gives up after 3000 ms. success2 records whether the semaphore was
                    ' actually acquired, so Release is only called by a holder.
                    Dim success2 = Await _FindFirstAvailableAiVoiceMediaIdByItemTypeLock.WaitAsync(3000)
                    Try
                        foundMediaItemId = _MyriadDatabase.Media.FindFirstAvailableIdByItemType(MyriadItemTypes.AiVoiceLink, excludeDeletedItems:=False, excludeUnusedItems:=True, excludeItemsWithExpiringEmbargoes:=True)
                        ' The slot is written while the lock is held, so a link searching next finds
                        ' it taken and does not claim the same id. A slot that gets no audio is
                        ' given back at the end.
                        If foundMediaItemId > 0 Then _MyriadDatabase.Media.WriteItem(New MediaItem(foundMediaItemId) With {.ItemType = MyriadItemTypes.AiVoiceLink, .IsSweeper = True}, Nothing, MyriadMedia.WriteMediaItemFlags.InhibitRecycle Or MyriadMedia.WriteMediaItemFlags.SilentMode)
                    Catch ex As Exception

                    Finally
                        ' Release sits in Finally so that an exception in the search or the write
                        ' cannot leave the semaphore held, which would block every later claim.
                        If success2 Then
                            Try
                                _FindFirstAvailableAiVoiceMediaIdByItemTypeLock.Release()
                            Catch ex As Exception

                            End Try
                        End If
                    End Try

                    ' A result of 0 or less means no free id was found in the AI voice link media
                    ' range(s). The link keeps its unset MediaId.
                    If foundMediaItemId <= 0 Then
                        Dim message = "Could not find any empty Media Items in the Voice Track range(s) for a new AI Voice Link"
                        _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId, Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem.EstimatedStartDateTimeUtc.ToLocalTime} {logItem.ItemTitle}", message))
                        Return New ObjectResult(Of MediaItem) With {.FailMessage = message}
                    End If

                    ' The chosen slot is written back to the item, so once its audio is saved a
                    ' later call with this item skips the search and reuses the same slot.
                    item.MediaId = foundMediaItemId
                End If

                ' This reads either the reused slot or the placeholder that was just written. A
                ' missing item yields a null Result rather than an exception.
                Dim mediaItemResult = Await _MyriadDatabase.Media.ReadEntireItemAsync(item.MediaId)
                Dim mediaItem = mediaItemResult?.Result

                If mediaItem IsNot Nothing Then
                    Try
                        ' A slot that already holds audio is emptied first: its file is deleted
                        ' and its length set to zero, then the item is written back. Because
                        ' TotalLength is reset here, a stale length cannot later pass the success
                        ' test if the new import fails.
                        If mediaItem.TotalLength > TimeSpan.Zero Then
                            ' First need to delete the audiofile
                            If ___BRGeneral.CheckFileExists(mediaItem.MediaLocation) Then GeneralEx.DFSDelete(mediaItem.MediaLocation)

                            mediaItem.ItemType = MyriadItemTypes.AiVoiceLink
                            mediaItem.IsSweeper = True

                            mediaItem.TotalLength = TimeSpan.Zero
                            mediaItem.CheckTimings()

                            ' InhibitAutoUpdateLastModified keeps this intermediate write from
                            ' moving the item's last-modified time. The final write of the new
                            ' audio does not pass this flag.
                            Dim writeMediaItemFlags = MyriadMedia.WriteMediaItemFlags.InhibitRecycle Or MyriadMedia.WriteMediaItemFlags.InhibitAutoUpdateLastModified Or MyriadMedia.WriteMediaItemFlags.SilentMode
                            _MyriadDatabase.Media.WriteItem(mediaItem, Nothing, writeMediaItemFlags)
                        End If
                    Catch ex As Exception
                        ' A failure while clearing old audio aborts the whole run. The Finally
                        ' block then deletes the slot only if this call claimed it; a reused slot
                        ' is left alone.
                        Dim message = ___BRDebug.ReportError("removing the existing AI Voice Link audio", ex, True, False)
                        _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId, Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem.EstimatedStartDateTimeUtc.ToLocalTime} {logItem.ItemTitle}", message))
                        Return New ObjectResult(Of MediaItem)(ex) With {.FailMessage = message}
                    End Try
                End If

                ' With no stored item, an in-memory one is built for the slot id. It is only saved
                ' if the import below succeeds.
                If mediaItem Is Nothing Then
                    mediaItem = New MediaItem(item.MediaId)
                End If

                mediaItem.ItemType = MyriadItemTypes.AiVoiceLink
                mediaItem.IsSweeper = True ' assume this is a sweeper???

                ' The database's primary audio format decides both the generator's output request
                ' and the file name and format of the imported copy.
                Dim destinationFormat As AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat

                ' progressItem is whatever action was last on the caller's progress list at this
                ' point. It is relabelled and later marked completed at 100.
                Dim progressItem = progress?.Actions.LastOrDefault
                If progressItem IsNot Nothing Then
                    progressItem.Caption = "Generating audio"
                    progressItem.Progress = 10
                End If

                ' Both branches below fill this. DestinationFileName is the temporary audio that
                ' is copied into the slot and then deleted.
                Dim renderResult As AiVoiceLinkGeneratorBase.RenderResult

                ' Check Futuri first

                If aiVoiceLinkSettings.UseFuturiAudioAI AndAlso logItem.MediaExternalReference > "" AndAlso logItem.MediaExternalReference.StartsWith("http", StringComparison.InvariantCultureIgnoreCase) Then
                    ' This download branch is taken whenever UseFuturiAudioAI is on and the log
                    ' item has an http reference, whatever the link's own source is. In that case
                    ' aiProvider can still be empty. The download result's Result flag is not
                    ' checked here, unlike the generator branch.
                    Dim provider As New FuturiAudioAiGenerator(MyriadDatabase, StationId)

                    Dim futuriProgressItem As ProgressItem = Nothing
                    If progress IsNot Nothing Then
                        futuriProgressItem = New ProgressItem("Downloading breaknote from Futuri")
                        progress.AddAction(futuriProgressItem)
                    End If

                    renderResult = Await provider.DownloadFileAsync(logItem, item, futuriProgressItem)
                Else
                    ' Find the appropriate Voice Link Generator
                    Dim sections = ReadAiVoiceReplacementWordsDictionary()?.Dictionary
                    ' The replacement list is applied before speech is generated, so the generator
                    ' never sees the original spellings. A failed read gives a null Dictionary,
                    ' and the scripts then go through unchanged.
                    If sections IsNot Nothing Then
                        For Each sectionItem In item.Sections
                            Dim scriptText = sectionItem.ScriptText
                            If scriptText > "" Then
                                additionalInfo("replacementDictionaryCount") = sections.Count
                                ' Each pair replaces every case-insensitive match, in file order,
                                ' so a later pair also sees the output of earlier ones. For
                                ' example, the pair "St." → "Street" turns "Main st. today" into
                                ' "Main Street today".
                                For Each foundSpec In sections
                                    scriptText = Replace(scriptText, foundSpec.Original, foundSpec.Replacement, Compare:=CompareMethod.Text)
                                Next
                            End If
                            ' The replaced text is written back into the link's sections, so it is
                            ' also what the word and character counts at the end measure.
                            sectionItem.ScriptText = scriptText
                        Next
                    End If

                    Dim generator As AiVoiceLinkGeneratorBase = Nothing
                    ' The factory picks the generator from the family settings station's AI voice
                    ' link settings. Nothing means no text-to-speech engine matches, which is
                    ' reported like any other failure.
                    generator = AiVoiceLinkGeneratorFactory.GetVoiceLinkGenerator(_MyriadDatabase, StationInfo.FamilySettingsStationId, aiVoiceLinkSettings)
                    If generator Is Nothing Then
                        Dim message = "Could not find suitable Text to Speech generator - check Station Settings"
                        _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId, Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem.EstimatedStartDateTimeUtc.ToLocalTime} {logItem.ItemTitle}", message))

                        Return New ObjectResult(Of MediaItem) With {.FailMessage = message}
                    End If

                    additionalInfo("DefaultVoiceReference") = If(generator?.GetDefaultVoiceReference(), "")
                    Dim sw = Stopwatch.StartNew
                    ' The generator reports into the last progress action, which is the
                    ' "Generating audio" action set up above.
                    renderResult = Await generator.RenderAiVoiceLinkAsync(_MyriadDatabase, StationId, item, destinationFormat, progress?.Actions?.LastOrDefault)
                    If Not renderResult.Result Then
                        ' A year of 1 means the log item has no estimated start
                        ' (DateTime.MinValue). The notification then names the item by its title
                        ' alone instead of showing a meaningless time.
                        If logItem.EstimatedStartDateTimeUtc.Year > 1 Then
                            _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId, Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem.EstimatedStartDateTimeUtc.ToLocalTime} {logItem.ItemTitle}", renderResult.FailOrExceptionMessage))
                        Else
                            _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId, Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem.ItemTitle}", renderResult.FailOrExceptionMessage))
                        End If
                        ' The history entry keeps the failure message, the final script and the
                        ' SSML together, so the exact text that failed can be seen later. It is
                        ' logged with a Failure status.
                        Dim detail = $"{renderResult?.FailOrExceptionMessage} {vbCrLf}{vbCrLf}{renderResult?.FinalScript}{vbCrLf}{vbCrLf}Advanced: {renderResult?.FinalSsml}"
                        LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.AiVoiceLinkSpeechCreated, logItem.EstimatedStartDateTimeUtc, DateTime.MinValue, detail.Trim, False, DirectoryEventStatusEnum.Failure)
                        ' The render result is passed back as the failure. If a slot was claimed,
                        ' the Finally block releases it.
                        Return New ObjectResult(Of MediaItem)(renderResult)
                    End If
                    sw.Stop()
                    additionalInfo("renderAiVoiceLinkTimeTaken") = sw.ElapsedMilliseconds
                End If

                If progressItem IsNot Nothing Then
                    progressItem.Caption = "Generating audio"
                    progressItem.Success = ProgressItem.SuccessEnum.Completed
                    progressItem.Progress = 100
                    ' The new "Saving audio" action becomes the last one in the list, and the copy
                    ' handlers below report into it.
                    progress?.AddAction($"Saving audio into Media ID: {item.MediaId}")
                End If

                ' Only the first media range for the AI voice link item type is consulted. Its
                ' Normalisation settings decide whether the audio is changed during the copy or
                ' only measured.
                Dim mediaRange = _MyriadDatabase.Media.ReadMediaRanges(MyriadItemTypes.AiVoiceLink)?.FirstOrDefault
                Dim normalisation = mediaRange?.Settings?.Normalisation


                Dim destinationFilename = _MyriadDatabase.Media.GetItemFilename(item.MediaId, destinationFormat.FormatType)

                ' AutoTop with a threshold of 0.5 lets the copy discard time from the start of the
                ' file. The amount discarded is read back through AutoTopTimeDiscarded when the
                ' intro is placed.
                Dim copyAudio As New CopyAudioFileNAudio() With {.AutoTop = True, .AutoTopThreshold = 0.5}
                Try
                    ' A range whose mode is None, or no range at all, means no normalisation and
                    ' no level scan. Neither Levels nor a custom gain is then set from this copy.
                    If normalisation IsNot Nothing AndAlso normalisation.Mode <> NormaliseModeEnum.None Then
                        ' With PermanentlyProcessMediaDuringImport, the gain is applied to the
                        ' samples during the copy. Without it, only a level summary is gathered,
                        ' so the gain can be stored as CustomGaindB and applied at playback.
                        If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                            copyAudio.Normalise = True
                            copyAudio.NormalisationdB = normalisation.LeveldB

                            Select Case normalisation.Mode
                                Case NormaliseModeEnum.Fixed
                                    copyAudio.NormalisationMode = CopyAudioFileNAudio.NormaliseModeEnum.Fixed
                                Case NormaliseModeEnum.AutoTrack
                                    copyAudio.NormalisationMode = CopyAudioFileNAudio.NormaliseModeEnum.AutoTrack
                                ' Any other mode leaves the copier's NormalisationMode at its
                                ' default while still asking it to normalise.
                                Case Else
                            End Select

                        Else
                            ' Ask to generate the media levels summary
                            copyAudio.ScanForLevelSummary = True
                        End If
                    End If

                    If progressItem IsNot Nothing Then
                        ' The shared field must be set before the handlers are attached, because
                        ' the handlers write through it. It is an instance field, so overlapping
                        ' runs on the same MyriadLog share it.
                        _AiVoiceLinkCopyProgressItem = progress?.Actions.LastOrDefault
                        AddHandler copyAudio.ScanAudioStartEvent, AddressOf AiVoiceLinks_CopyAudioFile_ScanAudioStartEvent
                        AddHandler copyAudio.ScanAudioProgressEvent, AddressOf AiVoiceLinks_CopyAudioFile_ScanAudioProgressEvent
                        AddHandler copyAudio.ScanAudioEndEvent, AddressOf AiVoiceLinks_CopyAudioFile_ScanAudioEndEvent
                        AddHandler copyAudio.AddAudioStartEvent, AddressOf AiVoiceLinks_CopyAudioFile_AddAudioStartEvent
                        AddHandler copyAudio.AddAudioProgressEvent, AddressOf AiVoiceLinks_CopyAudioFile_AddAudioProgressEvent
                        AddHandler copyAudio.AddAudioEndEvent, AddressOf AiVoiceLinks_CopyAudioFile_AddAudioEndEvent
                    End If

                    ___BRDebug.Append($"StationId: {StationId}: Importing AI Voice Link media '{renderResult.DestinationFileName}' into {destinationFilename}", DebugMode.Log, DebugIndent.None)
                    ' Only the format type, sample rate and channels are taken from the primary
                    ' format. Any other members of that format object are not copied into the
                    ' destination format.
                    Dim copyParams As New CopyAudioFileParams With {.DestinationFormat = New AudioFormat(destinationFormat.FormatType, destinationFormat.SampleRate, destinationFormat.Channels)}
                    Dim result As CopyResultEnum = copyAudio.CopyAudioFile(renderResult.DestinationFileName, destinationFilename, copyParams, True)

                    If progressItem IsNot Nothing Then
                        ' The handlers are detached straight after the copy. If CopyAudioFile
                        ' throws, this step is skipped and the copier is disposed with them still
                        ' attached.
                        RemoveHandler copyAudio.ScanAudioStartEvent, AddressOf AiVoiceLinks_CopyAudioFile_ScanAudioStartEvent
                        RemoveHandler copyAudio.ScanAudioProgressEvent, AddressOf AiVoiceLinks_CopyAudioFile_ScanAudioProgressEvent
                        RemoveHandler copyAudio.ScanAudioEndEvent, AddressOf AiVoiceLinks_CopyAudioFile_ScanAudioEndEvent
                        RemoveHandler copyAudio.AddAudioStartEvent, AddressOf AiVoiceLinks_CopyAudioFile_AddAudioStartEvent
                        RemoveHandler copyAudio.AddAudioProgressEvent, AddressOf AiVoiceLinks_CopyAudioFile_AddAudioProgressEvent
                        RemoveHandler copyAudio.AddAudioEndEvent, AddressOf AiVoiceLinks_CopyAudioFile_AddAudioEndEvent
                    End If

                    If result = CopyResultEnum.Success Then
                        ' Levels are only stored when the audio was not normalised in the copy,
                        ' which in practice is the scan-only case. Normalised audio keeps whatever
                        ' Levels the item already had.
                        If copyAudio?.LevelsSummary IsNot Nothing AndAlso Not copyAudio.Normalise Then
                            Dim measuredPeakLevel = copyAudio.LevelsSummary.LeftMaxdB

                            If measuredPeakLevel IsNot Nothing Then
                                ' The measured summary is rounded to one decimal place before it
                                ' is stored and before the gain is worked out from it.
                                Dim measuredLevels = New MediaItemLevels With {.LevelsSummary = copyAudio.LevelsSummary.RoundValuesToDecimalPlaces(1)}

                                If normalisation IsNot Nothing Then
                                    Dim customGain = MyriadMedia.GetCustomGainForLevels(normalisation, measuredLevels.LevelsSummary)
                                    ' A gain of 0 or 1 is treated as no adjustment and not stored.
                                    ' For example, a calculated 1 leaves CustomGaindB unset.
                                    If customGain IsNot Nothing AndAlso customGain <> 0 AndAlso customGain <> 1 Then
                                        measuredLevels.CustomGaindB = customGain
                                    End If
                                ElseIf mediaItem?.Levels?.CustomGaindB IsNot Nothing Then
                                    measuredLevels.CustomGaindB = mediaItem?.Levels?.CustomGaindB
                                End If

                                ' When audio is processed permanently, a stored gain would be
                                ' applied on top of processed samples, so it is always cleared.
                                If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                                    measuredLevels.CustomGaindB = Nothing
                                End If
                                mediaItem.Levels = measuredLevels
                            End If
                        End If

                        ' The length is read from the imported file rather than from the rendered
                        ' one, so any time trimmed from the start is already taken out.
                        Dim lengthResult = MultimediaMethods.ReadAudioFileLength(destinationFilename)

                        ' Both failure returns leave foundMediaItemId set, so the Finally block
                        ' gives back a slot this call claimed.
                        If lengthResult Is Nothing Then
                            Return New ObjectResult(Of MediaItem) With {.FailMessage = "Could not read the length of the new AI Voice Link"}
                        ElseIf lengthResult.FailOrExceptionMessage > "" Then
                            Return New ObjectResult(Of MediaItem)(lengthResult)
                        Else
                            Dim lengthResultTimeSpan = lengthResult?.Result
                            ' A zero length leaves TotalLength at zero. The success test below
                            ' then fails, and the run ends with the "Could not import"
                            ' notification.
                            If lengthResultTimeSpan > TimeSpan.Zero Then

                                mediaItem.MediaLocation = destinationFilename
                                mediaItem.ContentExists = ContentExistsEnum.Exists
                                mediaItem.TotalLength = lengthResult.Result
                                ' The playable span is the whole file, from zero to its length.
                                ' The extro starts at the very end until the search below finds an
                                ' earlier point.
                                mediaItem.MediaLength.SetStartAndEnd(TimeSpan.Zero, lengthResult.Result)
                                ' Voice Tracks set their extros within the actual audio file
                                mediaItem.Extro.Start = lengthResult.Result

                                If renderResult.HasNextItemStartMarker Then
                                    ' The generator's marker is in the rendered audio's time, so
                                    ' the start time the copy trimmed is subtracted, with negative
                                    ' amounts clamped to zero. For example, a marker at 4.2 s with
                                    ' 0.3 s trimmed gives an intro from 0 to 3.9 s. A result of
                                    ' zero or less sets no intro.
                                    Dim timeLeadingNextItem = renderResult.NextItemStartPosition.Subtract(Max(copyAudio.AutoTopTimeDiscarded, TimeSpan.Zero))
                                    If timeLeadingNextItem > TimeSpan.Zero Then
                                        mediaItem.Intro.SetStartAndEnd(TimeSpan.Zero, timeLeadingNextItem)
                                    End If
                                End If

                                ' CheckTimings runs after the length, extro and intro are set and
                                ' before the extro search reads MediaLength.End.
                                mediaItem.CheckTimings()

                                ' The extro threshold is half the configured AutoExtroThresholddB,
                                ' taken as a percentage and turned back into decibels. This way
                                ' the search in this audio uses a level lower than the general
                                ' setting.
                                Dim thresholdToSearchFor = Multimedia6.MultimediaApi.ConvertPercentageToDecibels(Multimedia6.MultimediaApi.ConvertDecibelsToPercentage(_MyriadDatabase.DatabaseSettings.Media.AutoExtroThresholddB) / 2)
                                Dim extroStart As TimeSpan
                                ' The search uses the item's own custom gain, so the threshold
                                ' applies to the level the listener would hear. Only a successful
                                ' search with a position above zero moves the extro.
                                Dim extroResult = copyAudio.AutoFindExtroBydB(destinationFilename, mediaItem.MediaLength.End, thresholdToSearchFor, mediaItem.Levels?.CustomGaindB, extroStart)
                                If extroResult = CopyResultEnum.Success AndAlso extroStart > TimeSpan.Zero Then
                                    mediaItem.Extro.Start = extroStart
                                End If
                            End If
                        End If

                    End If

                    ' Success is judged by the item's length alone, which is why any old length
                    ' was reset to zero earlier.
                    If mediaItem.TotalLength > TimeSpan.Zero Then
                        item.Status = AiVoiceLinkStatusEnum.Ready

                        mediaItem.ItemTitle = "AI Voice Link"
                        ' The item is titled generically, and DisplayAs carries the log item's
                        ' title for display.
                        mediaItem.DisplayAs = logItem.ItemTitle

                        If aiProvider > "" Then
                            mediaItem.Artists.Clear()
                            mediaItem.AddArtist(0, aiProvider)
                        End If

                        ' Add the description description based upon the estimated date and time
                        If logItem.EstimatedStartDateTimeUtc > Date.MinValue Then
                            ' The "G" format gives the local general date and time. The sequence
                            ' base time stands in when the estimated start is unset.
                            mediaItem.ItemDescription = logItem.EstimatedStartDateTimeUtc.ToLocalTime.ToString("G")
                        Else
                            mediaItem.ItemDescription = logItem.SequenceBaseDateTimeUtc.ToLocalTime.ToString("G")
                        End If

                        mediaItem.ExternalReference = $"{ToInvariantString(StationId)}-{ToInvariantString(logItem.Reference)}" ' Used to make sure that the item is not scheduled to play more than once

                        ' The delete date counts from the log sequence's base time, not from now.
                        ' For example, a base of the 1st with 7 days gives the 8th.
                        If StationSettings.SegueEditor.SetNewLinksToBeKilled Then
                            mediaItem.DeleteDateTime = logItem.SequenceBaseDateTimeUtc.AddDays(StationSettings.SegueEditor.SetNewLinksToBeKilledAfterDays)
                        End If

                        ' The notes are only replaced when the render produced a final script.
                        ' Otherwise the item keeps its existing notes.
                        If renderResult?.FinalScript > "" Then
                            mediaItem.Notes.Clear()
                            mediaItem.Notes.Add(New MediaNote(renderResult.FinalScript, NoteType.NotesTypeEnum.AiVoiceLinkSsmlText))
                            ' Only the first user-instructions note on the log item is copied
                            ' across, with its note type kept.
                            Dim originalNote = logItem.Notes.FirstOrDefault(Function(note) note.NoteType = NoteType.NotesTypeEnum.AiVoiceLinkUserInstructions)
                            If originalNote IsNot Nothing Then
                                mediaItem.Notes.Add(New MediaNote(originalNote.Notes, originalNote.NoteType))
                            End If
                        End If
                        ' This is the only write of the new audio's item, and it passes
                        ' MediaItemAdditionalInfoEnum.All. A run that fails before it leaves the
                        ' stored item as it was written earlier.
                        _MyriadDatabase.Media.WriteItem(mediaItem, MediaItemAdditionalInfoEnum.All, MyriadMedia.WriteMediaItemFlags.SilentMode)

                        success = True
                    End If

                    If success Then
                        ' Slot 4 of the log item's Information array mirrors the link's Status,
                        ' which is Ready at this point.
                        logItem.Information(4) = item.Status
                        logItem.MediaId = mediaItem.MediaId
                        logItem.MediaItem = mediaItem
                        ' Clearing the claimed id is what keeps the Finally block from deleting
                        ' the slot that now holds the new audio.
                        foundMediaItemId = 0
                    End If

                    If progress IsNot Nothing Then
                        ' The progress outcome follows the copy result only. A successful copy
                        ' whose length could not be read returns before reaching this line.
                        progress.CurrentActionSuccess = If(result = CopyResultEnum.Success, ProgressItem.SuccessEnum.Success, ProgressItem.SuccessEnum.Failed)
                    End If
                Finally
                    copyAudio?.Dispose()
                End Try

                Try
                    ' The rendered temporary file is deleted whether or not the import worked.
                    ' Errors are ignored so they cannot turn a finished link into a failure.
                    GeneralEx.DFSDelete(renderResult.DestinationFileName)
                Catch
                End Try

                ' Reached after a copy that failed or produced no length. The Finally block then
                ' releases any slot this call claimed.
                If Not success Then
                    Dim message = "Could not import the audio for the AI Voice Link"
                    _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, StationInfo.FamilySettingsStationId, Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaFailed, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), $"{logItem.EstimatedStartDateTimeUtc.ToLocalTime} {logItem.ItemTitle}", message))
                    Return New ObjectResult(Of MediaItem) With {.FailMessage = message}
                End If

                _MyriadDatabase.NotificationManager.TriggerNotificationAsync(NotificationTypeEnum.AiVoiceLinkGenerateMediaSuccess, StationInfo.FamilySettingsStationId, Notifications.Manager.GetNotificationParams(NotificationTypeEnum.AiVoiceLinkGenerateMediaSuccess, If(StationInfo IsNot Nothing, StationInfo.StationName, StationId), logItem.SequenceBaseDateTimeUtc.ToLocalTime, logItem.MediaId, logItem.ItemTitle))


                Dim resultScript = renderResult?.FinalScript
                ' The success history entry stores the trimmed final script, or an empty string
                ' when the render gave none.
                LogActionWithDatesToHistory(SecurityLogging.ScheduledLogEventIdsEnum.AiVoiceLinkSpeechCreated, logItem.EstimatedStartDateTimeUtc, DateTime.MinValue, If(resultScript?.Trim, ""), True, DirectoryEventStatusEnum.Success)

                ' The rest only feeds metrics. A failure while counting words is swallowed, so
                ' metrics can never fail a generated link.
                If item.Sections IsNot Nothing AndAlso item.Sections.Any Then
                    Dim voicesUsed As List(Of String)

                    Try
                        Const newLine = vbCrLf
                        ' The sections are joined with CRLF and trimmed, so the counts cover all
                        ' sections as one text after word replacement.
                        Dim allScriptText = String.Join(newLine, item.Sections.Select(Function(scriptItem) scriptItem.ScriptText)).Trim
                        Dim wordCount = GetWordCount(allScriptText)
                        additionalInfo("WordCount") = wordCount
                        additionalInfo("CharacterCount") = allScriptText.Length
                    Catch

                    End Try

                    ' Voices reported by the renderer take priority. Otherwise each section's
                    ' VoiceReference is used, with duplicates removed in both cases.
                    If renderResult?.VoicesUsed IsNot Nothing AndAlso renderResult.VoicesUsed.Any Then
                        voicesUsed = renderResult.VoicesUsed.Distinct.ToList
                    Else
                        voicesUsed = item.Sections.Select(Function(section) section.VoiceReference).Distinct.ToList()
                    End If
                    Dim voicesUsedAsString = String.Join(",", voicesUsed)

                    ' Styles always come from the sections, joined with commas.
                    Dim voiceStylesUsed = item.Sections.Select(Function(section) section.VoiceStyle).Distinct.ToList()
                    Dim voiceStylesUsedAsString = String.Join(",", voiceStylesUsed)

                    additionalInfo("Voices") = voicesUsedAsString
                    additionalInfo("Styles") = voiceStylesUsedAsString
                End If

                ' Both timings are in milliseconds, taken after any extro search moved the extro
                ' start.
                additionalInfo("AiVoiceLinkTotalDuration") = mediaItem.TotalLength.TotalMilliseconds
                additionalInfo("AiVoiceLinkExtro") = mediaItem.Extro.Start.TotalMilliseconds
                _MyriadDatabase.MetricsWatcher.TrackEvent("Log.GenerateAiVoiceLinkMedia", additionalInfo, additionalMetrics)

                Return New ObjectResult(Of MediaItem)(mediaItem)
            End If
        Catch ex As Exception
            ' An exception anywhere in the Try is reported and returned as a failure. The Finally
            ' block still gives back a claimed slot.
            Dim message = ___BRDebug.ReportError("generating the AI Voice Link", ex, True, False)
            Return New ObjectResult(Of MediaItem)(ex) With {.FailMessage = message}
        Finally
            ' A positive id here means this call claimed a slot but never filled it. The link's
            ' MediaId is cleared so the next run searches again, and the placeholder item is
            ' deleted.
            If foundMediaItemId > 0 Then
                item.MediaId = 0
                _MyriadDatabase.Media.DeleteItemAsync(foundMediaItemId, Nothing, True)
            End If
            ___BRDebug.ExitMethod2(DebugMode.Log, $"StationId:{StationId}, {logItem}")
        End Try
    End Function

    ''' <summary>
    ''' The words the station's AI voice links say differently, kept as JSON in the station's own
    ''' files folder beside its voice lists. No file gives an empty dictionary.
    ''' </summary>
    Public Function ReadAiVoiceReplacementWordsDictionary() As AiVoiceReplacementWordsDictionaryResult
        ' A missing station files folder or missing file yields an empty list, not an error.
        Try
            Dim folder As String = _MyriadDatabase.FileLocations?.GetStationFilesPath(_MyriadDatabase.DatabaseName, StationInfo.FamilySettingsStationId)
            Dim fileName As String = If(folder > "", IO.Path.Combine(folder, "AiVoiceReplacementWords.json"), "")
            Dim words As List(Of AiVoiceReplacementWordPair) = Nothing
            If fileName > "" AndAlso IO.File.Exists(fileName) Then
                ' A file containing JSON null deserialises to Nothing, which the line below turns
                ' into an empty list.
                words = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of AiVoiceReplacementWordPair))(IO.File.ReadAllText(fileName))
            End If
            Return New AiVoiceReplacementWordsDictionaryResult With {.Dictionary = If(words, New List(Of AiVoiceReplacementWordPair))}
        Catch ex As Exception
            ' A read or parse error is reported and returned with its exception. The result's
            ' Dictionary is then not filled, and the caller skips replacement.
            Return New AiVoiceReplacementWordsDictionaryResult(___BRDebug.ReportError("reading the AI voice link replacement words", ex, True, False), ex)
        End Try
    End Function

    ''' <summary>
    ''' The progress action that the audio copy of an AI voice link reports into.
    ''' </summary>
    Private _AiVoiceLinkCopyProgressItem As ProgressItem

    ''' <summary>
    ''' The six handlers only move the Progress of the shared action. Each scan or add phase runs it
    ''' from 0 through the reported percentage to 100, so a copy with both phases fills the same bar
    ''' twice.
    ''' </summary>
    Private Sub AiVoiceLinks_CopyAudioFile_ScanAudioStartEvent(sender As Object, e As ComponentModel.CancelEventArgs)
        If _AiVoiceLinkCopyProgressItem IsNot Nothing Then _AiVoiceLinkCopyProgressItem.Progress = 0
    End Sub
    Private Sub AiVoiceLinks_CopyAudioFile_ScanAudioProgressEvent(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
        ' ProgressPercentage is passed on as the copier reports it, with no rescaling.
        If _AiVoiceLinkCopyProgressItem IsNot Nothing Then _AiVoiceLinkCopyProgressItem.Progress = e.ProgressPercentage
    End Sub
    Private Sub AiVoiceLinks_CopyAudioFile_ScanAudioEndEvent(sender As Object, e As EventArgs)
        If _AiVoiceLinkCopyProgressItem IsNot Nothing Then _AiVoiceLinkCopyProgressItem.Progress = 100
    End Sub
    Private Sub AiVoiceLinks_CopyAudioFile_AddAudioStartEvent(sender As Object, e As ComponentModel.CancelEventArgs)
        If _AiVoiceLinkCopyProgressItem IsNot Nothing Then _AiVoiceLinkCopyProgressItem.Progress = 0
    End Sub
    Private Sub AiVoiceLinks_CopyAudioFile_AddAudioProgressEvent(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
        If _AiVoiceLinkCopyProgressItem IsNot Nothing Then _AiVoiceLinkCopyProgressItem.Progress = e.ProgressPercentage
    End Sub
    Private Sub AiVoiceLinks_CopyAudioFile_AddAudioEndEvent(sender As Object, e As EventArgs)
        If _AiVoiceLinkCopyProgressItem IsNot Nothing Then _AiVoiceLinkCopyProgressItem.Progress = 100
    End Sub

    ''' <summary>
    ''' Writes the link's script: a fresh one from the link's Params when there is no script or the
    ''' caller does not want the existing one, then, when populatePlaceholders is set, the tags
    ''' ({stationName}, {nextSongArtists}, {previousSongsArtists(2)}, {timeAsWords}, {weather},
    ''' {scriptfile:Headlines.txt}...) are filled from the items around the link. With useGpt the
    ''' filled text goes to the station's GPT source, and its answer becomes the script. A filled
    ''' script moves the link on to PendingMediaGeneration; the log item itself is not written.
    ''' </summary>
    Public Async Function GenerateAiVoiceLinkScriptAsync(logItem As LogItem, aiVoiceLink As AiVoiceLinkItem, relatedItems As List(Of LogItem), useExistingScript As Boolean, populatePlaceholders As Boolean, useGpt As Boolean, reason As GenerateAiVoiceLinkScriptReason, progress As ProgressClass) As Task(Of BooleanResult)
        ' Only a missing log item or link, a missing GPT source, an empty GPT answer or an
        ' exception gives False. The link's Sections and Status are changed in place.
        ___BRDebug.EnterMethod2(DebugMode.Log, $"StationId:{StationId}, {logItem}, {reason}")
        Try
            If logItem Is Nothing OrElse aiVoiceLink Is Nothing Then
                Return New BooleanResult(False, "No Log item/AI Voice Link supplied")
            End If
            Dim settings = StationSettings?.AiVoiceLink

            ' A fresh template is built from the link's Params when the caller asks for it or the
            ' link has no sections. The result is a single section with default voice settings.
            If Not useExistingScript OrElse Not aiVoiceLink.HasSections() Then
                aiVoiceLink.Sections = New List(Of AiVoiceLinkSection) From {New AiVoiceLinkSection(GetAiVoiceLinkScriptTemplate(aiVoiceLink.Params))}
            End If

            If populatePlaceholders Then
                Dim weather As String = Nothing
                For Each section In aiVoiceLink.Sections
                    ' The forecast is fetched at most once, and only once a section actually
                    ' contains {weather}. The fetch never returns Nothing, so later sections reuse
                    ' it. Earlier sections get Nothing, but they contain no {weather} tag.
                    If section.ScriptText > "" AndAlso section.ScriptText.IndexOf("{weather}", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso weather Is Nothing Then
                        weather = Await ReadAiVoiceLinkWeatherTextAsync()
                    End If
                    section.ScriptText = FillAiVoiceLinkTags(section.ScriptText, logItem, relatedItems, weather)
                Next
            End If

            If useGpt Then
                ' The GPT step needs a configured source. Any sections filled above are kept even
                ' when this returns False.
                If settings Is Nothing OrElse Not settings.HasGptSource Then
                    Return New BooleanResult(False, "AI GPT settings are not configured in Station Settings")
                End If
                If progress IsNot Nothing Then progress.AddAction(New ProgressItem("Requesting the script from the AI service"))
                ' The prompt is the whole filled script followed by a fixed instruction. The
                ' optional style keywords go into the system prompt instead.
                Dim prompt = aiVoiceLink.GetScriptText() & vbCrLf & "Create a script using the above information that will be used between songs."
                Dim systemPrompt = If(aiVoiceLink.Params.StyleKeywords > "", $"Write in this style: {aiVoiceLink.Params.StyleKeywords}.", "")
                ' The override counts only when it is enabled and above zero. Otherwise Nothing
                ' lets the settings' normal limit apply, because longResponse is False here.
                Dim maxTokens As Integer? = If(aiVoiceLink.Params.UseOverrideMaxTokens AndAlso aiVoiceLink.Params.OverrideMaxTokens > 0, aiVoiceLink.Params.OverrideMaxTokens, CType(Nothing, Integer?))
                Dim response = Await GetOpenAiChatResponseAsync(settings, prompt, systemPrompt, False, maxTokens, Threading.CancellationToken.None)
                ' On an empty answer, the sections stay as filled before the call and the status
                ' is left unchanged.
                If String.IsNullOrWhiteSpace(response) Then
                    If progress IsNot Nothing Then progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Failed
                    Return New BooleanResult(False, "The AI service returned no script")
                End If
                ' The answer is one section in the voice of the first section.
                Dim firstSection = aiVoiceLink.Sections.FirstOrDefault()
                aiVoiceLink.Sections = New List(Of AiVoiceLinkSection) From {New AiVoiceLinkSection(firstSection?.VoiceReference, firstSection?.VoiceStyle, firstSection?.Rate) With {.ScriptText = response}}
                If progress IsNot Nothing Then progress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
            End If

            ' The status moves on only when tags were filled. A GPT-only run leaves the status as
            ' it was.
            If populatePlaceholders Then
                aiVoiceLink.Status = AiVoiceLinkStatusEnum.PendingMediaGeneration
            End If
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(___BRDebug.ReportError("generating the AI Voice Link script", ex, True, False), ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Log, $"StationId:{StationId}, {logItem}")
        End Try
    End Function

    ''' <summary>
    ''' The words a generated script puts before the next item ("Coming up next is" in
    ''' GetAiVoiceLinkScriptTemplate), for editors that reword them before sending a script on.
    ''' </summary>
    Public Shared ReadOnly Property NextItemPrefixes As String() = {"Coming up next is "}

    ''' <summary>
    ''' A tagged script from the Params' probabilities: 0 leaves a part out, 1 puts it in half the
    ''' time, 2 or more always. A script is never empty: the next song stands in.
    ''' </summary>
    Private Shared Function GetAiVoiceLinkScriptTemplate(params As AiVoiceLinkParams) As String
        ' rnd.Next(2) yields 0 or 1, so a probability of 1 passes half the time and 2 or more
        ' always passes. The tagline is only drawn when the station name is included. For example,
        ' station 2, tagline 0, time 2 and all others 0 gives "{stationName}. It's
        ' {timeAsWords}.".
        Dim rnd As New Random()
        Dim include = Function(probability As Integer) rnd.Next(2) < probability
        Dim parts As New List(Of String)
        If include(params.IncludeStationNameProbability) Then
            parts.Add(If(include(params.IncludeStationTaglineProbability), "{stationName}: {stationTagLine}.", "{stationName}."))
        End If
        If include(params.IncludeTimeProbability) Then parts.Add("It's {timeAsWords}.")
        If include(params.PreviousSongProbability) Then parts.Add("That was {previousSongTitle} by {previousSongArtists}.")
        If include(params.WeatherProbability) Then parts.Add("The latest forecast is {weather}.")
        ' The next-song part is also added when nothing else was chosen, so an all-zero Params
        ' still gives a speakable script.
        If include(params.NextSongProbability) OrElse parts.Count = 0 Then parts.Add("Coming up next is {nextSongTitle} by {nextSongArtists}.")
        Return String.Join(" ", parts)
    End Function

    ''' <summary>
    ''' Fills the tags of one script from the items before and after the link. Tags this code does
    ''' not know, or that find nothing to say, are left as written.
    ''' </summary>
    Private Function FillAiVoiceLinkTags(script As String, logItem As LogItem, relatedItems As List(Of LogItem), weather As String) As String
        ' A script with no "{" cannot contain a tag, so it is returned untouched without looking
        ' at the surrounding items.
        If String.IsNullOrEmpty(script) OrElse script.IndexOf("{", StringComparison.Ordinal) < 0 Then Return script
        Dim items = If(relatedItems, New List(Of LogItem))
        Dim reference = logItem.ItemSequence.Reference
        ' The link is found by reference equality, or by a non-zero sequence reference, so a copy
        ' of the log item still matches.
        Dim index = items.FindIndex(Function(i) i Is logItem OrElse (reference > 0 AndAlso i.ItemSequence.Reference = reference))
        Dim previousItems, nextItems As List(Of LogItem)
        If index >= 0 Then
            ' The previous items are reversed so the nearest comes first. That way FirstOrDefault
            ' and Take(n) pick the songs closest to the link on both sides.
            previousItems = items.Take(index).Reverse().ToList()
            nextItems = items.Skip(index + 1).ToList()
        Else
            ' When the link is not in the list, neighbours are ordered by estimated start instead.
            ' Items starting at exactly the same time fall on neither side.
            previousItems = items.Where(Function(i) i.EstimatedStartDateTimeUtc < logItem.EstimatedStartDateTimeUtc).OrderByDescending(Function(i) i.EstimatedStartDateTimeUtc).ToList()
            nextItems = items.Where(Function(i) i.EstimatedStartDateTimeUtc > logItem.EstimatedStartDateTimeUtc).OrderBy(Function(i) i.EstimatedStartDateTimeUtc).ToList()
        End If
        Dim previousSongs = previousItems.Where(Function(i) i.ItemType = MyriadItemTypes.Song).ToList()
        Dim nextSongs = nextItems.Where(Function(i) i.ItemType = MyriadItemTypes.Song).ToList()
        ' Each song's artists are first joined as a spoken list. Empty results are dropped and
        ' duplicates removed, and then the songs are joined again. For example, songs by [A, B]
        ' and [C] give "A and B and C".
        Dim artistsOf = Function(songs As IEnumerable(Of LogItem)) JoinAsSpokenList(songs.Select(Function(song) JoinAsSpokenList(song.Artists.Select(Function(a) a.ArtistName))).Where(Function(a) a > "").Distinct())
        Dim settings = StationSettings?.AiVoiceLink

        ' The pattern accepts {name}, {name(n)} and {name:text}, and tag names match in any case.
        ' For example, {previousSongsArtists(2)} uses the two nearest earlier songs. A count too
        ' large for an Integer makes CInt throw, and the exception leaves the Replace call.
        Return Text.RegularExpressions.Regex.Replace(script, "\{(\w+)(?:\((\d+)\)|:([^}]*))?\}",
            Function(m)
                Dim count = If(m.Groups(2).Success, CInt(m.Groups(2).Value), 1)
                Dim value As String = Nothing
                Select Case m.Groups(1).Value.ToLowerInvariant()
                    Case "stationname"
                        ' The AI voice link settings' own name wins over the station's name. The
                        ' tagline works the same way.
                        value = If(settings?.StationName > "", settings.StationName, StationInfo?.StationName)
                    Case "stationtagline"
                        value = If(settings?.StationTagLine > "", settings.StationTagLine, StationInfo?.Tagline)
                    Case "timeaswords"
                        ' The time spoken is the link's estimated start in local time, not the
                        ' time the script is written.
                        value = New TimeAsWords().GetTimeText(logItem.EstimatedStartDateTimeUtc.ToLocalTime.TimeOfDay)
                    Case "weather"
                        value = weather
                    Case "nextsongtitle"
                        value = nextSongs.FirstOrDefault()?.ItemTitle
                    Case "nextsongartists", "nextsongsartists"
                        value = artistsOf(nextSongs.Take(count))
                    Case "previoussongtitle"
                        value = previousSongs.FirstOrDefault()?.ItemTitle
                    Case "previoussongartists", "previoussongsartists"
                        value = artistsOf(previousSongs.Take(count))
                    Case "nextitemtitle"
                        value = nextItems.FirstOrDefault()?.ItemTitle
                    Case "previousitemtitle"
                        value = previousItems.FirstOrDefault()?.ItemTitle
                    ' The text after the colon is trimmed and used as a file name. Tags other than
                    ' scriptfile ignore that text.
                    Case "scriptfile"
                        value = ReadAiVoiceLinkScriptFile(m.Groups(3).Value.Trim())
                End Select
                ' An unknown tag, or one with nothing to say, is left as it was written, so a gap
                ' stays visible in the script. Values that are used are trimmed.
                Return If(value > "", value.Trim(), m.Value)
            End Function, Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' "A", "A and B", "A, B and C".
    ''' </summary>
    Private Shared Function JoinAsSpokenList(names As IEnumerable(Of String)) As String
        ' Empty names are dropped first. No names gives Nothing, and one name gives just that
        ' name. For example, ["A", "B", "C"] becomes "A, B and C".
        Dim list = names.Where(Function(n) n > "").ToList()
        If list.Count <= 1 Then Return list.FirstOrDefault()
        Return String.Join(", ", list.Take(list.Count - 1)) & " and " & list.Last()
    End Function

    ''' <summary>
    ''' The text of a {scriptfile:...} tag: a full path as given, or a file in the station's own
    ''' files folder. Nothing when the file is missing.
    ''' </summary>
    Private Function ReadAiVoiceLinkScriptFile(fileName As String) As String
        ' In VB string comparison, both Nothing and an empty name compare as <= "", so no tag text
        ' gives Nothing.
        If fileName <= "" Then Return Nothing
        ' A relative name is resolved against the station's files folder. A rooted path is read
        ' exactly as given.
        If Not IO.Path.IsPathRooted(fileName) Then
            Dim folder As String = _MyriadDatabase.FileLocations?.GetStationFilesPath(_MyriadDatabase.DatabaseName, StationInfo.FamilySettingsStationId)
            If folder <= "" Then Return Nothing
            fileName = IO.Path.Combine(folder, fileName)
        End If
        ' The whole file is returned as one string. Nothing leaves the {scriptfile:...} tag in
        ' place.
        Return If(IO.File.Exists(fileName), IO.File.ReadAllText(fileName), Nothing)
    End Function

    ''' <summary>
    ''' The forecast from the station's weather provider: the first paragraph, or the headline.
    ''' </summary>
    Private Async Function ReadAiVoiceLinkWeatherTextAsync() As Task(Of String)
        Dim provider = SmartInfo.SmartInfoEngine.GetNewWeatherProvider(StationSettings)
        ' No weather provider for the station gives an empty string, so the {weather} tag stays in
        ' the script.
        If provider Is Nothing Then Return ""
        Dim report = Await provider.ReadFromSourceAsync(StationSettings, True)
        ' The first paragraph with text is used, then the headline, then an empty string. The
        ' result is never Nothing.
        Dim paragraph = report?.WeatherParagraphs?.FirstOrDefault(Function(p) p.Value > "")
        Return If(paragraph?.Value, If(report?.WeatherHeadline, ""))
    End Function

    ''' <summary>
    ''' One answer from the station's GPT source (OpenAI, or an Azure OpenAI deployment through its
    ''' OpenAI-compatible endpoint). maxTokens overrides the settings' limit, which is the long one
    ''' when longResponse is set.
    ''' </summary>
    Public Async Function GetOpenAiChatResponseAsync(settings As StationSettings.AiVoiceLinkSettingsClass, prompt As String, systemPrompt As String, longResponse As Boolean, maxTokens As Integer?, ct As Threading.CancellationToken) As Task(Of String)
        Dim client As OpenAI.Chat.ChatClient
        ' A null settings object or an unknown source falls through to Case Else and throws. The
        ' script method checks HasGptSource first, so it returns a message instead.
        Select Case settings?.GptSource
            Case StationSettings.AiVoiceLinkSettingsClass.GptSourceEnum.OpenAi
                ' When no model is set, "gpt-4o" is used.
                client = New OpenAI.Chat.ChatClient(If(settings.OpenAiModel > "", settings.OpenAiModel, "gpt-4o"), New System.ClientModel.ApiKeyCredential(settings.OpenAiApiKey))
            Case StationSettings.AiVoiceLinkSettingsClass.GptSourceEnum.AzureOpenAi
                Dim options As New OpenAI.OpenAIClientOptions With {.Endpoint = New Uri(settings.AzureOpenAiEndpoint.TrimEnd("/"c) & "/openai/v1/")}
                client = New OpenAI.Chat.ChatClient(settings.AzureOpenAiDeploymentName, New System.ClientModel.ApiKeyCredential(settings.AzureOpenAiApiKey), options)
            Case Else
                Throw New InvalidOperationException("AI GPT settings are not configured in Station Settings")
        End Select

        ' The station's downloaded system prompt comes first.
        systemPrompt = $"{ReadAiSystemPromptFromFile()} {systemPrompt}".Trim()
        ' The language request is appended last, so it follows both the station's prompt and any
        ' style keywords.
        If settings.RequestGptTranslation AndAlso settings.GptTranslationLanguage > "" Then
            systemPrompt = $"{systemPrompt} Write the answer in {settings.GptTranslationLanguage}.".Trim()
        End If
        Dim messages As New List(Of OpenAI.Chat.ChatMessage)
        ' An empty system prompt is left out entirely rather than sent as a blank message.
        If systemPrompt > "" Then messages.Add(New OpenAI.Chat.SystemChatMessage(systemPrompt))
        messages.Add(New OpenAI.Chat.UserChatMessage(prompt))
        Dim chatOptions As New OpenAI.Chat.ChatCompletionOptions With {
            .Temperature = settings.GptTemperature,
            .MaxOutputTokenCount = If(maxTokens, If(longResponse, settings.GptLongResponseMaxTokens, settings.GptMaxTokens))}
        Dim completion = Await client.CompleteChatAsync(messages, chatOptions, ct)
        ' The text of every content part is joined and trimmed. An answer with no text parts gives
        ' an empty string, which the script method treats as failure.
        Return String.Concat(completion.Value.Content.Select(Function(part) part.Text)).Trim()
    End Function

#End Region

End Class
