' Creates preview audio files (intro, optional main, and extro) in bulk for a range of media IDs,
' reporting progress through two bindable progress items and a stop flag. CreatePreviewFilesAsync
' reads the range in batches of up to 500 IDs, works out each preview's time span from the item's
' intro and extro markers, skips previews newer than the source, and passes the rest to a
' PreviewAudioFileCreator whose progress events update CurrentProgress. Setting StopRequested from
' another caller ends the run at the next check.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6

Namespace Media.Previews
Public Class BulkPreviewCreator
	Implements ComponentModel.INotifyPropertyChanged

	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
	End Sub

	Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Reset to False at the start of each run. It is checked before each batch, each item and each
	''' destination file.
	''' </summary>
	Private _StopRequested As Boolean

	Public Property StopRequested As Boolean
		Get
			Return _StopRequested
		End Get
		Set(ByVal Value As Boolean)
			' Only a real change updates the caption and raises the event. Setting True changes
			' the current caption to the stopping text right away, before the loop notices the
			' flag.
			If Not _StopRequested.Equals(Value) Then
				_StopRequested = Value
				If _StopRequested AndAlso CurrentProgress IsNot Nothing Then
					CurrentProgress.Caption = Localisation.My.Resources.GeneralResources.StoppingEllipsisText
				End If
				NotifyPropertyChanged("StopRequested")
			End If
		End Set
	End Property

	''' <summary>
	''' Per-file progress. The caller may leave it as Nothing, and every use is guarded.
	''' </summary>
	Private _CurrentProgress As ProgressItem

	Public Property CurrentProgress As ProgressItem
		Get
			Return _CurrentProgress
		End Get
		Set(ByVal Value As ProgressItem)
			If _CurrentProgress Is Nothing OrElse Not _CurrentProgress.Equals(Value) Then
				_CurrentProgress = Value
				NotifyPropertyChanged("CurrentProgress")
			End If
		End Set
	End Property

	''' <summary>
	''' Whole-run progress, counted in three steps per ID in the range.
	''' </summary>
	Private _OverallProgress As ProgressItem

	Public Property OverallProgress As ProgressItem
		Get
			Return _OverallProgress
		End Get
		Set(ByVal Value As ProgressItem)
			If _OverallProgress Is Nothing OrElse Not _OverallProgress.Equals(Value) Then
				_OverallProgress = Value
				NotifyPropertyChanged("OverallProgress")
			End If
		End Set
	End Property

	''' <summary>
	''' Hooked to the creator's ProgressChanged event. It copies the per-file percentage into
	''' CurrentProgress.
	''' </summary>
	Private Sub FileProgressChanged(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
		If CurrentProgress IsNot Nothing Then
			CurrentProgress.Progress = e.ProgressPercentage
		End If
	End Sub

	''' <summary>
	''' StartId and EndId form an inclusive range. WC is optional. SilentMode is passed to the item
	''' read and suppresses the disk-full prompt.
	''' </summary>
	Public Class CreatePreviewFilesParams
		Public StartId As Integer
		Public EndId As Integer
		Public WC As WaitCursor
		Public SilentMode As Boolean

	End Class

	''' <summary>
	''' Returns the counts reached so far even when an error stops the run early. Unexpected errors
	''' are reported, not rethrown.
	''' </summary>
	Public Async Function CreatePreviewFilesAsync(database As MyriadDatabase, params As CreatePreviewFilesParams) As Task(Of ObjectResult(Of CreatePreviewFilesResult))
		Const zthismethod As String = "CreatePreviewFilesAsync"
		___BRDebug.EnterMethod2(DebugMode.Error, "", zthismethod, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\Previews\BulkPreviewCreator.vb", 89)

		Dim zParams = params

		Dim zFilesAlreadyUpToDate As Integer = 0
		Dim zFilesCreated As Integer = 0

		StopRequested = False

		If OverallProgress IsNot Nothing Then OverallProgress.Caption = Localisation.My.Resources.GeneralResources.ReadingAvailableItemsEllipsisText

		Try
			Dim zCreator As New PreviewAudioFileCreator

			AddHandler zCreator.ProgressChanged, AddressOf FileProgressChanged

			' The bit rate is read once from the audio-file transfer format and applied to every
			' preview.
			Dim zBitRate As AudioFormat.BitRateEnum = database.DatabaseSettings.Media.GetAudioFormat(MyriadCore6.MediaTransferFormatEnum.AudioFile).BitRate

			Dim zStart As Integer = params.StartId
			Dim zEnd As Integer = params.EndId

			' Allows three previews per ID. For example, StartId 1 and EndId 1200 gives 3600
			' steps.
			Dim zTotalIdCount = (zEnd - zStart + 1) * 3

			Dim zCount As Integer = 0

			Do While zStart <= zEnd
				' Takes up to 500 IDs per batch. With 1 to 1200 the batches are 1-500, 501-1000
				' and 1001-1200.
				Dim zIdList = Enumerable.Range(zStart, Math.Min(500, zEnd - zStart + 1)).ToList
				If _StopRequested Then Exit Do

				Dim zItems As MyriadMediaEngineCore6.MediaItems = Await database.Media.ReadItemsRangeAsync(zIdList(0), zIdList(zIdList.Count - 1), 0, 0, False, MyriadCore6.MediaItemAdditionalInfoEnum.None, MyriadCore6.MediaItemExtraInfoEnum.None, zParams.SilentMode)
				' A batch with no items counts as fully done. For example, 500 empty IDs add 1500
				' steps, which is about 41.7% of 3600.
				If zItems Is Nothing OrElse zItems.Count = 0 Then
					zStart += zIdList.Count
					zCount += zIdList.Count * 3
					If OverallProgress Is Nothing Then Continue Do
					OverallProgress.Progress = 100 * (zCount / zTotalIdCount)
					Continue Do
				End If

				For Each zItem In zItems
					If _StopRequested Then Exit For
					If OverallProgress IsNot Nothing Then OverallProgress.Caption = String.Format(My.Resources.DatabaseResources.CheckingMediaId0EllipsisText, zItem.MediaId)

					Dim zIntroCopyDone As Boolean = False
					Dim zIntroCopyFile As String = ""

					If zItem Is Nothing OrElse zItem.ContentExists <> MyriadCore6.ContentExistsEnum.MediaFile Then
						___BRDebug.Append(String.Format("Cannot create preview for Media Id {0} as source media file not found.", zItem.MediaId), DebugMode.Error, DebugIndent.None)
						Continue For
					End If

					Dim zMediaId As Integer = zItem.MediaId
					Dim zFileSource As String = zItem.MediaLocation
					' The source's modification time decides whether an existing preview is stale.
					Dim zLastWriteTimeUtc As DateTime = New IO.FileInfo(zFileSource).LastWriteTimeUtc

					Dim zDestItems As New List(Of ValueTuple(Of MyriadCore6.MediaFilePartFlags, String))
					zDestItems.Add(New ValueTuple(Of MyriadCore6.MediaFilePartFlags, String)(MyriadCore6.MediaFilePartFlags.PreviewIntro, database.Media.GetPreviewFullFilename(zItem.MediaId, MyriadCore6.MediaFilePartFlags.PreviewIntro, MyriadCore6.MediaTransferFormatEnum.AudioFile)))
					' The main preview is built only when the source is not MP3 or the settings
					' ask for the preview format. Otherwise the item has just two destinations.
					If MultimediaMethods.GetAudioFormatTypeFromFileExtension(zItem.MediaLocation) <> AudioFormat.FormatTypeEnum.Mp3 OrElse database.DatabaseSettings.Media.UsePreviewAudioFormat Then
						zDestItems.Add(New ValueTuple(Of MyriadCore6.MediaFilePartFlags, String)(MyriadCore6.MediaFilePartFlags.PreviewMain, database.Media.GetPreviewFullFilename(zItem.MediaId, MyriadCore6.MediaFilePartFlags.PreviewMain, MyriadCore6.MediaTransferFormatEnum.AudioFile)))
					End If
					zDestItems.Add(New ValueTuple(Of MyriadCore6.MediaFilePartFlags, String)(MyriadCore6.MediaFilePartFlags.PreviewExtro, database.Media.GetPreviewFullFilename(zItem.MediaId, MyriadCore6.MediaFilePartFlags.PreviewExtro, MyriadCore6.MediaTransferFormatEnum.AudioFile)))

					For Each zDestItem In zDestItems
						' Exit Do leaves the batch loop as well, so no further items or batches
						' are processed.
						If _StopRequested Then Exit Do
						If CurrentProgress IsNot Nothing Then CurrentProgress.Progress = 0
						Try

							If ___BRGeneral.CheckFileExists(zDestItem.Item2) Then
								Dim zDestInfo As New IO.FileInfo(zDestItem.Item2)
								' A preview written at or after the source's last change is
								' counted as up to date and left alone. An older one is deleted
								' and rebuilt.
								If zDestInfo.LastWriteTimeUtc >= zLastWriteTimeUtc Then
									If CurrentProgress IsNot Nothing Then CurrentProgress.Progress = 100
									zFilesAlreadyUpToDate += 1
									Continue For
								End If
								GeneralEx.DFSDelete(zDestItem.Item2)
							End If

							If CurrentProgress IsNot Nothing Then CurrentProgress.Caption = String.Format(My.Resources.DatabaseResources.CreatingPreviewFile0EllipsisText, IO.Path.GetFileName(zDestItem.Item2))

							' An end of -1 second means "to the end of the file".
							Dim zStartTime As TimeSpan = TimeSpan.FromSeconds(0)
							Dim zEndTime As TimeSpan = TimeSpan.FromSeconds(-1)

							Select Case zDestItem.Item1
								Case MyriadCore6.MediaFilePartFlags.PreviewIntro
									' For example, an intro ending at 10s plus a 5s lead-out gives
									' 15s. On a 12s track that passes the length, so it becomes
									' the whole track.
									zEndTime = zItem.Intro.[End] + database.DatabaseSettings.Media.PreviewIntroLeadOut
									If zEndTime > zItem.MediaLength.Length Then
										zEndTime = TimeSpan.FromSeconds(-1)     'this is a special case (intro = whole track)
									End If

								Case MyriadCore6.MediaFilePartFlags.PreviewExtro
									zStartTime = zItem.Extro.Start - database.DatabaseSettings.Media.PreviewExtroLeadIn
									' For example, an extro starting at 3s with a 5s lead-in gives
									' -2s. That becomes -1, meaning from the start of the file.
									If zStartTime <= TimeSpan.Zero Then
										zStartTime = TimeSpan.FromSeconds(-1)
									End If

								Case MyriadCore6.MediaFilePartFlags.PreviewMain
									'NOP
							End Select

							'search preview for exact copy of intro, it if exists copy it
							If zStartTime.TotalSeconds <= 0 AndAlso zEndTime.TotalSeconds = -1 Then      'we want whole file (or as close to whole as we can give)
								' The main preview always asks for the whole file, and a clipped
								' intro or extro may too. Such requests reuse the whole-file intro
								' already built for this item instead of encoding again.
								If zIntroCopyDone Then
									IO.File.Copy(zIntroCopyFile, zDestItem.Item2)
									If CurrentProgress IsNot Nothing Then CurrentProgress.Progress = 100
									zFilesCreated += 1
									Continue For
								End If
							End If

							Dim zCreateParams As New PreviewAudioFileCreator.CreatePreviewFileParams
							With zCreateParams
								.BitRate = zBitRate
								.FilePart = zDestItem.Item1
								.SourceFile = zFileSource
								.DestFile = zDestItem.Item2
								.MediaStart = zStartTime
								.MediaEnd = zEndTime
							End With

							zCreator.CreatePreview(zCreateParams)

							' Only a whole-file intro that actually exists on disk is remembered,
							' so a failed intro never gets copied.
							If zDestItem.Item1 = MyriadCore6.MediaFilePartFlags.PreviewIntro AndAlso zStartTime.TotalSeconds <= 0 AndAlso zEndTime.TotalSeconds = -1 Then     'this is a whole-file copy, so save it for next time if needed
								If ___BRGeneral.CheckFileExists(zDestItem.Item2) Then
									zIntroCopyFile = zDestItem.Item2
									zIntroCopyDone = True
								End If
							End If

							zFilesCreated += 1

						Catch ex As Exception When ex.HResult = &H80070070 Or ex.HResult = &H80070027      'disk full
							If Not zParams.SilentMode Then
								If zParams.WC IsNot Nothing Then zParams.WC.DisableCursorOverride = True  'stop a system busy cursor appearing
								' The default answer is No, and No ends the whole run. The cursor
								' override is restored only when the user chooses to continue.
								If MessageBox.Show(My.Resources.DatabaseResources.ThereWasProblemCreatingPreviewForMediaItemText & String.Format("""{0}""{1}{1}{2}", New System.ComponentModel.Win32Exception(ex.HResult).Message, Environment.NewLine, Localisation.My.Resources.GeneralResources.DoYouWantToContinuePromptText), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Do
								If zParams.WC IsNot Nothing Then zParams.WC.DisableCursorOverride = False 'OK, go ahead with override
							End If
						Catch ex As Exception
							___BRDebug.Append2(DebugMode.Error, $"Could not delete destination preview file for re-creation: {ex.Message}")
						Finally
							' Runs for every destination handled, including up-to-date ones,
							' copies and failures, because Continue For also passes through
							' Finally.
							zCount += 1
							If OverallProgress IsNot Nothing Then
								OverallProgress.Progress = 100 * (zCount / zTotalIdCount)
							End If
						End Try
					Next
				Next

				zStart += zIdList.Count
			Loop

		Catch ex As Exception
			___BRDebug.AppendException2(ex)
			___BRDebug.ReportError(Localisation.My.Resources.GeneralResources.CreatingPreviewsErrorText, ex, False)
		Finally
			If CurrentProgress IsNot Nothing Then CurrentProgress.Caption = ""
			If OverallProgress IsNot Nothing Then
				OverallProgress.Caption = ""
				OverallProgress.Progress = 100
			End If
		End Try

		___BRDebug.ExitMethod2(DebugMode.Error, "", zthismethod, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\Previews\BulkPreviewCreator.vb", 348)

		Return New ObjectResult(Of CreatePreviewFilesResult)(New CreatePreviewFilesResult With {.FilesCreated = zFilesCreated, .FilesUpToDate = zFilesAlreadyUpToDate})
	End Function

	''' <summary>
	''' FilesCreated counts both freshly encoded previews and copies of a whole-file intro.
	''' FilesUpToDate counts previews skipped because they were newer than the source.
	''' </summary>
	Public Structure CreatePreviewFilesResult
		Public FilesCreated As Integer
		Public FilesUpToDate As Integer
	End Structure

End Class
End Namespace
