' Imports a media file or transport file into a Myriad media ID, or replaces the audio of an
' existing media item from a file. DoPrepareWorkAsync validates the params, picks a title,
' reserves the media ID when needed and attaches a progress tracker. DoTaskWorkAsync then branches
' on the type of ImportParams and on ReplaceMode. Both methods share _Params, which is assigned
' during preparation and read during the work. The work reports its outcome twice: a BooleanResult
' return value, and TaskResult, which usually carries the MediaItem.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Debug
Imports GaldeLio.Common6.Interface
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' A Myriad Task to import a media item from a media file.
''' </summary>
Public Class ImportMediaMyriadTask
	Inherits MyriadTaskBase

	''' <inheritdoc />
	<Obsolete("Should you be using the overload that takes a database object?")>
	Public Sub New()
		Me.Title = "Import Media file"
		' The work never checks for cancellation, so the task is marked as not cancellable.
		Me.CanBeCancelled = False
	End Sub

	''' <inheritdoc />
	Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As Directory6.DirectoryDatabase)
		Call MyBase.New(creator, database, directory)
		Me.Title = My.Resources.TaskResources.ImportMediaFileText
		Me.CanBeCancelled = False
	End Sub

#Region "Params"

	Private _Params As ImportMediaTaskParams

	''' <inheritdoc />
	Public Overrides Property Params As MyriadTaskParamsBase
		Get
			Return _Params
		End Get
		Set(value As MyriadTaskParamsBase)
			' A null _Params accepts any value. DirectCast throws if the value is some other
			' params type.
			If _Params Is Nothing OrElse _Params.Equals(value) = False Then
				_Params = DirectCast(value, ImportMediaTaskParams)
				Call NotifyPropertyChanged(NameOf(Params))
			End If
		End Set
	End Property

	''' <inheritdoc />
	Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
	End Sub

	''' <summary>
	''' The params for this Task.
	''' </summary>
	Public Class ImportMediaTaskParams
		Inherits MyriadTaskParamsBase

		Private _Filename As String
		''' <summary>
		''' The filename to import.
		''' </summary>
		Public Property Filename As String
			Get
				Return _Filename
			End Get
			Set(value As String)
				' The Nothing check keeps Equals from being called on a null field. It also means
				' a first assignment always notifies.
				If _Filename Is Nothing OrElse _Filename.Equals(value) = False Then
					_Filename = value
					Call NotifyPropertyChanged(NameOf(Filename))
				End If
			End Set
		End Property

		Private _MediaId As Int32
		''' <summary>
		''' The ID of the Media to import into.
		''' </summary>
		Public Property MediaId As Int32
			Get
				Return _MediaId
			End Get
			Set(value As Int32)
				If _MediaId.Equals(value) = False Then
					_MediaId = value
					Call NotifyPropertyChanged(NameOf(MediaId))
				End If
			End Set
		End Property

		Private _importParams As MyriadMedia.ImportItemBase
		''' <summary>
		''' The MyriadMedium Import params.
		''' </summary>
		Public Property ImportParams As MyriadMedia.ImportItemBase
			Get
				Return _importParams
			End Get
			Set(value As MyriadMedia.ImportItemBase)
				If _importParams Is Nothing OrElse _importParams.Equals(value) = False Then
					_importParams = value
					Call NotifyPropertyChanged(NameOf(ImportParams))
				End If
			End Set
		End Property

		Private _ReplaceMode As Boolean
		''' <summary>
		''' The replace mode.
		''' If this is TRUE, then the audio in an existing MediaItem will be replaced.
		''' If FALSE, then the audio file will be imported as a new MediaItem.
		''' </summary>
		Public Property ReplaceMode As Boolean
			Get
				Return _ReplaceMode
			End Get
			Set(value As Boolean)
				If _ReplaceMode.Equals(value) = False Then
					_ReplaceMode = value
					Call NotifyPropertyChanged(NameOf(ReplaceMode))
				End If
			End Set
		End Property

		''' <summary>
		''' If this is set to TRUE, then when the import is successful,
		''' the source file will be deleted.
		''' </summary>
		Public DeleteSourceFileOnSuccess As Boolean

		''' <summary>
		''' If this is set to TRUE, then when the import is successful,
		''' the source folder will be deleted.
		''' </summary>
		Public DeleteSourceFolderOnSuccess As Boolean

	End Class

#End Region

