' Imports an audio file into an existing media id and writes the finished item to the database.
' ILM and pool source references are first downloaded to the temp folder along with any artwork.
' Metadata then comes from the file and from sidecar files sharing its base name. After the id is
' checked and reserved, the audio and related files are copied into the media location and the
' item is written. Advert lines, future moves, peak files, previews, history and events follow.
' ApplyImportParamsToMediaItem applies the caller's Force* overrides after every read.
' PopulateFromIlmXml handles one sidecar XML shape.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ProgressItem
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.DataLocations
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.LegacyMyriad3
Imports GaldeLio.MyriadDatabaseCore6.LegacyMyriad4
Imports GaldeLio.MyriadDatabaseCore6.Profiling
Imports GaldeLio.MyriadDatabaseCore6.PromoOnly
Imports GaldeLio.MyriadDatabaseCore6.SecurityLogging
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports GaldeLio.MyriadMediaEngineCore6.MediaImage
Imports GaldeLio.Multimedia6
Imports CsvHelper
Imports CsvHelper.Configuration

Partial Public Class MyriadMedia
	Implements Media.IMedia, INotifyPropertyChanged


	''' <summary>
	''' Imports an audio file into the existing media Id, writing the associated audio format to disk, including related files.
	''' </summary>
	Public Async Function ImportMediaFileAsync(mediaId As Integer, importFileName As String, params As ImportMediaFileParams, silentMode As Boolean) As Task(Of ImportMediaFileResult)

		' The steps run in a fixed order: guards, online download, metadata read, in-use check,
		' preview event, reservation, copy into the media location, related files, database write,
		' then follow-up writes. Most failures exit through ExitMethod2 and return an unsuccessful
		' ImportMediaFileResult. They log to history only when WriteHistory is set and show a
		' message box only when silentMode is off.
		___BRDebug.EnterMethod2(DebugMode.Database, $"mediaId: {ToInvariantString(mediaId)},importFilename: {importFileName}")

		' These two guards return before any history is written or any file is touched, so a
		' missing database needs no cleanup.
		If _MyriadDatabase Is Nothing Then
			___BRDebug.ExitMethod2(DebugMode.Database, "No MyriadDatabase object")
			Return New ImportMediaFileResult(False, DatabaseResources.NoMyriaddatabaseObjectText)
		End If
		If _MyriadDatabase.DatabaseSettings Is Nothing Then
			___BRDebug.ExitMethod2(DebugMode.Database, "No database settings object")
			Return New ImportMediaFileResult(False, DatabaseResources.NoMyriadDatabaseSettingsText)
		End If

		' A missing params object is replaced by defaults so the rest of the method can read its
		' members without testing params itself.
		If params Is Nothing Then params = New ImportMediaFileParams()

		' The preview args are built up front because the final ActionEvent is constructed from
		' this same object, carrying the same id and file name.
		Dim previewAction As MyriadMediaPreviewActionEventArgs = New MyriadMediaPreviewActionEventArgs(MyriadMediaEventArgsBase.ActionFlags.ImportMediaFile)
		previewAction.MediaId = mediaId
		previewAction.ParamString = importFileName

		' Nothing has been reserved or downloaded yet, so an invalid id can return straight away.
		If Not IsMediaIdValid(mediaId) Then
			If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, CInt(mediaId.ToString), params.InformationFilename, MediaResources.InvalidMediaIdText, 0)
			If Not silentMode Then HelperWpf.TopMostMessageBox.Show(String.Format(DatabaseResources.File0CannotBeImportedIntoMediaId1BecauseThatNotValidMediaIdText, importFileName, ToInvariantString(mediaId)), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
			___BRDebug.ExitMethod2(DebugMode.Database, "invalid mediaid")
			Return New ImportMediaFileResult(False, String.Format(DatabaseResources.InvalidMediaIDParenthesesText, mediaId))
		End If

		' importedItem collects everything that is read or downloaded and is the object finally
		' written. downloadedFilename stays empty unless the ILM branch chooses a temp path.
		Dim importedItem As New MediaItem
		Dim downloadedFilename As String = ""

		'IF THE SOURCE FILE IS AN ILM PATTERN THEN DOWNLOAD THE AUDIO FROM THAT
		If IsIlmPattern(importFileName) Then

			' The ILM reference becomes the external reference only when the caller supplied none,
			' but it always becomes the source reference, which the metrics step at the end tests.
			If String.IsNullOrEmpty(params.Settings.ForceExternalReference) Then
				params.Settings.ForceExternalReference = importFileName
			End If
			params.Settings.ForceSourceReference = importFileName
			' If the string cannot be parsed the result is Nothing and the whole branch is
			' skipped. The method then continues with the pattern string itself as the file name.
			Dim ilmIdentifier As IlmTrackIdentifier = ParseIlmString(importFileName)

			If ilmIdentifier IsNot Nothing Then
				' The feature check comes before any client is created, so a disabled ILM import
				' never opens a connection.
				If Not _MyriadDatabase.DatabaseSettings.Media.IsIlmImportEnabled Then
					Dim errorText = MediaSourceResources.ILikeMusicNotAvailableErrorText
					If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importFileName, errorText, 0)
					If Not silentMode Then HelperWpf.TopMostMessageBox.Show(errorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.ExitMethod2(DebugMode.Database, "Failed: ILM is not available")
					Return New ImportMediaFileResult(False, errorText)
				End If
				' _IlmClient is used for the URL lookup below, so this call must succeed first.
				' Its failure message is passed through unchanged to history, the message box and
				' the result.
				Dim createClientResult = Await EnsureIlmClientAsync()
				If Not createClientResult.IsSuccess Then
					Dim errText = createClientResult.FailOrExceptionMessage()
					If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importFileName, errText, 0)
					If Not silentMode Then HelperWpf.TopMostMessageBox.Show(errText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.ExitMethod2(DebugMode.Database, "ILM client creation failed")
					Return New ImportMediaFileResult(False, errText)
				End If

				Dim ilmTrackInfo As AssetsResultDto = Nothing
				' The cancellation token comes from params.Progress.CancellationTokenSource and
				' falls back to CancellationToken.None when any link in that chain is Nothing.
				' Track info is optional: a missing result only means no metadata is applied, and
				' the download is still attempted.
				Dim requestResult As ObjectResult(Of AssetsResultDto) = Await RequestIlmTrackInfoAsync(ilmIdentifier, If(params?.Progress?.CancellationTokenSource?.Token, System.Threading.CancellationToken.None))
				ilmTrackInfo = requestResult?.Result
				If ilmTrackInfo IsNot Nothing Then
					' The track info is written into params.Settings rather than onto the item. It
					' therefore takes effect through ApplyImportParamsToMediaItem, after the file
					' and sidecar reads.
					ApplyIlmInfoToImportSettings(params.Settings, ilmTrackInfo)
					importedItem.IngestCategoryName = ilmTrackInfo.GenreName
				End If

				Dim resourceUrl As String = Nothing
				Try
					' Colons are not allowed in Windows file names, so they become dashes to form
					' the temp name; for example "a:b" becomes "a-b.mp3" or "a-b.wav".
					Dim ilmFilename = importFileName.Replace(":", "-")
					' The download format follows the database's primary audio format. MP3
					' requests the 320kbps MP3, and every other format type downloads the WAV.
					Select Case Me.MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.FormatType
						Case AudioFormat.FormatTypeEnum.MP3
							resourceUrl = Await Me._IlmClient.GetMp3FileAsync(ilmIdentifier.AlbumId, ilmIdentifier.TrackNo, "320kbps")
							downloadedFilename = Path.Combine(Path.GetTempPath, ilmFilename & ".mp3")
						Case Else
							resourceUrl = Await Me._IlmClient.GetWavFileAsync(ilmIdentifier.AlbumId, ilmIdentifier.TrackNo)
							downloadedFilename = Path.Combine(Path.GetTempPath, ilmFilename & ".wav")
					End Select

					' An empty URL is turned into an exception so that it is reported by the same
					' Catch as a failed lookup.
					If String.IsNullOrWhiteSpace(resourceUrl) Then Throw New Exception(DatabaseResources.NoDownloadUrlAvailableText)

					' Any leftover temp file with the same name is deleted so the download starts
					' from an empty target.
					If CheckFileExists(downloadedFilename) Then DFSDelete(downloadedFilename)
				Catch ex As Exception
					' The text returned by ReportError is reused as the history entry, the message
					' text and the result message.
					Dim errorText = ReportError("finding the item in the I Like Music database", ex, True)
					If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importFileName, errorText, 0)
					If Not silentMode Then HelperWpf.TopMostMessageBox.Show(errorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.ExitMethod2(DebugMode.Database, "ILMClient.GetxxxFile resource url lookup failed")
					Return New ImportMediaFileResult(False, errorText)
				End Try

				Try
					___BRDebug.Append($"resourceUrl '{resourceUrl}', tempFilename '{downloadedFilename}'", DebugMode.Database)
					' After a successful download, importFileName points at the temp file.
					' DeleteOriginal is set so that file is removed once the import finishes.
					Await Global.GaldeLio.WebUtilitiesShared.DownloadPresignedAsync(resourceUrl, downloadedFilename)
					importFileName = downloadedFilename
					params.Flags = params.Flags Or ImportMediaFileParams.ImportFlags.DeleteOriginal
					' Artwork is optional. The inner Try swallows its failures, so a missing or
					' broken image never fails the audio import.
					If Not String.IsNullOrWhiteSpace(ilmTrackInfo?.Artwork) Then

						Try
							Dim imageExtn As String

							' The extension is chosen from a path segment of the artwork URL and
							' defaults to jpg; for example ".../image/png/cover" gives "png".
							imageExtn = "jpg"
							If ilmTrackInfo.Artwork.IndexOf("/jpeg/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
								imageExtn = "jpg"
							ElseIf ilmTrackInfo.Artwork.IndexOf("/gif/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
								imageExtn = "gif"
							ElseIf ilmTrackInfo.Artwork.IndexOf("/png/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
								imageExtn = "png"
							ElseIf ilmTrackInfo.Artwork.IndexOf("/bmp/", StringComparison.InvariantCultureIgnoreCase) > 0 OrElse ilmTrackInfo.Artwork.IndexOf("/bitmap/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
								imageExtn = "bmp"
							End If

							' The artwork lands beside the audio with the same base name, for
							' example a-b.wav gives a-b.png. It is queued in TemporaryImageFiles,
							' which the related-file step imports as images and then deletes.
							Dim artworkTempFilename = IO.Path.ChangeExtension(downloadedFilename, imageExtn)
							Await Global.GaldeLio.WebUtilitiesShared.DownloadPresignedAsync(ilmTrackInfo.Artwork, artworkTempFilename)
							importedItem.TemporaryImageFiles.Add(artworkTempFilename)
						Catch ex As Exception

						End Try

					End If
				Catch ex As Exception
					' This is reached only when the audio download throws, because artwork errors
					' are caught by the inner Try.
					Dim errorText = ReportError("downloading the audio from the I Like Music database", ex, True)
					If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importFileName, errorText, 0)
					If Not silentMode Then HelperWpf.TopMostMessageBox.Show(errorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.ExitMethod2(DebugMode.Database, "ILMClient.Download file from resource url failed")
					Return New ImportMediaFileResult(False, errorText)
				End Try

			End If
		End If

		'IF THE SOURCE FILE IS A POOL PATTERN THEN CONTINUE TO DOWNLOAD THE AUDIO FROM THAT
		Dim poolSearchResultItem As PromoOnly.TrackListingBase = Nothing
		If IsPoolPattern(importFileName) Then

			' Pool imports need the feature enabled in the database settings before any client
			' work.
			If Not _MyriadDatabase.DatabaseSettings.Media.CanUsePool Then
				Dim errorText = MediaSourceResources.PromoOnlyNotAvailableErrorText
				If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importFileName, errorText, 0)
				If Not silentMode Then HelperWpf.TopMostMessageBox.Show(errorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
				___BRDebug.ExitMethod2(DebugMode.Database, "Failed: Pool is not available")
				Return New ImportMediaFileResult(False, errorText)
			End If

			' Unlike the ILM branch, the pool pattern sets only the source reference and leaves
			' the external reference alone.
			params.Settings.ForceSourceReference = importFileName
			' A result of zero or less skips the download, and the pattern string then continues
			' as the file name.
			Dim poolId As Integer = ParsePoolString(importFileName)
			If poolId > 0 Then
				' _PoolClient is used for the download below, so its creation must succeed first.
				Dim createClientResult = Await EnsurePoolClientAsync()
				If Not createClientResult.IsSuccess Then
					Dim errText = createClientResult.FailOrExceptionMessage()
					If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importFileName, errText, 0)
					If Not silentMode Then HelperWpf.TopMostMessageBox.Show(errText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.ExitMethod2(DebugMode.Database, "pool client creation failed")
					Return New ImportMediaFileResult(False, errText)
				End If

				Dim requestResult = Await RequestPoolTrackInfoAsync(poolId, If(params?.Progress?.CancellationTokenSource?.Token, System.Threading.CancellationToken.None))
				poolSearchResultItem = requestResult?.Result
				If poolSearchResultItem IsNot Nothing Then
					ApplyPoolInfoToImportSettings(params.Settings, poolSearchResultItem)
					importedItem.IngestCategoryName = poolSearchResultItem.Genre
					If poolSearchResultItem.Label > "" Then
						If importedItem.Copyright Is Nothing Then importedItem.Copyright = New MediaCopyright()
						importedItem.Copyright.RecordLabel = poolSearchResultItem.Label
					End If
				End If

				Try

					' Progress(Of T) raises ProgressChanged on the context captured when it was
					' created. Each report is converted with FromDto(params.Progress) and
					' forwarded to DownloadProgressChanged.
					Dim prog As New Progress(Of DownloadProgress)
					AddHandler prog.ProgressChanged, Sub(sender, value) Me.DownloadProgressChanged(sender, value.FromDto(params.Progress))
					Dim downloadRes = Await _PoolClient.DownloadTrackAsync(poolSearchResultItem.TrackId.Value, Path.GetTempPath(), prog, Nothing, If(params?.Progress?.CancellationTokenSource?.Token, System.Threading.CancellationToken.None))
					' The client picks the destination name in the temp folder, and the import
					' carries on from that file. ImportFileProgress is reset to zero afterwards,
					' and DeleteOriginal removes the temp audio at the end.
					importFileName = downloadRes.DestinationFilename
					If params?.ImportFileProgress IsNot Nothing Then
						params.ImportFileProgress.Progress = 0
					End If
					params.Flags = params.Flags Or ImportMediaFileParams.ImportFlags.DeleteOriginal


					If Not String.IsNullOrWhiteSpace(poolSearchResultItem?.ReleaseImage) Then

						Try
							Dim imageExtn As String

							imageExtn = "jpg"
							If poolSearchResultItem.ReleaseImage.IndexOf("/jpeg/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
								imageExtn = "jpg"
							ElseIf poolSearchResultItem.ReleaseImage.IndexOf("/gif/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
								imageExtn = "gif"
							ElseIf poolSearchResultItem.ReleaseImage.IndexOf("/png/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
								imageExtn = "png"
							ElseIf poolSearchResultItem.ReleaseImage.IndexOf("/bmp/", StringComparison.InvariantCultureIgnoreCase) > 0 OrElse poolSearchResultItem.ReleaseImage.IndexOf("/bitmap/", StringComparison.InvariantCultureIgnoreCase) > 0 Then
								imageExtn = "bmp"
							End If

							' The artwork name is derived from the downloaded audio name, just as
							' in the ILM branch.
							Dim artworkTempFilename = IO.Path.ChangeExtension(downloadRes.DestinationFilename, imageExtn)
							Await Global.GaldeLio.WebUtilitiesShared.DownloadPresignedAsync(poolSearchResultItem.ReleaseImage, artworkTempFilename)
							importedItem.TemporaryImageFiles.Add(artworkTempFilename)
						Catch ex As Exception

						End Try

					End If

				Catch ex As Exception
					Dim errorText = ReportError("downloading the audio from the Promo Only service", ex, True)
					If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importFileName, errorText, 0)
					If Not silentMode Then HelperWpf.TopMostMessageBox.Show(errorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.ExitMethod2(DebugMode.Database, "poolClient.Download file from resource url failed")
					Return New ImportMediaFileResult(False, errorText)
				End Try
			End If

		End If

		' A caller-supplied information file marks the metadata as coming from an alternate file,
		' which later makes the total length be re-read from the audio itself. Otherwise the
		' import file doubles as the information file.
		If params.InformationFilename > "" Then
			params.InfoFromAlternateFile = True
		Else
			params.InformationFilename = importFileName
		End If

		If Not params.IsHeaderOnlyImport AndAlso Not String.IsNullOrWhiteSpace(params.InformationFilename) Then
			' ReadFromFile runs on a thread-pool thread so the awaiting caller is not blocked. The
			' returned level is compared against other levels throughout the rest of the method.
			params.metadataLevel = Await Task.Run(Function() importedItem.ReadFromFile(params.InformationFilename, True, silentMode))
			If params.metadataLevel = MediaItem.ReadFromFileResultEnum.Failed Then
				' In external playout mode an unreadable file is not fatal: the item simply points
				' at the file. In any other mode the import stops here.
				If Me.MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeExternal Then
					importedItem.MediaLocation = params.InformationFilename
				Else
					If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importFileName, DatabaseResources.CouldntReadAudioFileInfoText, 0)
					If Not silentMode Then HelperWpf.TopMostMessageBox.Show(String.Format(DatabaseResources.CannotImportAudioInfoEgDurationCannotBeReadMayHelpToReExportFromYourAudioEditorIn16BitLinearWavFormatText, importFileName, vbLf), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.ExitMethod2(DebugMode.Database, "MediaItem.ReadFromFile failed")
					Return New ImportMediaFileResult(False, String.Format(DatabaseResources.CouldntReadAudioInformationFrom0Text, importFileName))
				End If
			End If
		End If

		' The format is captured now, before the XML sidecar path can clear AudioFormat, so the
		' history entry at the end reports the source file's format.
		Dim sourceAudioFormat As AudioFormat = importedItem?.AudioFormat

		'CHECK IF THE ITEM IS ALREADY IN USE
		Dim itemStatus As ReadItemStatusResult = Await ReadItemStatusAsync(mediaId, silentMode)
		If itemStatus IsNot Nothing Then
			' An existing entry with status NotKnown and a total length of zero or more counts as
			' in use. Any other status found, or a negative length, falls through and is later
			' treated as already reserved.
			If itemStatus.ItemStatus = MediaItem.ItemStatusFlags.NotKnown AndAlso itemStatus.TotalLength >= TimeSpan.Zero Then

				If params.ForceOverrideExistingItem Then
					Dim writeFlags As WriteMediaItemFlags = WriteMediaItemFlags.InhibitAutoUpdateLastModified
					If silentMode Then writeFlags = writeFlags Or WriteMediaItemFlags.SilentMode
					' With ForceOverrideExistingItem, the existing item is deleted without
					' updating its last-modified date. Its status is then marked Deleted so that a
					' fresh reservation is made below.
					Dim deleteResult As BooleanResult = Await DeleteItemAsync(mediaId, Nothing, New Media.DeleteItemParams(writeFlags))
					' When deleteResult is Nothing, the comparison yields Nothing, which If treats
					' as False. Only an explicit False result stops the import.
					If deleteResult?.Result = False Then
						'failed to delete the item
						If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, CInt(mediaId.ToString), params.InformationFilename, DatabaseResources.MediaItemAlreadyInUseText, 0)
						If Not silentMode Then HelperWpf.TopMostMessageBox.Show(String.Format(DatabaseResources.File0CannotBeImportedIntoMediaIdBecauseThatItemAlreadyInUseCouldNotBeDeletedText, importFileName, ToInvariantString(mediaId)), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
						___BRDebug.ExitMethod2(DebugMode.Database, "media item is already in use and could not be deleted")
						Return New ImportMediaFileResult(False, String.Format(DatabaseResources.ExistingItemInMediaIdCouldNotBeDeletedText, mediaId, deleteResult.FailOrExceptionMessage()))
					End If
					itemStatus.ItemStatus = MediaItem.ItemStatusFlags.Deleted

					'success, OK to carry on with the import
				Else
					If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, CInt(mediaId.ToString), params.InformationFilename, DatabaseResources.MediaItemAlreadyInUseText, 0)
					If Not silentMode Then HelperWpf.TopMostMessageBox.Show(String.Format(DatabaseResources.File0CannotBeImportedIntoMediaIdBecauseThatItemAlreadyInUseText, importFileName, ToInvariantString(mediaId)), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
					___BRDebug.ExitMethod2(DebugMode.Database, "media item is already in use")
					Return New ImportMediaFileResult(False, String.Format(DatabaseResources.MediaIdAlreadyInUseValueText, mediaId))
				End If
			End If
		End If

		'Use the current media item's filename to remove the extension from as we're testing whether the ImportFileName has no extension (if only .wav) because it was renamed
		Dim nameWithoutExtension As String = RemoveFilenameExtension(GetItemFilename(mediaId, AudioFormat.FormatTypeEnum.Wav))
		' The comparison is case-insensitive and ignores extensions. If the item's WAV name is
		' D:\Media\00123.wav, then D:\Media\00123 and D:\Media\00123.mp3 both match. A match later
		' skips copying the audio into the media location.
		Dim importFileNameMatchesDBName As Boolean = RemoveFilenameExtension(importFileName).Equals(nameWithoutExtension, StringComparison.InvariantCultureIgnoreCase)

		Dim haveSourceMediaFile As Boolean = Not String.IsNullOrWhiteSpace(importFileName)
		' A negative length is used below as the file-not-found signal for full imports.
		Dim sourceMediaFileLength As Long = If(haveSourceMediaFile, GetFileLength(importFileName), 0)
		' The lazy list records every sidecar that was read. It is only created on the first Add,
		' so IsValueCreated later shows whether any sidecars need deleting.
		Dim alternateInfoFileswereRead As New Lazy(Of List(Of String))()
		' Sidecars are read only when the caller did not skip the check and an information file
		' name exists.
		Dim readAdjacentMetadataFiles As Boolean = (Not params.SkipAdjacentMetadataFilesCheck AndAlso Not String.IsNullOrWhiteSpace(params.InformationFilename))

		' PreventCallbacks suppresses both this preview event and the final ActionEvent. A handler
		' that cancels gets a successful result with the cancelled text, returned before any
		' reservation is made.
		If Not params.Flags.HasFlag(ImportMediaFileParams.ImportFlags.PreventCallbacks) Then
			RaiseEvent PreviewActionEvent(Me, previewAction)

			If previewAction.Cancel Then
				If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, CInt(ToInvariantString(mediaId)), importFileName, GeneralResources.CancelledText, 0)
				___BRDebug.ExitMethod2(DebugMode.Database, "Cancelled")
				Return New ImportMediaFileResult(True, GeneralResources.CancelledText)
			End If
		End If

		___BRDebug.Append($"InformationFileName={params.InformationFilename}", DebugMode.Database)
		' The normalise override is clamped to between -92 and 0; for example -100 becomes -92 and
		' 2.5 becomes 0.
		params.NormaliseOverridedB = ToRange(params.NormaliseOverridedB, -92.0F, 0.0F)
		___BRDebug.Append($"NormaliseOverridedB={params.NormaliseOverridedB.ToString()}", DebugMode.Database)

		If Not params.IsHeaderOnlyImport Then
			' A missing source file is fatal only for full imports outside external playout mode.
			If sourceMediaFileLength < 0 AndAlso Not Me.MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeExternal Then
				If params.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, params.InformationFilename, GeneralResources.FileNotFoundText, 0)
				If Not silentMode Then HelperWpf.TopMostMessageBox.Show(String.Format(DatabaseResources.File0CannotBeImportedIntoMediaId1BecauseFileCannotBeFoundText, importFileName, ToInvariantString(mediaId)), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
				___BRDebug.ExitMethod2(DebugMode.Database, "mediafile not found")
				Return New ImportMediaFileResult(False, String.Format(DatabaseResources.MediaFileNotFound0Text, importFileName))
			End If
		End If

		Dim successfullyReserved As Boolean = False

		' A reservation is made only when the id is free or was just deleted. Any other status
		' that passed the in-use check is treated as already reserved.
		If itemStatus Is Nothing OrElse itemStatus.ItemStatus = MediaItem.ItemStatusFlags.Deleted Then

			'DO A NEW RESERVATION
			Dim itemTitle As String
			' This builds the placeholder title shown while importing. Remote mode uses the forced
			' title or a generic text, and local mode uses the file name, so C:\In\Song.wav gives
			' "Song.wav" inside the importing text.
			If params.IsRemoteMode Then
				If params.Settings.ForceItemTitle > "" Then
					itemTitle = String.Format(DatabaseResources.ImportingValueText, params.Settings.ForceItemTitle)
				Else
					itemTitle = DatabaseResources.ImportingRemoteText
				End If
			Else
				itemTitle = Path.GetFileName(importFileName)
			End If

			' The reservation marks the id as Importing and NeedAttributes and records this
			' computer's name. The result later decides whether the write treats the destination
			' as empty and whether a failed write releases the id.
			successfullyReserved = Await ReserveItemAsync(mediaId,
														   MediaItem.ItemStatusFlags.Importing Or MediaItem.ItemStatusFlags.NeedAttributes,
														   GeneralResources.ImportingText,
														   String.Format(DatabaseResources.ImportingValueText, itemTitle),
														   String.Format(GeneralResources.OnComputerNameValueText, My.Computer.Name),
														   My.Computer.Name, Nothing, silentMode)
		Else
			successfullyReserved = True
		End If

		'IF THERE IS NO IMPORT PROGRESS THEN PREPARE THE PROGRESS ITEMS
		If params.Progress IsNot Nothing And params.ImportFileProgress Is Nothing Then
			params.PrepareProgress(_MyriadDatabase, importFileName)
		End If

		' The current media range supplies the defaults for item type, sweeper and colours when
		' the metadata is weak.
		Dim currentMediaRange As MediaRange = _MyriadDatabase.Media.ReadMediaRangeForId(mediaId)
		Dim advertLines As List(Of AdvertLine) = Nothing
		Dim itemFutureMoves As List(Of MediaItemFutureMove) = Nothing
		' workingItem refers to the same object as importedItem, so edits made through either name
		' land on one item. It is set to Nothing after CheckTimings.
		Dim workingItem = importedItem
		Dim normaliseMediaTiming As Boolean

		' For a full import, audio already known to be invalid demotes the import to header-only,
		' so the audio is not copied later.
		If haveSourceMediaFile AndAlso Not params.IsHeaderOnlyImport Then
			'GET THE DURATION ETC FROM THE IMPORT FILE
			If workingItem.AudioDataIsKnownInvalid Then
				params.IsHeaderOnlyImport = True
			End If
			If params?.Settings?.ForceMediaLength IsNot Nothing Then
				' Timing is normalised when the media starts at or before zero and its end is
				' within 0.5 of the total length, meaning it spans the whole file. A forced media
				' length replaces the one read from the file for this test.
				normaliseMediaTiming = (params.Settings.ForceMediaLength.Start <= TimeSpan.Zero AndAlso IsTimeNear(params.Settings.ForceMediaLength.End, importedItem.TotalLength, 0.5))
			Else
				normaliseMediaTiming = (importedItem.MediaLength.Start <= TimeSpan.Zero AndAlso IsTimeNear(importedItem.MediaLength.End, importedItem.TotalLength, 0.5))
			End If

			' When metadata came from an alternate file, the total length is read from the actual
			' audio. If that read fails, the length becomes -1 second.
			If params.InfoFromAlternateFile Then
				Dim fileLengthResult = MultimediaMethods.ReadAudioFileLength(importFileName)
				workingItem.TotalLength = If(fileLengthResult?.Result, TimeSpan.FromSeconds(-1))
			End If


		Else
			' For header-only imports, a forced media length sets the total length to its end and
			' copies its start and end. Otherwise the length becomes zero. MediaLocation is
			' cleared so the item points at no file.
			___BRDebug.Append("Metadata only import", DebugMode.Database)
			'SET AUDIO DATA TO UNKNOWN, 0 SECONDS
			If params?.Settings?.ForceMediaLength IsNot Nothing Then
				'THE ForceMedialength end time for a media file is the total length of a media item
				workingItem.TotalLength = params.Settings.ForceMediaLength.End
				workingItem.MediaLength.SetStartAndEnd(params.Settings.ForceMediaLength)
			Else
				workingItem.TotalLength = TimeSpan.Zero
			End If
			workingItem.MediaLocation = ""
		End If

		'READ ADJACENT INFORMATION FILES
		If readAdjacentMetadataFiles Then

			' Every sidecar shares the information file's base name with a different extension.
			' They are read in the order bcx, csv, xml, lst, cue, so fields set by a later file
			' overwrite those set by an earlier one.
			Dim infoFilename As String

			'Legacy Myriad 3 or BRAT 5 BCX
			infoFilename = Path.ChangeExtension(params.InformationFilename, ".bcx")
			' The bcx file is read as INI. Marker values are milliseconds parsed with Val, so
			' "Auto Start Point=1500" gives a media start of 1.5 seconds, while zero or
			' non-numeric text leaves the field unchanged. A genre also marks the item as a Song.
			If GetFileLength(infoFilename) > 0 Then
				___BRDebug.Append($"Reading BCX File '{infoFilename}'", DebugMode.Database)
				alternateInfoFileswereRead.Value.Add(infoFilename)
				Dim iniFile = New cINIFile(infoFilename)
				Try
					Dim itemTitle = iniFile.ReadString("INFO", "Title", "")
					If itemTitle > "" Then
						workingItem.ItemTitle = itemTitle.Trim
					End If
					Dim artistName = iniFile.ReadString("INFO", "Artist", "")
					If artistName > "" Then
						workingItem.AddArtist(0, artistName)
					End If
					Dim bcxGenreName = iniFile.ReadString("INFO", "Genre", "")
					If bcxGenreName > "" Then
						workingItem.ItemType = MediaItemTypes.Song
						workingItem.IngestCategoryName = bcxGenreName
					End If
					Dim bcxStartLoc = iniFile.ReadString("MARKERS", "Auto Start Point", "")
					If Val(bcxStartLoc) > 0 Then
						workingItem.MediaLength.Start = TimeSpan.FromMilliseconds(Val(bcxStartLoc))
					End If
					Dim bcxEndLoc = iniFile.ReadString("MARKERS", "Auto Out Point", "")
					If Val(bcxEndLoc) > 0 Then
						workingItem.Extro.Start = TimeSpan.FromMilliseconds(Val(bcxEndLoc))
					End If
					Dim bcxIntroLoc = iniFile.ReadString("MARKERS", "Intro", "")
					If Val(bcxIntroLoc) > 0 Then
						workingItem.Intro.End = TimeSpan.FromMilliseconds(Val(bcxIntroLoc))
					End If

					' Reading a bcx raises the metadata level to DefaultReadInfo even when every
					' field in it was empty.
					params.metadataLevel = MediaItem.ReadFromFileResultEnum.DefaultReadInfo
				Catch ex As Exception
					ReportErrorTopMost(String.Format(DatabaseResources.ReadingMetadataFromFile0Text, infoFilename), ex, True)
				End Try
			End If
			Dim csvFilename = Path.ChangeExtension(params.InformationFilename, ".csv")
			If GetFileLength(csvFilename) > 0 Then
				___BRDebug.Append($"Reading CSV File '{csvFilename}'", DebugMode.Database)
				alternateInfoFileswereRead.Value.Add(csvFilename)
				Try
					Using csvFile As New StreamReader(csvFilename)
						' Header names are lower-cased for matching, and a Nothing
						' MissingFieldFound means absent columns do not throw.
						Dim csvConfig As CsvConfiguration = New CsvConfiguration(CultureInfo.InvariantCulture) With {
						  .MissingFieldFound = Nothing,
						  .Delimiter = ",",
						  .PrepareHeaderForMatch = Function(header) header.Header.ToLower()
							}
						Using csv As New CsvReader(csvFile, csvConfig, False)

							' The first read and ReadHeader consume the header row. Each following
							' row is applied in turn, so for each field the last non-empty value
							' wins, and a row that fails to map is skipped by the inner Catch.
							Await csv.ReadAsync()
							csv.ReadHeader()

							Do While Await csv.ReadAsync()
								Try
									Dim csvMedia = csv.GetRecord(Of SimpleMediaCSV)()
									If csvMedia IsNot Nothing Then
										Dim foundVal As MediaItemTypes
										' The item type is parsed case-insensitively by enum name;
										' for example "song" gives Song, and unknown text leaves
										' the type unchanged.
										If Not String.IsNullOrWhiteSpace(csvMedia.ItemType) AndAlso [Enum].TryParse(csvMedia.ItemType, True, foundVal) Then
											importedItem.ItemType = foundVal
										End If
										If Not String.IsNullOrWhiteSpace(csvMedia.SongTitle) Then
											importedItem.ItemTitle = csvMedia.SongTitle
										End If
										If Not String.IsNullOrWhiteSpace(csvMedia.AlbumTitle) Then
											importedItem.AlbumTitle = csvMedia.AlbumTitle
										End If
										If csvMedia.DisplayAs > "" Then importedItem.DisplayAs = csvMedia.DisplayAs
										If csvMedia.DisplayBy > "" Then importedItem.DisplayBy = csvMedia.DisplayBy
										' If any artist column is filled, the whole artist list is
										' replaced by up to three artists from that row.
										If Not String.IsNullOrWhiteSpace(csvMedia.ArtistName) OrElse Not String.IsNullOrWhiteSpace(csvMedia.Artist2) OrElse Not String.IsNullOrWhiteSpace(csvMedia.Artist3) Then
											importedItem.Artists.Clear()
											If Not String.IsNullOrWhiteSpace(csvMedia.ArtistName) Then importedItem.AddArtist(0, csvMedia.ArtistName)
											If Not String.IsNullOrWhiteSpace(csvMedia.Artist2) Then importedItem.AddArtist(0, csvMedia.Artist2)
											If Not String.IsNullOrWhiteSpace(csvMedia.Artist3) Then importedItem.AddArtist(0, csvMedia.Artist3)
										End If
										If csvMedia.TrackReleaseYear > 0 Then importedItem.FirstReleaseYear = CShort(csvMedia.TrackReleaseYear)
										If Not String.IsNullOrWhiteSpace(csvMedia.WorkTitle) Then importedItem.Copyright.CopyrightTitle = csvMedia.WorkTitle
										If Not String.IsNullOrWhiteSpace(csvMedia.Composers) Then importedItem.Copyright.Composer = csvMedia.Composers
										If Not String.IsNullOrWhiteSpace(csvMedia.Publishers) Then importedItem.Copyright.Publisher = csvMedia.Publishers
										If Not String.IsNullOrWhiteSpace(csvMedia.Label) Then importedItem.Copyright.RecordLabel = csvMedia.Label
										If Not String.IsNullOrWhiteSpace(csvMedia.ISRC) Then importedItem.Copyright.ISRC = csvMedia.ISRC
										If Not String.IsNullOrWhiteSpace(csvMedia.PRSTunecode) Then importedItem.Copyright.PRS = csvMedia.PRSTunecode
										If Not String.IsNullOrWhiteSpace(csvMedia.License) Then importedItem.Copyright.License = csvMedia.License
										If Not String.IsNullOrWhiteSpace(csvMedia.RecordingNumber) Then importedItem.Copyright.RecordingNumber = csvMedia.RecordingNumber
										If Not String.IsNullOrWhiteSpace(csvMedia.ExtRef) Then importedItem.ExternalReference = csvMedia.ExtRef
										If Not String.IsNullOrWhiteSpace(csvMedia.MusicBrainzId) Then importedItem.MusicBrainzId = csvMedia.MusicBrainzId

										params.metadataLevel = MediaItem.ReadFromFileResultEnum.DefaultReadInfo
									End If
								Catch ex As Exception
								End Try
							Loop

						End Using
					End Using
				Catch ex As Exception
					ReportErrorTopMost(String.Format(DatabaseResources.ReadingMetadataFromFile0Text, csvFilename), ex, True)
				End Try
			End If
			'Legacy Myriad 4 XML

			infoFilename = Path.ChangeExtension(params.InformationFilename, ".xml")
			If GetFileLength(infoFilename) > 0 Then
				___BRDebug.Append($"Reading XML File '{infoFilename}'", DebugMode.Database)
				alternateInfoFileswereRead.Value.Add(infoFilename)
				Try
					' An XML sidecar can take one of three shapes: a consolidated mediaItem root,
					' an AudioMetadata SourceFile element, or a legacy TAKE/GENERIC layout. Only
					' the first one found is used.
					Dim xmlDoc = XDocument.Load(infoFilename)

					'CHECK IF IT's INTERNAL CONSOLIDATED METADATA
					Dim mainElement = xmlDoc.Elements(XName.Get("mediaItem", "")).FirstOrDefault
					If mainElement IsNot Nothing Then

						' SetXml is told whether playout is external. On success the level becomes
						' MediaItemReadInfo, which later blocks the lst read and the media-range
						' defaults.
						Dim isExternalMediaFile As Boolean = Me.MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeExternal
						If CBool(workingItem.SetXml(mainElement, isExternalMediaFile)) Then
							params.metadataLevel = MediaItem.ReadFromFileResultEnum.MediaItemReadInfo
							workingItem.AudioFormat = Nothing  'THIS WAS BEING NULLED IN NEW MEDIAITEM.READFROMFILE BUT WAS BEING OVERWRITTEN IN SETXML ABOVE i.e. WITH THE CONSOLIDATED .MEF FILE
						End If

						' Advert lines are taken from the XML only for Advert items. When
						' IgnoreSourceItemAdvertLines is set, the caller's forced lines are used
						' instead. This branch is only reached when a consolidated XML was found.
						If Not params.Settings.IgnoreSourceItemAdvertLines Then

							If workingItem.ItemType = MediaItemTypes.Advert Then
								Dim foundElements = mainElement.Elements(XName.Get("advertLines", ""))
								If foundElements IsNot Nothing AndAlso HasItems(foundElements) Then
									advertLines = New List(Of AdvertLine)
									For Each lineElement In foundElements.Elements.ToList()
										Dim newAdvertLine As New AdvertLine
										newAdvertLine.SetXml(lineElement)
										advertLines.Add(newAdvertLine)
									Next
								End If
							End If

						Else
							advertLines = params.Settings.ForceAdvertLines
						End If

						' Future moves follow the same pattern for schedulable item types. When
						' IgnoreSourceItemFutureMoves is set, the caller's forced moves are used
						' instead.
						If Not params.Settings.IgnoreSourceItemFutureMoves Then

							If workingItem.IsItemTypeSchedulable Then
								Dim foundElements = mainElement.Elements(XName.Get("futureMoves", ""))
								If foundElements IsNot Nothing AndAlso HasItems(foundElements) Then
									itemFutureMoves = New List(Of MediaItemFutureMove)
									For Each futureMoveElement In foundElements.Elements.ToList()
										Dim newFutureMove As New MediaItemFutureMove
										newFutureMove.SetXml(futureMoveElement)
										itemFutureMoves.Add(newFutureMove)
									Next
								End If
							End If

						Else
							itemFutureMoves = params.Settings.ForceFutureMoves
						End If

					Else
						'Legacy Myriad 4 metadata
						Dim xmlAudioMetadataSourceFileElement As XElement = xmlDoc.Descendants(XName.Get("AudioMetadata", "")).Elements(XName.Get("SourceFile", "")).FirstOrDefault
						If xmlAudioMetadataSourceFileElement IsNot Nothing Then
							' This shape is handled by PopulateFromIlmXml at the end of this
							' class.
							PopulateFromIlmXml(importedItem, xmlAudioMetadataSourceFileElement)
						Else
							'LEGACY MYRIAD 3 XML
							Dim xmlMetadataGenericElement = xmlDoc.Descendants(XName.Get("TAKE", "")).Elements(XName.Get("GENERIC", "")).FirstOrDefault
							If xmlMetadataGenericElement IsNot Nothing Then
								workingItem.ItemTitle = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_TITLE", workingItem.ItemTitle)
								Dim xmlMetadataPMAPElement = xmlDoc.Descendants(XName.Get("TAKE", "")).Elements(XName.Get("TAKE_PERSONS", "")).FirstOrDefault
								If xmlMetadataPMAPElement IsNot Nothing Then
									' Each PERSON with a Composer sub-function is appended to the
									' composer with a slash, so "A" then "B" gives "A/B".
									' Originator entries are skipped, and every other named person
									' is added as an artist.
									For Each xmlMetadataPerson As XElement In xmlMetadataPMAPElement.Elements(XName.Get("PERSON", ""))
										Dim personName = ReadSettingFromXml(xmlMetadataPerson, "PERSON_NAME", "")
										Dim subFunction = ReadSettingFromXml(xmlMetadataPerson, "PMAP_SUBFUNC", "")
										If subFunction.IndexOf("Composer", StringComparison.InvariantCulture) >= 0 Then
											If String.IsNullOrWhiteSpace(workingItem.Copyright.Composer) Then
												workingItem.Copyright.Composer = personName
											Else
												workingItem.Copyright.Composer &= "/" & personName
											End If
										ElseIf subFunction.IndexOf("Originator", StringComparison.InvariantCulture) < 0 Then
											If personName > "" Then
												workingItem.AddArtist(0, personName)
											End If
										End If
									Next
								Else
									'BY DEFAULT, THE ARTIST Is THE PERFORMER
									Dim artistName = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_PERFORMERS", "")
									If artistName > "" Then
										workingItem.AddArtist(0, artistName)
									End If
								End If
								With workingItem.Copyright
									.Composer = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_COMPOSERS", .Composer)
									.Performer = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_PERFORMERS", .Performer)
									.RecordLabel = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_LABEL", .RecordLabel)
									.Publisher = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_PUBLISHER", .Publisher)
									.CopyrightTitle = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_WORK_TITLE", .CopyrightTitle)
									.ISRC = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_ISRC", .ISRC)
									.RecordingNumber = ReadSettingFromXml(xmlMetadataGenericElement, "GENE_DISC_ID", .RecordingNumber)
								End With
								params.metadataLevel = MediaItem.ReadFromFileResultEnum.DefaultReadInfo
							End If
						End If
					End If
				Catch ex As Exception
					ReportErrorTopMost(String.Format(DatabaseResources.ReadingMetadataFromFile0Text, infoFilename), ex, silentMode)
				End Try
			End If

			'==========================LEGACY MYRIAD 4 TITLE FILE (.LST)==============================================
			If params.metadataLevel < MediaItem.ReadFromFileResultEnum.MediaItemReadInfo Then
				Dim titlesFilename As String = Path.ChangeExtension(params.InformationFilename, ".lst")
				'STOP IF FILE IS EMPTY OR WASN'T FOUND
				If GetFileLength(titlesFilename) >= 300 Then
					___BRDebug.Append($"reading legacy LST file '{titlesFilename}'", DebugMode.Database)
					alternateInfoFileswereRead.Value.Add(titlesFilename)
					Dim cart = MyriadAudioWall4.GetCartFromFile(titlesFilename)
					If cart.Classic.TotalFileLength >= 0.0F Then
						importedItem.Loops.Clear()
						MyriadAudioWall4.FillMediaFromCart(cart, importedItem, False)
						params.metadataLevel = MediaItem.ReadFromFileResultEnum.MediaItemReadInfo
					End If
				End If

			End If
			'======================================IPS V4, BRAT 5 CUE FILE=============================================
			infoFilename = Path.ChangeExtension(params.InformationFilename, ".cue")
			If GetFileLength(infoFilename) > 0 Then
				___BRDebug.Append($"Reading CUE File '{infoFilename}'", DebugMode.Database)
				alternateInfoFileswereRead.Value.Add(infoFilename)
				' A cue file replaces the now-playing items whenever its read returns a list. A
				' Nothing result leaves the existing items in place.
				Dim itemsResult As ObjectResult(Of List(Of MediaNowPlayingItem)) = Await CueFileReader.ReadItemsAsync(infoFilename)
				Dim items As List(Of MediaNowPlayingItem) = itemsResult?.Result
				If items IsNot Nothing Then
					workingItem.NowPlayingItems = items
					'ensure the last item always ends with the Extro start
					If workingItem.NowPlayingItems.Any Then
						workingItem.NowPlayingItems.Last.End = importedItem.Extro.Start
					End If
				End If

			End If
		End If

		' The extro counts as set to the length when it lies within 0.01 of either the total
		' length or the media end. This flag is passed on to the media location import.
		If IsTimeNear(importedItem.Extro.Start, importedItem.TotalLength, 0.01) Then
			'MIGHT HAVE BEEN READ AS A DEFAULT, EXTRO AT END OF MEDIA
			params.ExtroIsSetToLength = True
		ElseIf IsTimeNear(importedItem.Extro.Start, importedItem.MediaLength.End, 0.01) Then
			params.ExtroIsSetToLength = True
		End If

		' The title falls back only when neither a read title nor a forced title exists.
		' FallbackTitle is tried first, then the file name is split into title and artists in the
		' order the database settings give.
		If String.IsNullOrWhiteSpace(workingItem.ItemTitle) AndAlso String.IsNullOrWhiteSpace(params?.Settings?.ForceItemTitle) Then
			workingItem.ItemTitle = If(params.FallbackTitle, "")

			'GET THE TITLE FROM THE IMPORT FILENAME
			If String.IsNullOrWhiteSpace(workingItem.ItemTitle) Then
				workingItem.SetTitleAndArtistsFromFilename(params.InformationFilename, Me.MyriadDatabase.DatabaseSettings.Media.ImportSplitFilenameTitleFirst)
			End If
		End If

		'SET THE GENRE ATTRIBUTE AND ITEM TYPE FROM THE INGEST CATEGORY NAME
		If params.metadataLevel >= MediaItem.ReadFromFileResultEnum.IngestCategoryReadOnly AndAlso
		   (importedItem.IngestCategoryName > "") Then
			' Genre derivation is skipped when Settings is Nothing or ForceAttributes has items.
			' The numeric path runs only when no item type is forced or Song is forced. The Equals
			' check accepts "12" but rejects "012" or "+12", since ToInvariantString(12) is "12".
			Dim itemType = params?.Settings?.ForceItemType
			Dim itemTypeIncluded As Boolean = params?.Settings Is Nothing OrElse HasItems(params.Settings.ForceAttributes)
			If Not itemTypeIncluded Then
				If Not itemType.HasValue OrElse itemType.Value = MediaItemTypes.Song Then
					Dim attributeNumber As Integer
					If Integer.TryParse(importedItem.IngestCategoryName, attributeNumber) AndAlso attributeNumber > 0 AndAlso
					   workingItem.IngestCategoryName.Equals(ToInvariantString(attributeNumber)) Then
						importedItem.SetFirstAttribute(0, AttributesTypeEnum.Genre, attributeNumber)
						importedItem.ItemType = MediaItemTypes.Song
					End If
				End If
				' If no genre was set by number, the genre is looked up by its description. It is
				' applied, along with the attribute's item type, only when no type is forced or
				' the forced type matches.
				If importedItem.GetFirstAttribute(0, AttributesTypeEnum.Genre) = 0 Then
					'FIND THE GENRE BY ITS DESCRIPTION
					Dim foundAttribute = _MyriadDatabase.FindAttributeByDescription(workingItem.IngestCategoryName, 0, MediaItemTypes.Undefined, AttributesTypeEnum.Genre, True)
					If foundAttribute IsNot Nothing Then
						If Not itemType.HasValue OrElse itemType.Value = foundAttribute.ItemType Then
							importedItem.ItemType = foundAttribute.ItemType
							Dim genreAttribute As ItemAttribute = New ItemAttribute(0, AttributesTypeEnum.Genre, 1, foundAttribute.AttributeNumber)
							importedItem.SetAttribute(genreAttribute)
						End If
					End If
				End If
			End If

		End If

		' Items whose type is still Unknown after weak metadata take their type, sweeper flag and
		' colours from the media range that contains the id.
		If params.metadataLevel < MediaItem.ReadFromFileResultEnum.MediaItemReadInfo Then
			If importedItem.ItemType = MediaItemTypes.Unknown Then
				If currentMediaRange IsNot Nothing Then
					If workingItem.ItemType = MediaItemTypes.Unknown Then importedItem.ItemType = currentMediaRange.ItemType
					If currentMediaRange.IsSweeper Then importedItem.IsSweeper = currentMediaRange.IsSweeper
					If currentMediaRange.Settings.BackColor.HasValue Then importedItem.BackColor = currentMediaRange.Settings.BackColor.Value
					If currentMediaRange.Settings.TextColor.HasValue Then importedItem.TextColor = currentMediaRange.Settings.TextColor.Value
				End If
			End If
		End If

		' In UseFilesPlayDirect mode a source media file is also marked DirectFileDistributed.
		' When the original files are used in place, MediaLocation is cleared.
		If importedItem.ContentType = MediaContentTypesEnum.SourceMediaFile AndAlso Me.MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.UseFilesPlayDirect Then
			importedItem.ContentType = MediaContentTypesEnum.SourceMediaFile Or MediaContentTypesEnum.DirectFileDistributed
			If Me.MyriadDatabase.DatabaseSettings.Media.ExternalLinkedFilesLocation = ExternalLinkedFilesLocationEnum.UseOriginalFiles Then
				importedItem.MediaLocation = ""
			End If
		End If

		' The Force* overrides run after every file read so they win. They also run before the
		' uniqueness check below, so a forced external reference is checked too.
		ApplyImportParamsToMediaItem(importedItem, params, importFileName)

		'We may already have an external reference from the import params so don't overwrite it unless we have found a new one in a file.
		If workingItem.ExternalReference > "" AndAlso Me.MyriadDatabase.DatabaseSettings.Media.ExternalReferencesMustBeUnique Then
			' When external references must be unique and another id already holds this one, the
			' reference is dropped rather than failing the import.
			Dim existingIds As List(Of Integer) = Await ReadMediaIdsByExternalReferenceAsync(workingItem.ExternalReference, mediaId, silentMode)
			If existingIds?.Count > 0 Then
				'There is already a media item with this external reference
				workingItem.ExternalReference = Nothing
			End If

		End If

		' CheckTimings runs once every source of timing has been applied.
		workingItem.CheckTimings()
		workingItem = Nothing

		'IMPORT THE FILES POINTED TO BY THE MEDIAITEM STRUCTURE INTO THE MEDIAITEM'S LOCATION
		Dim mediaItemFile As String
		Dim currentMediaImage As MediaImage

		' When the import file already is the item's own file, the audio is left in place. Only an
		' existing uncropped image at the import location is adopted, with thumbnails created.
		' Related files, temp images and deletion of the original are all skipped.
		If importFileNameMatchesDBName Then
			mediaItemFile = GetMediaItemImageFilename(mediaId, DataLocations.LocationTypeEnum.Import, 0, MediaImage.ImageTypeEnum.UncroppedImage)
			If CheckFileExists(mediaItemFile) Then
				currentMediaImage = New MediaImage With {
					.Location = mediaItemFile,
					.SmallThumbnailLocation = GetMediaItemImageFilename(mediaId, DataLocations.LocationTypeEnum.Import, 0, MediaImage.ImageTypeEnum.Small),
					.MediumThumbnailLocation = GetMediaItemImageFilename(mediaId, DataLocations.LocationTypeEnum.Import, 0, MediaImage.ImageTypeEnum.Medium)
				}
				Me.CreateItemImageThumbnails(currentMediaImage)
				importedItem.ImageLocations.Add(currentMediaImage)

			End If
		Else
			'IMPORT THE AUDIO FILE INTO THE MEDIA LOCATION
			If Not params.IsHeaderOnlyImport AndAlso Not Me.MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeExternal Then
				' The copy receives the reservation state, the media range and both timing flags.
				' Its failure result is returned to the caller unchanged.
				Dim importMediaFileResultRes As ImportMediaFileResult = Await ImportMediaFileIntoMediaLocationAsync(mediaId, importedItem, importFileName, params, successfullyReserved, currentMediaRange, normaliseMediaTiming, params.ExtroIsSetToLength, silentMode)
				If Not importMediaFileResultRes.Success Then
					___BRDebug.ExitMethod2(DebugMode.Database, "importMediaFileIntoLocation failed")
					Return importMediaFileResultRes

				End If

			Else
				' With no copy step to set the extro, it is set here. For media running 0 to 180
				' s, an offset of -5 s gives 175 s and +10 s is clamped to 180 s. A forced extro
				' of 200 s likewise becomes 180 s.
				If params.Settings?.ForceExtroOffsetFromMediaEnd IsNot Nothing Then
					With importedItem
						.Extro.SetStartAndEnd(ToRange((.MediaLength.End + params.Settings.ForceExtroOffsetFromMediaEnd.Value), .MediaLength.Start, .MediaLength.End), .MediaLength.End)
					End With
				Else
					If params.Settings?.ForceExtro IsNot Nothing Then
						With importedItem
							.Extro.SetStartAndEnd(ToRange(params.Settings.ForceExtro.Value, .MediaLength.Start, .MediaLength.End), .MediaLength.End)
						End With

					End If
				End If
				' No scan or copy ran in this case, so both progress items are marked complete.
				If params?.ScanFileProgress IsNot Nothing Then
					params.ScanFileProgress.Success = ProgressItem.SuccessEnum.OK
					params.ScanFileProgress.Progress = 100
				End If
				If params?.ImportFileProgress IsNot Nothing Then
					params.ImportFileProgress.Success = ProgressItem.SuccessEnum.OK
					params.ImportFileProgress.Progress = 100
				End If
			End If

			'READ THE TEMPORARY IMAGES AND RELATED FILES
			With importedItem

				If params.PostImportActionsProgress IsNot Nothing Then
					params.PostImportActionsProgress.Success = ProgressItem.SuccessEnum.Unknown
					params.PostImportActionsProgress.Caption = DatabaseResources.ReadingAssociatedFilesText
					params.PostImportActionsProgress.Progress = 0
				End If
				' ImageLocations is rebuilt from the temp images and related files, numbered Count
				' + 1, giving 1, 2, 3 in turn. Each temp image is deleted after its import
				' attempt, whether or not it was imported.
				.ImageLocations.Clear()
				If .TemporaryImageFiles.Count > 0 Then
					For Each tempFile In .TemporaryImageFiles
						currentMediaImage = ImportImageForMediaItemInternal(mediaId, tempFile, .ImageLocations.Count + 1, False, silentMode)
						If currentMediaImage IsNot Nothing Then
							.ImageLocations.Add(currentMediaImage)
						End If
						Try
							If DbCoreShared.UseDFSCompatibility Then
								DFSDelete(tempFile)
							Else
								File.Delete(tempFile)
							End If
						Catch ex As Exception
						End Try
					Next
				End If

				' Both flags are computed before the related-file loop. A .txt or .dab file
				' therefore adds a note only when no note of that type came from the earlier
				' metadata.
				Dim hasTextNote As Boolean = .Notes.Where(Function(f) f.NoteType = NoteType.NotesTypeEnum.Text).Count > 0
				Dim hasDabNote As Boolean = .Notes.Where(Function(f) f.NoteType = NoteType.NotesTypeEnum.DabText).Count > 0

				Try
					If haveSourceMediaFile Then
						' Related files are those in the same folder whose names start with the
						' import file's base name. For Song.wav this matches Song.txt, Song.jpg
						' and also "Song (radio).txt", because the pattern is base*.*.
						Dim alternateFiles = FileIO.FileSystem.GetFiles(Path.GetDirectoryName(importFileName), FileIO.SearchOption.SearchTopLevelOnly, Path.GetFileNameWithoutExtension(importFileName) & "*.*")
						___BRDebug.Append($"Number related files= {alternateFiles.Count}", DebugMode.Database)
						For loopIdx = 1 To alternateFiles.Count
							Dim relatedMediaFile As String = alternateFiles(loopIdx - 1)
							' Audio siblings are ignored, and .lst was handled earlier. Only
							' images with the database's default image extension are imported, and
							' .inf files fill the item through FillMediaFromInfFile.
							Select Case Path.GetExtension(relatedMediaFile).ToLower
								Case ".lst"
									'done earlier
								Case ".inf"
									MyriadAudioWall4.FillMediaFromInfFile(relatedMediaFile, importedItem)
								Case ".txt"
									'ONLY READ THE TEXT FILE IF THERE IS NO TEXT NOTE YET
									If Not hasTextNote Then
										Try
											Dim txt = File.ReadAllText(relatedMediaFile).Trim
											If Not String.IsNullOrWhiteSpace(txt) Then .Notes.Add(New MediaNote(txt, NoteType.NotesTypeEnum.Text))
										Catch ex As Exception

										End Try
									End If
								Case ".dab"
									If Not hasDabNote Then
										Try
											Dim txt = File.ReadAllText(relatedMediaFile).Trim
											If Not String.IsNullOrWhiteSpace(txt) Then .Notes.Add(New MediaNote(txt, NoteType.NotesTypeEnum.DabText))
										Catch ex As Exception

										End Try
									End If
								Case ".wav", ".ogg", ".mp3", ".mp2", ".opus", ".flac", ".snd"
									'NO NEED TO IMPORT AUDIO FILES, THE IMPORT FILE IS ALREADY WRITTEN
								Case "." & _MyriadDatabase.DatabaseSettings.Media.DefaultImageFileExtension.ToLower
									currentMediaImage = ImportImageForMediaItemInternal(mediaId, relatedMediaFile, .ImageLocations.Count + 1, False, silentMode)
									If currentMediaImage IsNot Nothing Then
										.ImageLocations.Add(currentMediaImage)
									End If
							End Select

							If params.PostImportActionsProgress IsNot Nothing Then
								' This loop fills the first half of the bar; for example, file 3
								' of 6 gives 25. The final 100 is set after the loop.
								params.PostImportActionsProgress.Progress = (loopIdx / alternateFiles.Count) * 50
							End If
						Next
					End If

				Catch ex As Exception
					ReportError(DatabaseResources.CheckingForFilesRelatedToThisMediaFileAlthoughMediaFileImportingCorrectlyApartFromThisText, ex, silentMode)
				End Try

			End With


			If params.PostImportActionsProgress IsNot Nothing Then
				params.PostImportActionsProgress.Progress = 100
				params.PostImportActionsProgress.Success = ProgressItem.SuccessEnum.OK
			End If

			'DELETE ORIGINAL(e.g. AFTER AN ILMIMPORT) IF FLAGGED TO DO SO
			Dim deleteMediaFileFn = Sub(fileName) DFSDelete(fileName)

			Dim deleteMediaFileFnNonDFS = Sub(fileName) File.Delete(fileName)

			' The delete helper is chosen once: DFSDelete when DFS compatibility is on, otherwise
			' File.Delete.
			Dim usedDeleteMediaFileFn = If(DbCoreShared.UseDFSCompatibility, deleteMediaFileFn, deleteMediaFileFnNonDFS)

			' DeleteOriginal is set by the ILM and pool downloads or by the caller. It removes the
			' source audio, every sidecar that was read, and a .cue beside the audio. Only a
			' failure to delete the source audio is reported.
			If (params.Flags And ImportMediaFileParams.ImportFlags.DeleteOriginal) <> ImportMediaFileParams.ImportFlags.None Then
				___BRDebug.Append("deleting existing file", DebugMode.Database)
				If File.Exists(importFileName) Then
					Try
						usedDeleteMediaFileFn.Invoke(importFileName)
					Catch ex As Exception
						ReportErrorTopMost(String.Format(DatabaseResources.DeletingOriginalFile0Text, importFileName), ex, silentMode)
					End Try
				End If

				'DELETE ALL OTHER FILES ADJACENT TO THE INFORMATION FILE (eg xxx.inf and xxx.wav)
				If alternateInfoFileswereRead.IsValueCreated Then


					For Each infoFile In alternateInfoFileswereRead.Value
						If File.Exists(infoFile) Then
							Try
								usedDeleteMediaFileFn.Invoke(infoFile)
							Catch ex As Exception

							End Try
						End If
					Next
				End If
				' ChangeExtension adds the dot, so Song.wav becomes Song.cue.
				Dim cueFile As String = Path.ChangeExtension(importFileName, "cue")
				If File.Exists(cueFile) Then
					Try
						usedDeleteMediaFileFn.Invoke(cueFile)
					Catch ex As Exception

					End Try
				End If
			End If
		End If

		Dim importParams As ImportMediaFileParams = params
		' MediaId is stamped on the item only now, after all the reads that could have replaced
		' its fields.
		importedItem.MediaId = mediaId

		'SORT OUT RELATED ITEMS( eg. JOINED ADVERT MEDIA ITEMS, CURRENTLY ONLY CREATED FROM LEGACY V3 LIBRARY RATS)
		If importedItem.RelatedMediaItems IsNot Nothing AndAlso importedItem.RelatedMediaItems.Count > 0 Then
			For Each relatedMediaItem In importedItem.RelatedMediaItems
				' Related items with no id but an external reference are resolved by lookup. Any
				' still at zero are removed after the validation delegate runs, so the delegate
				' also sees the unresolved ones.
				If relatedMediaItem.MediaId = 0 AndAlso relatedMediaItem.ExternalReference > "" Then
					Dim relatedId As Integer = Await FindMediaIdByExternalReferenceAsync(relatedMediaItem.ExternalReference, silentMode)
					If relatedId > 0 Then
						relatedMediaItem.MediaId = relatedId
					End If
				End If
			Next
		End If

		Try
			' The caller's delegate can inspect or adjust the item just before the write. Any
			' exception it throws is ignored.
			importParams.MediaWriteValidationDelegate?.Invoke(importedItem)
		Catch ex As Exception
		End Try


		If importedItem.RelatedMediaItems IsNot Nothing AndAlso importedItem.RelatedMediaItems.Count > 0 Then
			Try
				' Removal iterates over a copy of the list, so the underlying collection can be
				' changed safely inside the loop.
				For Each relatedMediaItem In importedItem.RelatedMediaItems.ToList()
					If relatedMediaItem IsNot Nothing Then
						If relatedMediaItem.MediaId = 0 Then
							importedItem.RelatedMediaItems.Remove(relatedMediaItem)
						End If
					End If
				Next
			Catch ex As Exception

			End Try
		End If

		'IF A MEDIA ITEM WITH THIS GUID ALREADY EXISTS, MAKE A NEW GUID TO PREVENT A UNIQUE KEY VIOLATION IN THE SQL DATABASE OR RECORD REFERENCE CLASH AUDIO DATABASE
		Dim existingMediaId = Await FindMediaIdByGuidAsync(importedItem.Guid)
		' Reusing a GUID that another item already holds would clash on write, so a fresh one is
		' generated in that case.
		If existingMediaId IsNot Nothing AndAlso existingMediaId.Result > 0 Then
			importedItem.Guid = Guid.NewGuid
		End If

		Dim FlagsWrite As WriteMediaItemFlags
		' Metadata is written back into the media file only for full imports that did not set
		' InhibitWriteToMediaFile. A reserved id is written as if the destination were empty.
		If Not importParams.IsHeaderOnlyImport And Not importParams.InhibitWriteToMediaFile Then FlagsWrite = FlagsWrite Or WriteMediaItemFlags.WriteMetadataToFile
		If silentMode Then FlagsWrite = FlagsWrite Or WriteMediaItemFlags.SilentMode
		If importParams.PreserveLastModifiedDate Then FlagsWrite = FlagsWrite Or WriteMediaItemFlags.InhibitAutoUpdateLastModified
		If successfullyReserved Then FlagsWrite = FlagsWrite Or WriteMediaItemFlags.TreatDestMediaItemAsEmpty
		' If the write fails, the reservation made earlier is released so the id does not stay in
		' the importing state.
		If WriteItem(importedItem, MediaItemAdditionalInfoEnum.All, FlagsWrite) = False Then
			If successfullyReserved Then
				Await ReleaseReservedItemAsync(mediaId, silentMode)
				successfullyReserved = False
			End If
			If importParams.WriteHistory Then LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, importParams.InformationFilename, DatabaseResources.CouldntWriteMediaItemToDatabaseText, 0)
			___BRDebug.ExitMethod2(DebugMode.Database, "failed to write item to database")
			Return New ImportMediaFileResult(False, String.Format(DatabaseResources.FailedToWriteItemToDatabase0Text, importedItem.ToString))
		End If

		' Advert lines are kept only for stations that exist and whose settings schedule adverts.
		' Each kept line is given reference zero and the new media id, so it is written as a new
		' record.
		If importedItem.ItemType = MediaItemTypes.Advert AndAlso advertLines IsNot Nothing AndAlso advertLines.Any Then
			For Each line In advertLines.ToList()
				If Not _MyriadDatabase.Stations.ContainsKey(line.StationId) Then
					advertLines.Remove(line)
				Else
					Dim advertStationSettings = _MyriadDatabase.GetStationSettings(_MyriadDatabase.GetStationAttributesId(line.StationId), silentMode)
					If advertStationSettings Is Nothing OrElse Not advertStationSettings.Scheduling.ScheduleAdverts Then
						advertLines.Remove(line)
					Else
						'REFERENCE SHOULD BE ZERO WITH WRITING ADVERT LINES TO SPEED UP THE PROCESS WHEN THERE ARE ALREADY ADVERT LINES - true identifier is the media id
						line.Reference = 0
						line.MediaId = mediaId
					End If
				End If
			Next

			If advertLines.Count > 0 Then
				Await _MyriadDatabase.AdvertsStorage.WriteAdvertLinesAsync(importedItem, advertLines, silentMode)
			End If
		End If

		If importedItem.IsItemTypeSchedulable AndAlso itemFutureMoves IsNot Nothing AndAlso itemFutureMoves.Any Then
			For Each futureMove In itemFutureMoves.ToList()
				If Not _MyriadDatabase.Stations.ContainsKey(futureMove.StationId) Then
					itemFutureMoves.Remove(futureMove)
				Else
					' Future moves need the SchedulePlus feature on their station. Kept moves get
					' reference zero and are written one at a time.
					Dim hasSchedulePlus =
						Await _MyriadDatabase.IsStationFeatureEnabledAsync(futureMove.StationId, EnablerCodeFeaturesFlags.SchedulePlus)
					If Not hasSchedulePlus Then
						itemFutureMoves.Remove(futureMove)
					Else
						'SAME STATIONS FUTURE MOVES MAY ALREADY BE WRITTEN so set reference to 0 for a new record to aid DB speed
						futureMove.Reference = 0
						futureMove.MediaId = mediaId
					End If
				End If
			Next
			If itemFutureMoves.Count > 0 Then
				Dim preserveDateAdded As Boolean = Not params.PreserveLastModifiedDate
				For Each futureMove In itemFutureMoves
					Await _MyriadDatabase.Media.WriteMediaItemFutureMoveAsync(futureMove, preserveDateAdded)
				Next
			End If
		End If

		'PEAK FILE
		If Not String.IsNullOrWhiteSpace(importedItem.MediaLocation) AndAlso Not importParams.IsHeaderOnlyImport AndAlso Not AzureStorage.IsConnected AndAlso
				   _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled AndAlso _MyriadDatabase.DatabaseSettings.Media.PeakFilesCreateOnImport Then
			'show the waveform caption on the progress
			If params.CreatePeakFileProgress IsNot Nothing Then
				' Peak files need a media location, a full import, AzureStorage not connected, and
				' both peak settings enabled. Success means CreatePeakFile returned something
				' other than Nothing.
				params.CreatePeakFileProgress.Caption = String.Format(DatabaseResources.CreatingWaveform0Text, importedItem.ItemTitle)
			End If
			Dim peakFileOK As Boolean = Me.CreatePeakFile(importedItem, params.CreatePeakFileProgress, False, silentMode) IsNot Nothing
			If params.CreatePeakFileProgress IsNot Nothing Then
				params.CreatePeakFileProgress.Success = If(peakFileOK, ProgressItem.SuccessEnum.OK, ProgressItem.SuccessEnum.Failed)
			End If
		End If

		If Not importParams.IsHeaderOnlyImport AndAlso importParams.Settings.ForceGenerateRemotePreviews Then
			' Previews are generated for a range that starts and ends at this media id, always in
			' silent mode.
			Dim bulkCreator As Media.Previews.BulkPreviewCreator = New Media.Previews.BulkPreviewCreator() With {
				.CurrentProgress = importParams.GenerateRemotePreviewsProgress
			}
			Dim result As ObjectResult(Of Media.Previews.BulkPreviewCreator.CreatePreviewFilesResult) = Await bulkCreator.CreatePreviewFilesAsync(Me._MyriadDatabase, New Media.Previews.BulkPreviewCreator.CreatePreviewFilesParams With {
				.StartId = mediaId,
				.EndId = mediaId,
				.SilentMode = True
			})
		End If

		' Unless the caller asked for SetFileAttrTemporary, the temporary attribute is cleared
		' from every import-location file of this id.
		If (importParams.Flags And ImportMediaFileParams.ImportFlags.SetFileAttrTemporary) = ImportMediaFileParams.ImportFlags.None Then
			___BRDebug.Append("Clearing Temp Attributes", DebugMode.Database)
			___BRDebug.Append($"Clearing T Attribute from the file '{importedItem.MediaLocation}'", DebugMode.Database)
			Dim files As List(Of String) = GetMediaItemFiles(mediaId, DataLocations.LocationTypeEnum.Import, True)
			For i = 1 To files.Count
				ClearTemporaryFileAttribute(files(i - 1))
			Next i
		End If

		If importParams.WriteHistory Then
			' The history text combines the item's simple title with the information file name,
			' followed by the source location notes and format when they are known.
			Dim strBuild As New StringBuilder(String.Format(DatabaseResources.ValueImportedFromColon1Text, importedItem.SimpleTitle(True), importParams.InformationFilename))
			strBuild.Append(DatabaseResources.CommaOriginalDurationColonText)
			If (params.SourceFileLocation IsNot Nothing) Then
				strBuild.Append(String.Format(DatabaseResources.CommaOriginalLocationColonText, params.SourceFileNotes))
			End If
			If sourceAudioFormat IsNot Nothing Then
				strBuild.Append(String.Format(DatabaseResources.CommaOriginalAudioFormatColonText, sourceAudioFormat.Description))
			End If

			LogActionToHistory(SecurityLogging.MediaWallEventIdsEnum.ImportedMediaFile, mediaId, "", strBuild.ToString, Directory6.DirectoryEventStatusEnum.Done)
		End If

		If Not importParams.Flags.HasFlag(ImportMediaFileParams.ImportFlags.PreventCallbacks) Then
			' The final event wraps the preview args and carries the written item in ParamObject.
			RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(previewAction) With {.ParamObject = importedItem})
		End If

		If DbCoreMethods.IsOnlineMediaSourcePattern(importedItem.SourceReference) Then
			' The metric records the total length in seconds; for example 3:05 gives 185. A pool
			' or ILM source reference picks the event name.
			Dim properties As New Dictionary(Of String, Double) From {
				{"totalDuration", importedItem.TotalLength.TotalSeconds}
			}
			If DbCoreMethods.IsPoolPattern(importedItem.SourceReference) Then
				Me.MyriadDatabase.MetricsWatcher.TrackEvent("ImportMediaFileFromPool", Nothing, properties)
			ElseIf DbCoreMethods.IsIlmPattern(importedItem.SourceReference) Then
				Me.MyriadDatabase.MetricsWatcher.TrackEvent("ImportMediaFileFromIlm", Nothing, properties)
			End If
		End If

		importParams = Nothing
		___BRDebug.ExitMethod2(DebugMode.Database, "Success")
		Return New ImportMediaFileResult(True, "", importedItem)
	End Function

	' The path without its extension, e.g. C:\Audio\00123.wav gives C:\Audio\00123.
	Private Shared Function RemoveFilenameExtension(filename As String) As String
		' A null or empty name is returned unchanged. GetDirectoryName returns Nothing for a root
		' such as "C:\", and a bare "song.wav" has an empty directory, giving "song".
		If String.IsNullOrEmpty(filename) Then Return filename
		Return IO.Path.Combine(If(IO.Path.GetDirectoryName(filename), ""), IO.Path.GetFileNameWithoutExtension(filename))
	End Function

	Private Sub DownloadProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
		' Progress is forwarded only when UserState is a ProgressClass; any other state is
		' ignored.
		TryCast(e.UserState, ProgressClass)?.AddFileProgress(sender, e)
	End Sub

	''' <summary>
	''' The Force* settings of the import params override what was read from the file.
	''' </summary>
	Friend Sub ApplyImportParamsToMediaItem(item As MediaItem, params As ImportMediaFileParams, importFileName As String)
		Dim s = params?.Settings
		' With no item or no settings there is nothing to apply.
		If item Is Nothing OrElse s Is Nothing Then Return
		' A non-empty ForceArtistNames replaces the whole artist list. Otherwise
		' ForceFirstArtistName replaces the first artist, or adds one when the list is empty.
		If s.ForceArtistNames IsNot Nothing AndAlso s.ForceArtistNames.Count > 0 Then
			item.Artists = New Collections.ObjectModel.ObservableCollection(Of ArtistInfo)(s.ForceArtistNames.Select(Function(n) New ArtistInfo With {.ArtistName = n}))
		ElseIf s.ForceFirstArtistName > "" Then
			If item.Artists Is Nothing Then item.Artists = New Collections.ObjectModel.ObservableCollection(Of ArtistInfo)
			If item.Artists.Count > 0 Then item.Artists(0) = New ArtistInfo With {.ArtistName = s.ForceFirstArtistName} Else item.Artists.Add(New ArtistInfo With {.ArtistName = s.ForceFirstArtistName})
		End If
		If s.ForceItemTitle > "" Then item.ItemTitle = s.ForceItemTitle
		If s.ForceItemDescription > "" Then item.ItemDescription = s.ForceItemDescription
		If s.ForceAlbumTitle > "" Then item.AlbumTitle = s.ForceAlbumTitle
		If s.ForceIsSweeper.HasValue Then item.IsSweeper = s.ForceIsSweeper.Value
		If s.ForceEnding.HasValue Then item.Ending = s.ForceEnding.Value
		If s.ForceItemType.HasValue Then item.ItemType = s.ForceItemType.Value
		' The media length is applied before the extro offset, so the offset works from the new
		' end: an end of 200 s with an offset of 10 s puts the extro at 190 s. The offset comes
		' after ForceExtro, so it wins when both are set.
		If s.ForceMediaLength IsNot Nothing Then item.MediaLength = s.ForceMediaLength
		If s.ForceIntroStart.HasValue Then item.Intro.Start = s.ForceIntroStart.Value
		If s.ForceIntroEnd.HasValue Then item.Intro.End = s.ForceIntroEnd.Value
		If s.ForceHookStart.HasValue Then item.Hook.Start = s.ForceHookStart.Value
		If s.ForceHookEnd.HasValue Then item.Hook.End = s.ForceHookEnd.Value
		If s.ForceExtro.HasValue Then item.Extro.Start = s.ForceExtro.Value
		If s.ForceExtroOffsetFromMediaEnd.HasValue Then item.Extro.Start = item.MediaLength.End - s.ForceExtroOffsetFromMediaEnd.Value
		If s.ForceCreatedDateUtc.HasValue Then item.CreatedDateTime = s.ForceCreatedDateUtc.Value
		If s.ForceStartDateUtc.HasValue Then item.StartDateTime = s.ForceStartDateUtc.Value
		If s.ForceEndDateUtc.HasValue Then item.EndDateTime = s.ForceEndDateUtc.Value
		If s.ForceDeleteDateUtc.HasValue Then item.DeleteDateTime = s.ForceDeleteDateUtc.Value
		' Each forced attribute goes through SetAttribute, one by one.
		If s.ForceAttributes IsNot Nothing Then
			For Each attr In s.ForceAttributes
				item.SetAttribute(attr)
			Next
		End If
		If s.ForceTimeStretchOption.HasValue Then item.TimeStretchOption = s.ForceTimeStretchOption.Value
		If s.ForceFirstReleaseYear > 0 Then item.FirstReleaseYear = CShort(s.ForceFirstReleaseYear)
		If s.ForceExternalReference > "" Then item.ExternalReference = s.ForceExternalReference
		If s.ForceSourceReference > "" Then item.SourceReference = s.ForceSourceReference
		If s.ForceMusicBrainzId > "" Then item.MusicBrainzId = s.ForceMusicBrainzId
		If s.ForceNotes IsNot Nothing AndAlso s.ForceNotes.Count > 0 Then item.Notes = New Collections.ObjectModel.ObservableCollection(Of MediaNote)(s.ForceNotes)
		If s.ForceOutCue > "" Then item.OutCue = s.ForceOutCue
		' OriginalMediaLocation is always set, using the forced value or else importFileName. For
		' ILM and pool imports that is the temp download path.
		item.OriginalMediaLocation = If(s.ForceOriginalMediaLocation > "", s.ForceOriginalMediaLocation, importFileName)
		If s.ForceBackColor.HasValue Then item.BackColor = s.ForceBackColor.Value
		If s.ForceTextColor.HasValue Then item.TextColor = s.ForceTextColor.Value
		If s.ForceItemScheduling IsNot Nothing Then item.ItemScheduling = s.ForceItemScheduling
		' Scheduling inhibition is applied to every scheduling entry, including any just set by
		' ForceItemScheduling.
		If s.ForceSchedulingInhibited.HasValue AndAlso item.ItemScheduling IsNot Nothing Then
			For Each itemScheduling In item.ItemScheduling.Values
				itemScheduling.SchedulingInhibited = s.ForceSchedulingInhibited.Value
			Next
		End If
		If item.Copyright Is Nothing Then item.Copyright = New MediaCopyright
		With item.Copyright
			If s.ForceISRC > "" Then .ISRC = s.ForceISRC
			If s.ForceComposer > "" Then .Composer = s.ForceComposer
			If s.ForcePerformer > "" Then .Performer = s.ForcePerformer
			If s.ForceLicense > "" Then .License = s.ForceLicense
			If s.ForceLyricist > "" Then .Lyricist = s.ForceLyricist
			If s.ForcePromoter > "" Then .Promoter = s.ForcePromoter
			If s.ForceAddress > "" Then .Address = s.ForceAddress
			If s.ForcePRS > "" Then .PRS = s.ForcePRS
			If s.ForcePublisher > "" Then .Publisher = s.ForcePublisher
			If s.ForceRecordLabel > "" Then .RecordLabel = s.ForceRecordLabel
			If s.ForceRecordingNumber > "" Then .RecordingNumber = s.ForceRecordingNumber
			If s.ForceCopyrightTitle > "" Then .CopyrightTitle = s.ForceCopyrightTitle
			If s.ForceCopyrightCustom1 > "" Then .Custom1 = s.ForceCopyrightCustom1
			If s.ForceCopyrightCustom2 > "" Then .Custom2 = s.ForceCopyrightCustom2
			If s.ForceCopyrightCustom3 > "" Then .Custom3 = s.ForceCopyrightCustom3
			If s.ForceCopyrightCustom4 > "" Then .Custom4 = s.ForceCopyrightCustom4
		End With
	End Sub

	''' <summary>
	''' Reads the track metadata that comes with a music library download (the SourceFile element of
	''' its AudioMetadata file, with the fields the library's track information carries) into the item.
	''' Fields that are missing or empty leave the item as it is.
	''' </summary>
	Private Shared Sub PopulateFromIlmXml(item As MediaItem, sourceFileElement As XElement)
		item.ItemTitle = ReadSettingFromXml(sourceFileElement, "SongTitle", item.ItemTitle)
		' The artist is added only when the element holds a non-empty name.
		Dim artistName = ReadSettingFromXml(sourceFileElement, "ArtistName", "")
		If artistName > "" Then item.AddArtist(0, artistName)
		item.AlbumTitle = ReadSettingFromXml(sourceFileElement, "AlbumTitle", item.AlbumTitle)
		' A missing or non-positive year leaves FirstReleaseYear unchanged.
		Dim releaseYear = ReadSettingFromXml(Of Integer)(sourceFileElement, "ReleaseYear", 0)
		If releaseYear > 0 Then item.FirstReleaseYear = CShort(releaseYear)
		item.IngestCategoryName = ReadSettingFromXml(sourceFileElement, "GenreName", item.IngestCategoryName)
		If item.Copyright Is Nothing Then item.Copyright = New MediaCopyright
		item.Copyright.ISRC = ReadSettingFromXml(sourceFileElement, "TrackISRC", item.Copyright.ISRC)
	End Sub

End Class