#Region "Do work"

	''' <inheritdoc />
	Protected Overrides Async Function DoTaskWorkAsync() As Threading.Tasks.Task(Of BooleanResult)
		' On the replace-mode failure paths this value is never reassigned, so it is what gets
		' returned. The failure detail is carried only by TaskResult.
		Dim result As New BooleanResult

		Call SetStatus(TaskStatusEnum.Running)

		Try

			' Set on every replace-mode failure. It gates the source file and folder deletion, so
			' sources are deleted only after a successful replace.
			Dim bFailedLoad As Boolean = False

			' Any ImportParams that is not ImportMediaFileParams goes down the transport branch.
			' The DirectCast there throws if it is neither, and the outer Catch handles that.
			If TypeOf _Params.ImportParams Is MyriadMedia.ImportMediaFileParams Then

				If _Params.ReplaceMode = True Then

					' Load existing MediaItem
					Dim existingMediaReadItemResult = Await MyriadDatabase.Media.ReadItemAsync(_Params.MediaId)

					' The null-conditional covers both a null read result and a missing item. The
					' whole read result is wrapped so its failure information passes into
					' TaskResult.
					If existingMediaReadItemResult?.Result Is Nothing Then
						Call Me.LogToDirectory("Failed to read existing Media item")
						TaskResult = New ObjectResult(Of MediaItem)(DirectCast(existingMediaReadItemResult, ResultBase))
						bFailedLoad = True
					Else
						' A negative TotalLength marks an empty item, which cannot have its audio
						' replaced. A length of exactly zero passes this check.
						If existingMediaReadItemResult.Result.TotalLength < TimeSpan.Zero Then
							Call Me.LogToDirectory("Existing Media item is empty")
							TaskResult = New ObjectResult(Of MediaItem)(Nothing, My.Resources.TaskResources.ExistingMediaItemEmptySoCannotHaveItsAudioReplacedText)
							bFailedLoad = True
						Else
							' Replace audio
							Dim replaceAudioResult = Await MyriadDatabase.Media.ReplaceMediaItemAudioAsync(existingMediaReadItemResult.Result, _Params.Filename, DirectCast(_Params.ImportParams, MyriadMedia.ImportMediaFileParams), False, False, True)
							Call Me.LogToDirectory($"result: '{replaceAudioResult}'")
							If replaceAudioResult.Result = True Then
								result = BooleanResult.TrueResult
								' Check temporal threading... We might have a problem reading it backimmediately...
								Dim updatedItem = MyriadDatabase.Media.ReadEntireItem(_Params.MediaId, True)
								' The item is re-read synchronously after the awaited replace. If
								' it cannot be read back, the task still returns success, but
								' TaskResult carries an explanatory message with no item.
								If updatedItem Is Nothing Then
									TaskResult = New ObjectResult(Of MediaItem)(Nothing, My.Resources.TaskResources.MediaItemsAudioWasReplacedCouldNotBeReadBackFromMediawallText)
								Else
									TaskResult = New ObjectResult(Of MediaItem)(updatedItem)
								End If
							Else
								' A failed replace also keeps the source file and folder.
								TaskResult = New ObjectResult(Of MediaItem)(Nothing, My.Resources.DatabaseResources.MediaCouldNotBeReplacedText)
								bFailedLoad = True
							End If
						End If
					End If

					If _Params.DeleteSourceFileOnSuccess = True AndAlso bFailedLoad = False Then
						Try
							' Errors are swallowed so that a failed cleanup cannot turn a
							' successful replace into a faulted task.
							Call GeneralEx.DFSDelete(_Params.Filename)
						Catch ex As Exception
						End Try
					End If

					If _Params.DeleteSourceFolderOnSuccess = True AndAlso bFailedLoad = False Then
						Try
							' For "C:\In\a.wav" this gives "C:\In". Directory.Delete without the
							' recursive flag throws if the folder still holds anything, and that
							' error is swallowed. The import branches below ignore both delete
							' flags.
							Dim folder As String = IO.Path.GetDirectoryName(_Params.Filename)
							If String.IsNullOrWhiteSpace(folder) = False Then
								IO.Directory.Delete(folder)
							End If
						Catch ex As Exception
						End Try
					End If

				Else

					' This mutates the caller's params object before importing into the given
					' media ID.
					_Params.ImportParams.ForceOverrideExistingItem = True
					Dim importItemTask = Await MyriadDatabase.Media.ImportMediaFileAsync(_Params.MediaId, _Params.Filename, DirectCast(_Params.ImportParams, MyriadMedia.ImportMediaFileParams), True)
					' TaskResult holds the imported item and any failure reason. The returned
					' result mirrors the import's Success flag.
					TaskResult = New ObjectResult(Of MediaItem)(importItemTask.MediaItem) With {
						.FailMessage = importItemTask.FailureReason
					}
					result = New BooleanResult(importItemTask.Success)

				End If

			Else

				' Same pattern as the media-file import, but it calls the transport-file import.
				_Params.ImportParams.ForceOverrideExistingItem = True
				Dim importItemTask = Await MyriadDatabase.Media.ImportTransportFileAsync(_Params.MediaId, _Params.Filename, DirectCast(_Params.ImportParams, MyriadMedia.ImportTransportFileParams), True)
				TaskResult = New ObjectResult(Of MediaItem)(importItemTask.MediaItem) With {
						.FailMessage = importItemTask.FailureReason
					}
				result = New BooleanResult(importItemTask.Success)

			End If

			Call SetStatus(TaskStatusEnum.Finished)

		Catch ex As Exception
			' On an exception TaskResult becomes an IntegerResult, not an ObjectResult(Of
			' MediaItem), so consumers cannot rely on its type.
			Me.TaskResult = New IntegerResult(0, ex)
			Call SetStatusWithException(TaskStatusEnum.Faulted, ex)
			result = New BooleanResult(False, ex)
		End Try

		Return result
	End Function

	''' <inheritdoc />
	Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Threading.Tasks.Task(Of BooleanResult)

		Await Threading.Tasks.Task.CompletedTask

		Try

			' All later checks read _Params, so this assignment has to come first.
			_Params = EnsureParamsValid(Of ImportMediaTaskParams)(params)

			' Check params
			If MyriadDatabase.IsMediaIdValid(_Params.MediaId) = False Then
				Return New BooleanResult(False) With {.FailMessage = MyriadMediaEngineCore6.My.Resources.MediaResources.NoMediaIdSpecifiedText}
			End If

			' Online media source patterns skip the file-existence check, because they are not
			' local files.
			If DbCoreMethods.IsOnlineMediaSourcePattern(_Params.Filename) = False AndAlso ___BRGeneral.CheckFileExists(_Params.Filename) = False Then
				Return New BooleanResult(False) With {.FailMessage = String.Format(Localisation.My.Resources.GeneralResources.FileCannotBeFoundText, _Params.Filename)}
			End If

			If MyriadDatabase Is Nothing Then
				Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
			End If

			If _Params.ImportParams Is Nothing Then
				' With no import params supplied, the work takes the media-file branch.
				_Params.ImportParams = New MyriadMedia.ImportMediaFileParams
			End If

			' Populate title/subtitle if not already populated
			If Me.TaskReference = 0 OrElse String.IsNullOrWhiteSpace(Title) Then
				' The title only changes when TaskReference is 0 or the title is blank. It then
				' reflects the branch DoTaskWorkAsync will take: replace, media-file import or
				' transport import.
				If TypeOf _Params.ImportParams Is MyriadMedia.ImportMediaFileParams = True Then
					If _Params.ReplaceMode = True Then
						Title = My.Resources.TaskResources.ReplaceMediaWithFileText
					Else
						Title = My.Resources.TaskResources.ImportMediaFileText
					End If
				Else
					Title = My.Resources.TaskResources.ImportTransportFileText
				End If
				SubTitle = _Params.MediaId
			End If

			Dim itemStatus = Await MyriadDatabase.Media.ReadItemStatusAsync(_Params.MediaId, True)
			' The item is reserved if no status can be read, or if it is empty (negative
			' TotalLength) and its status is not exactly ProgramReserved Or IsInvalid. For
			' example, an empty item with flags 0 gets reserved. An item that already has audio,
			' or one already carrying exactly that flag pair, is left alone. The flags are
			' compared for equality, not tested bit by bit.
			If itemStatus Is Nothing OrElse (itemStatus.ItemStatus <> (MediaItem.ItemStatusFlags.ProgramReserved Or MediaItem.ItemStatusFlags.IsInvalid) AndAlso itemStatus.TotalLength < TimeSpan.Zero) Then
				Dim bSuccess As Boolean = Await MyriadDatabase.Media.ReserveItemAsync(_Params.MediaId, MediaItem.ItemStatusFlags.ProgramReserved Or MediaItem.ItemStatusFlags.IsInvalid, Nothing, Title, Nothing, Nothing, Nothing, True)
				' A failed reservation is logged against the media ID and stops preparation before
				' the status becomes Prepared.
				If bSuccess = False Then
					Call LogToDirectory($"Failed to reserve Media ID {_Params.MediaId} for import", _Params.MediaId, Directory6.DirectoryEventStatusEnum.Failed)
					Return New BooleanResult(False) With {.FailMessage = $"Failed to reserve Media ID {_Params.MediaId} for import"}
				End If
			End If

			' The same tracker is handed to the import params, so progress reported by the media
			' engine during import appears on the task.
			Progress = New MyriadMediaEngineCore6.ProgressClassTracker
			_Params.ImportParams.Progress = Progress

			Call SetStatus(TaskStatusEnum.Prepared)

			Return BooleanResult.TrueResult

		Catch ex As Exception
			' Preparation errors mark the task Faulted and return the exception inside a failed
			' result instead of throwing.
			Call SetStatus(TaskStatusEnum.Faulted)
			Return New BooleanResult(ex)
		End Try

	End Function

#End Region

End Class
